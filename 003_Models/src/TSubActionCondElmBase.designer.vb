<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TSubActionCondElmBase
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
        Me.lblTag = New Models.TComLblDef2()
        Me.SuspendLayout()
        '
        'lblTag
        '
        Me.lblTag.AutoSize = False
        Me.lblTag.Location = New System.Drawing.Point(0, 0)
        Me.lblTag.Name = "lblTag"
        Me.lblTag.Size = New System.Drawing.Size(20, 86)
        Me.lblTag.TabIndex = 0
        Me.lblTag.TextAlign = Models.TComLblDef.ETextAlign.CENTER
        Me.lblTag.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTag.Val = ""
        '
        'TLogicCondElmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblTag)
        Me.Name = "TLogicCondElmBase"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblTag As Models.TComLblDef2
End Class
