<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPrjTypeDef
	Inherits Models.FBaseHelp

	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
		Me.SuspendLayout()
		'
		'txtTitle
		'
		Me.txtTitle.Location = New System.Drawing.Point(6, 2)
		Me.txtTitle.Size = New System.Drawing.Size(72, 20)
		'
		'txtData
		'
		Me.txtData.Location = New System.Drawing.Point(4, 22)
		Me.txtData.Size = New System.Drawing.Size(218, 184)
		'
		'btnOk
		'
		Me.btnOk.Location = New System.Drawing.Point(160, 0)
		Me.btnOk.Size = New System.Drawing.Size(60, 22)
		'
		'FMainPrjTypeDef
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(227, 210)
		Me.Name = "FMainPrjTypeDef"
		Me.Text = "FrmMainPrjTypeDef"
		Me.ResumeLayout(False)

	End Sub
End Class
