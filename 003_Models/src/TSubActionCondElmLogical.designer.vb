<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TSubActionCondElmLogical
    Inherits Models.TActionBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAndOr = New Models.TComLblDef2
        Me.pnlCtlList = New Models.Misc.CtlPanel.List.TPanelList
        Me.lblBg = New Models.TComLblDef2
        Me.SuspendLayout()
        '
        'lblAndOr
        '
        Me.lblAndOr.AutoSize = False
        Me.lblAndOr.Location = New System.Drawing.Point(0, 44)
        Me.lblAndOr.Name = "lblAndOr"
        Me.lblAndOr.Size = New System.Drawing.Size(32, 16)
        Me.lblAndOr.TabIndex = 0
        Me.lblAndOr.Text = "AND"
        Me.lblAndOr.TextAlign = Models.TComLblDef.ETextAlign.CENTER
        Me.lblAndOr.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblAndOr.Val = "AND"
        '
        'pnlCtlList
        '
        Me.pnlCtlList.Location = New System.Drawing.Point(34, 0)
        Me.pnlCtlList.Name = "pnlCtlList"
        Me.pnlCtlList.Size = New System.Drawing.Size(198, 100)
        Me.pnlCtlList.TabIndex = 1
        '
        'lblBg
        '
        Me.lblBg.AutoSize = False
        Me.lblBg.Location = New System.Drawing.Point(0, 0)
        Me.lblBg.Name = "lblBg"
        Me.lblBg.Size = New System.Drawing.Size(32, 100)
        Me.lblBg.TabIndex = 2
        Me.lblBg.Text = ""
        Me.lblBg.TextAlign = Models.TComLblDef.ETextAlign.CENTER
        Me.lblBg.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblBg.Val = ""
        '
        'TLogicExpLogicalCond
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCtlList)
        Me.Controls.Add(Me.lblAndOr)
        Me.Controls.Add(Me.lblBg)
        Me.Name = "TLogicExpLogicalCond"
        Me.Size = New System.Drawing.Size(231, 101)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAndOr As Models.TComLblDef2
    Friend WithEvents pnlCtlList As Models.Misc.CtlPanel.List.TPanelList
    Friend WithEvents lblBg As Models.TComLblDef2

End Class
