<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseEdit
    Inherits FBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bpnlOkCn = New System.Windows.Forms.Panel()
        Me.btnOk = New Models.TComBtnM()
        Me.btnCancel = New Models.TComBtnM()
        Me.bpnlOkCn.SuspendLayout()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Controls.Add(Me.btnCancel)
        Me.bpnlOkCn.Controls.Add(Me.btnOk)
        Me.bpnlOkCn.Location = New System.Drawing.Point(230, 0)
        Me.bpnlOkCn.Name = "bpnlOkCn"
        Me.bpnlOkCn.Size = New System.Drawing.Size(62, 24)
        Me.bpnlOkCn.TabIndex = 100
        '
        'btnOk
        '
        Me.btnOk.BtnKind = Models.TComBtnM.EBtnKind.BTN_OK
        Me.btnOk.Location = New System.Drawing.Point(1, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(30, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.BtnKind = Models.TComBtnM.EBtnKind.BTN_CLOSE
        Me.btnCancel.Location = New System.Drawing.Point(31, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(30, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "X"
        '
        'FBaseEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.bpnlOkCn)
        Me.Name = "FBaseEdit"
        Me.Text = "FrmBaseEdit"
        Me.bpnlOkCn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents bpnlOkCn As System.Windows.Forms.Panel
    Private WithEvents btnOk As Models.TComBtnM
    Private WithEvents btnCancel As Models.TComBtnM

End Class
