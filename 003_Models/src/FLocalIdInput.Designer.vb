<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLocalIdInput
	Inherits Models.FBaseEdit

	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
		Me.lblDescription = New Models.TComLblDef
		Me.txtLocalId = New Models.TComTxtSngl
		Me.SuspendLayout()
		'
		'bpnlOkCn
		'
		Me.bpnlOkCn.Location = New System.Drawing.Point(263, 0)
		'
		'lblDescription
		'
		Me.lblDescription.Location = New System.Drawing.Point(6, 6)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(254, 18)
		Me.lblDescription.TabIndex = 108
		Me.lblDescription.TabStop = False
		Me.lblDescription.Text = "Input Local project ID"
		'
		'txtLocalId
		'
		Me.txtLocalId.Location = New System.Drawing.Point(4, 28)
		Me.txtLocalId.Name = "txtLocalId"
		Me.txtLocalId.Size = New System.Drawing.Size(170, 22)
		Me.txtLocalId.TabIndex = 109
		Me.txtLocalId.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
		Me.txtLocalId.Val = ""
		'
		'FMainLocalIdInput
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BtnMode = Models.FBaseEdit.EBtnMode.BTN_OK_CANCEL
		Me.ClientSize = New System.Drawing.Size(325, 53)
		Me.Controls.Add(Me.txtLocalId)
		Me.Controls.Add(Me.lblDescription)
		Me.Name = "FMainLocalIdInput"
		Me.Text = "FrmMainLocalIdInput"
		Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
		Me.Controls.SetChildIndex(Me.lblDescription, 0)
		Me.Controls.SetChildIndex(Me.txtLocalId, 0)
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents lblDescription As TComLblDef
	Private WithEvents txtLocalId As TComTxtSngl
End Class
