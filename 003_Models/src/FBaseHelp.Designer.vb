<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseHelp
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTitle = New TComTxtLbl()
        Me.txtData = New TComTxtLbl()
        Me.btnOk = New TComBtnM()
        Me.SuspendLayout()
        '
        'txtTitle
        '
        Me.txtTitle.BgWhite = False
        Me.txtTitle.Location = New System.Drawing.Point(62, 2)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(182, 24)
        Me.txtTitle.TabIndex = 0
        Me.txtTitle.Val = ""
        '
        'txtData
        '
        Me.txtData.BgWhite = True
        Me.txtData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtData.Location = New System.Drawing.Point(4, 30)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(308, 240)
        Me.txtData.TabIndex = 1
        Me.txtData.Val = ""
        '
        'btnOk
        '
        Me.btnOk.BtnKind = TComBtnM.EBtnKind.BTN_OK
        Me.btnOk.Location = New System.Drawing.Point(254, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 26)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "Ok"
        '
        'FBaseHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(319, 276)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.txtTitle)
        Me.Name = "FBaseHelp"
        Me.Text = "FrmBaseHelp"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents txtTitle As TComTxtLbl
    Protected WithEvents txtData As TComTxtLbl
    Protected WithEvents btnOk As TComBtnM 'オーナードローの

End Class
