<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCertify
    Inherits Models.FBaseEdit

    'Form 上書きは、コンポーネント一覧をクリーンアップするために dispose を使用します。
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
		Me.lblDescription = New Models.TComLblDef
		Me.txtKey1 = New Models.TComTxtSngl
		Me.txtKey2 = New Models.TComTxtSngl
		Me.txtKey3 = New Models.TComTxtSngl
		Me.txtKey4 = New Models.TComTxtSngl
		Me.lblHyphen1 = New Models.TComLblDef
		Me.lblHyphen2 = New Models.TComLblDef
		Me.lblHyphen3 = New Models.TComLblDef
		Me.SuspendLayout()
		'
		'lblDescription
		'
		Me.lblDescription.Location = New System.Drawing.Point(24, 20)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(352, 18)
		Me.lblDescription.TabIndex = 1
		Me.lblDescription.TabStop = False
		Me.lblDescription.Text = "Description"
		'
		'txtKey1
		'
		Me.txtKey1.Location = New System.Drawing.Point(20, 62)
		Me.txtKey1.Name = "txtKey1"
		Me.txtKey1.Size = New System.Drawing.Size(74, 22)
		Me.txtKey1.TabIndex = 2
		Me.txtKey1.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
		Me.txtKey1.Val = ""
		'
		'txtKey2
		'
		Me.txtKey2.Location = New System.Drawing.Point(128, 62)
		Me.txtKey2.Name = "txtKey2"
		Me.txtKey2.Size = New System.Drawing.Size(74, 22)
		Me.txtKey2.TabIndex = 4
		Me.txtKey2.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
		Me.txtKey2.Val = ""
		'
		'txtKey3
		'
		Me.txtKey3.Location = New System.Drawing.Point(234, 62)
		Me.txtKey3.Name = "txtKey3"
		Me.txtKey3.Size = New System.Drawing.Size(74, 22)
		Me.txtKey3.TabIndex = 6
		Me.txtKey3.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
		Me.txtKey3.Val = ""
		'
		'txtKey4
		'
		Me.txtKey4.Location = New System.Drawing.Point(340, 62)
		Me.txtKey4.Name = "txtKey4"
		Me.txtKey4.Size = New System.Drawing.Size(74, 22)
		Me.txtKey4.TabIndex = 8
		Me.txtKey4.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
		Me.txtKey4.Val = ""
		'
		'lblHyphen1
		'
		Me.lblHyphen1.Location = New System.Drawing.Point(104, 64)
		Me.lblHyphen1.Name = "lblHyphen1"
		Me.lblHyphen1.Size = New System.Drawing.Size(14, 18)
		Me.lblHyphen1.TabIndex = 3
		Me.lblHyphen1.TabStop = False
		Me.lblHyphen1.Text = "-"
		'
		'lblHyphen2
		'
		Me.lblHyphen2.Location = New System.Drawing.Point(214, 64)
		Me.lblHyphen2.Name = "lblHyphen2"
		Me.lblHyphen2.Size = New System.Drawing.Size(14, 18)
		Me.lblHyphen2.TabIndex = 5
		Me.lblHyphen2.TabStop = False
		Me.lblHyphen2.Text = "-"
		'
		'lblHyphen3
		'
		Me.lblHyphen3.Location = New System.Drawing.Point(318, 64)
		Me.lblHyphen3.Name = "lblHyphen3"
		Me.lblHyphen3.Size = New System.Drawing.Size(14, 18)
		Me.lblHyphen3.TabIndex = 7
		Me.lblHyphen3.TabStop = False
		Me.lblHyphen3.Text = "-"
		'
		'FMainCertify
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BtnMode = Models.FBaseEdit.EBtnMode.BTN_OK_CANCEL
		Me.ClientSize = New System.Drawing.Size(455, 112)
		Me.Controls.Add(Me.lblHyphen3)
		Me.Controls.Add(Me.lblHyphen2)
		Me.Controls.Add(Me.lblHyphen1)
		Me.Controls.Add(Me.txtKey4)
		Me.Controls.Add(Me.txtKey3)
		Me.Controls.Add(Me.txtKey2)
		Me.Controls.Add(Me.txtKey1)
		Me.Controls.Add(Me.lblDescription)
		Me.MinimizeBox = False
		Me.Name = "FMainCertify"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Certification"
		Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
		Me.Controls.SetChildIndex(Me.lblDescription, 0)
		Me.Controls.SetChildIndex(Me.txtKey1, 0)
		Me.Controls.SetChildIndex(Me.txtKey2, 0)
		Me.Controls.SetChildIndex(Me.txtKey3, 0)
		Me.Controls.SetChildIndex(Me.txtKey4, 0)
		Me.Controls.SetChildIndex(Me.lblHyphen1, 0)
		Me.Controls.SetChildIndex(Me.lblHyphen2, 0)
		Me.Controls.SetChildIndex(Me.lblHyphen3, 0)
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents lblDescription As TComLblDef
	Private WithEvents txtKey1 As TComTxtSngl
	Private WithEvents txtKey2 As TComTxtSngl
	Private WithEvents txtKey3 As TComTxtSngl
	Private WithEvents txtKey4 As TComTxtSngl
	Private WithEvents lblHyphen1 As TComLblDef
	Private WithEvents lblHyphen2 As TComLblDef
	Private WithEvents lblHyphen3 As TComLblDef
End Class
