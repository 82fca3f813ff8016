<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlParamSetCmb
    Inherits TComPnlParamSetBase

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
        Me.cmbVal = New Models.TComCmbEnum()
        Me.SuspendLayout()
        '
        'cmbVal
        '
        Me.cmbVal.HasBlankItem = False
        Me.cmbVal.Location = New System.Drawing.Point(108, 0)
        Me.cmbVal.Name = "cmbVal"
        Me.cmbVal.SelectedData = Nothing
        Me.cmbVal.SelectedIndex = -1
        Me.cmbVal.SelectedKey = ""
        Me.cmbVal.Size = New System.Drawing.Size(122, 20)
        Me.cmbVal.TabIndex = 6
        Me.cmbVal.Val = ""
        '
        'TComPnlParamSetCmb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.cmbVal)
        Me.Name = "TPfPnlConfParamCmb"
        Me.Size = New System.Drawing.Size(320, 21)
        Me.Controls.SetChildIndex(Me.cmbVal, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbVal As TComCmbEnum
End Class
