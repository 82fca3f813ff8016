<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlParamSetBase
    Inherits Models.TComCtrlDef

    'Form overrides dispose to clean up the component list.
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
        Me.lblNote = New Models.TComLblDef()
        Me.lblTitle = New Models.TComLblDef()
        Me.SuspendLayout()
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(264, 0)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(108, 18)
        Me.lblNote.TabIndex = 2
        Me.lblNote.TabStop = False
        Me.lblNote.Text = "Note"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(154, 18)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Title"
        '
        'TPfPnlConfParamBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "TPfPnlConfParamBase"
        Me.Size = New System.Drawing.Size(375, 19)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblNote As TComLblDef
    Friend WithEvents lblTitle As TComLblDef

End Class
