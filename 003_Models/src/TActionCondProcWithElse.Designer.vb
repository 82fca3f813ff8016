<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionCondProcWithElse
    Inherits TActionBase

    'Component overrides dispose to clean up the component list.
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
        Me.pnlCtlTbl = New Models.Misc.CtlPanel.Tbl.TPanelTbl
        Me.spltBase = New System.Windows.Forms.SplitContainer
        Me.spltBase.Panel2.SuspendLayout()
        Me.spltBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCtlTbl
        '
        Me.pnlCtlTbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCtlTbl.Location = New System.Drawing.Point(0, 0)
        Me.pnlCtlTbl.Name = "pnlCtlTbl"
        Me.pnlCtlTbl.Size = New System.Drawing.Size(239, 85)
        Me.pnlCtlTbl.TabIndex = 0
        '
        'spltBase
        '
        Me.spltBase.Location = New System.Drawing.Point(5, 5)
        Me.spltBase.Name = "spltBase"
        Me.spltBase.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltBase.Panel2
        '
        Me.spltBase.Panel2.Controls.Add(Me.pnlCtlTbl)
        Me.spltBase.Size = New System.Drawing.Size(239, 178)
        Me.spltBase.Panel1MinSize = 1
        Me.spltBase.Panel2MinSize = 1
        Me.spltBase.SplitterDistance = 89
        Me.spltBase.TabIndex = 1
        '
        'TLogicExpElmBinBranch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltBase)
        Me.Name = "TLogicExpElmBinBranch"
        Me.Size = New System.Drawing.Size(289, 222)
        Me.spltBase.Panel2.ResumeLayout(False)
        Me.spltBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCtlTbl As Models.Misc.CtlPanel.Tbl.TPanelTbl
    Private WithEvents spltBase As System.Windows.Forms.SplitContainer
    Private WithEvents m_pnlCondElm As TSubActionCondElmBase

End Class
