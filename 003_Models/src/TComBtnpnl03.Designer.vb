<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnpnl03
    Inherits TComCtrlDef

    'Overrides Dispose to clean up the component list.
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
        Me.btnOk = New TComBtnM()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BtnKind = TComBtnM.EBtnKind.BTN_OK
        Me.btnOk.Location = New System.Drawing.Point(0, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Ok"
        '
        'TComBtnpnl03
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnOk)
        Me.Name = "TComBtnpnl03"
        Me.Size = New System.Drawing.Size(61, 28)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnOk As TComBtnM

End Class
