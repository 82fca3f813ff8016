<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseListEdit
	Inherits FBaseList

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
		Me.bpnlBtnPanel = New Models.TComBtnpnl01
		Me.SuspendLayout()
		'
		'grdRecList
		'
		Me.grdRecList.Size = New System.Drawing.Size(530, 188)
		Me.grdRecList.TabIndex = 3
		'
		'pnlSearch
		'
		Me.pnlSearch.Location = New System.Drawing.Point(10, 8)
		Me.pnlSearch.Size = New System.Drawing.Size(238, 24)
		Me.pnlSearch.TabIndex = 2
		'
		'bpnlBtnPanel
		'
		Me.bpnlBtnPanel.Location = New System.Drawing.Point(304, 6)
		Me.bpnlBtnPanel.Name = "bpnlBtnPanel"
		Me.bpnlBtnPanel.Size = New System.Drawing.Size(240, 28)
		Me.bpnlBtnPanel.TabIndex = 1
		Me.bpnlBtnPanel.Val = ""
		'
		'FBaseListEdit
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.ClientSize = New System.Drawing.Size(550, 237)
		Me.Controls.Add(Me.bpnlBtnPanel)
		Me.Name = "FBaseListEdit"
		Me.Text = "FBaseListEdit"
		Me.Controls.SetChildIndex(Me.grdRecList, 0)
		Me.Controls.SetChildIndex(Me.pnlSearch, 0)
		Me.Controls.SetChildIndex(Me.bpnlBtnPanel, 0)
		Me.ResumeLayout(False)

	End Sub
	Protected WithEvents bpnlBtnPanel As TComBtnpnl01
End Class
