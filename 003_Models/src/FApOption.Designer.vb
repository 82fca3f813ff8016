Option Strict On
Option Explicit On
Option Infer Off

Imports Util

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FApOption
	Inherits FBaseEdit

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
		Me.tabCtrl = New System.Windows.Forms.TabControl()
		Me.tpgEnv = New System.Windows.Forms.TabPage()
		Me.cmbArwDefShapeMode = New TComCmbEnum()
		Me.lblArwDefShapeMode = New TComLblDef()
		Me.cmbFontSize = New TComCmbEnum()
		Me.cmbFontNm = New TComCmbEnum()
		Me.cmbFontTarget = New TComCmbEnum()
		Me.lblFont = New TComLblDef()
		Me.cmbTabCnt = New TComCmbEnum()
		Me.lblTabClm = New TComLblDef()
		Me.lblTitleBy = New TComLblDef()
		Me.cmbTitleBy = New TComCmbEnum()
		Me.tabCtrl.SuspendLayout
		Me.tpgEnv.SuspendLayout
		Me.SuspendLayout
		'
		'bpnlOkCn
		'
		Me.bpnlOkCn.Location = New System.Drawing.Point(517, 0)
		'
		'tabCtrl
		'
		Me.tabCtrl.Controls.Add(Me.tpgEnv)
		Me.tabCtrl.Location = New System.Drawing.Point(2, 5)
		Me.tabCtrl.Name = "tabCtrl"
		Me.tabCtrl.SelectedIndex = 0
		Me.tabCtrl.Size = New System.Drawing.Size(573, 286)
		Me.tabCtrl.TabIndex = 16
		'
		'tpgEnv
		'
		Me.tpgEnv.Controls.Add(Me.cmbTitleBy)
		Me.tpgEnv.Controls.Add(Me.lblTitleBy)
		Me.tpgEnv.Controls.Add(Me.cmbArwDefShapeMode)
		Me.tpgEnv.Controls.Add(Me.lblArwDefShapeMode)
		Me.tpgEnv.Controls.Add(Me.cmbFontSize)
		Me.tpgEnv.Controls.Add(Me.cmbFontNm)
		Me.tpgEnv.Controls.Add(Me.cmbFontTarget)
		Me.tpgEnv.Controls.Add(Me.lblFont)
		Me.tpgEnv.Controls.Add(Me.cmbTabCnt)
		Me.tpgEnv.Controls.Add(Me.lblTabClm)
		Me.tpgEnv.Location = New System.Drawing.Point(4, 22)
		Me.tpgEnv.Name = "tpgEnv"
		Me.tpgEnv.Padding = New System.Windows.Forms.Padding(3)
		Me.tpgEnv.Size = New System.Drawing.Size(565, 260)
		Me.tpgEnv.TabIndex = 0
		Me.tpgEnv.Text = "Configuration"
		Me.tpgEnv.UseVisualStyleBackColor = true
		'
		'cmbArwDefShapeMode
		'
		Me.cmbArwDefShapeMode.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbArwDefShapeMode.HasBlankItem = false
		Me.cmbArwDefShapeMode.Location = New System.Drawing.Point(161, 58)
		Me.cmbArwDefShapeMode.Name = "cmbArwDefShapeMode"
		Me.cmbArwDefShapeMode.NoEventByDataSet = false
		Me.cmbArwDefShapeMode.SelectedData = Nothing
		Me.cmbArwDefShapeMode.SelectedIndex = -1
		Me.cmbArwDefShapeMode.SelectedKey = ""
		Me.cmbArwDefShapeMode.Size = New System.Drawing.Size(119, 22)
		Me.cmbArwDefShapeMode.TabIndex = 25
		Me.cmbArwDefShapeMode.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbArwDefShapeMode.Val = ""
		'
		'lblArwDefShapeMode
		'
		Me.lblArwDefShapeMode.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblArwDefShapeMode.FontBold = false
		Me.lblArwDefShapeMode.Location = New System.Drawing.Point(6, 60)
		Me.lblArwDefShapeMode.Name = "lblArwDefShapeMode"
		Me.lblArwDefShapeMode.Size = New System.Drawing.Size(144, 18)
		Me.lblArwDefShapeMode.TabIndex = 24
		Me.lblArwDefShapeMode.TabStop = false
		Me.lblArwDefShapeMode.Text = "Arrow item default shape"
		Me.lblArwDefShapeMode.TextAlign = TComLblDef.ETextAlign.LEFT
		Me.lblArwDefShapeMode.TextAlignV = TComLblDef.ETextAlignV.TOP
		Me.lblArwDefShapeMode.TextBackColor = System.Drawing.Color.Transparent
		Me.lblArwDefShapeMode.Val = "Arrow item default shape"
		'
		'cmbFontSize
		'
		Me.cmbFontSize.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbFontSize.HasBlankItem = false
		Me.cmbFontSize.Location = New System.Drawing.Point(474, 30)
		Me.cmbFontSize.Name = "cmbFontSize"
		Me.cmbFontSize.NoEventByDataSet = false
		Me.cmbFontSize.SelectedData = Nothing
		Me.cmbFontSize.SelectedIndex = -1
		Me.cmbFontSize.SelectedKey = ""
		Me.cmbFontSize.Size = New System.Drawing.Size(69, 22)
		Me.cmbFontSize.TabIndex = 23
		Me.cmbFontSize.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbFontSize.Val = ""
		'
		'cmbFontNm
		'
		Me.cmbFontNm.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbFontNm.HasBlankItem = false
		Me.cmbFontNm.Location = New System.Drawing.Point(349, 30)
		Me.cmbFontNm.Name = "cmbFontNm"
		Me.cmbFontNm.NoEventByDataSet = false
		Me.cmbFontNm.SelectedData = Nothing
		Me.cmbFontNm.SelectedIndex = -1
		Me.cmbFontNm.SelectedKey = ""
		Me.cmbFontNm.Size = New System.Drawing.Size(119, 22)
		Me.cmbFontNm.TabIndex = 22
		Me.cmbFontNm.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbFontNm.Val = ""
		'
		'cmbFontTarget
		'
		Me.cmbFontTarget.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbFontTarget.HasBlankItem = false
		Me.cmbFontTarget.Location = New System.Drawing.Point(161, 30)
		Me.cmbFontTarget.Name = "cmbFontTarget"
		Me.cmbFontTarget.NoEventByDataSet = false
		Me.cmbFontTarget.SelectedData = Nothing
		Me.cmbFontTarget.SelectedIndex = -1
		Me.cmbFontTarget.SelectedKey = ""
		Me.cmbFontTarget.Size = New System.Drawing.Size(171, 22)
		Me.cmbFontTarget.TabIndex = 21
		Me.cmbFontTarget.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbFontTarget.Val = ""
		'
		'lblFont
		'
		Me.lblFont.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblFont.FontBold = false
		Me.lblFont.Location = New System.Drawing.Point(6, 31)
		Me.lblFont.Name = "lblFont"
		Me.lblFont.Size = New System.Drawing.Size(144, 18)
		Me.lblFont.TabIndex = 20
		Me.lblFont.TabStop = false
		Me.lblFont.Text = "Font"
		Me.lblFont.TextAlign = TComLblDef.ETextAlign.LEFT
		Me.lblFont.TextAlignV = TComLblDef.ETextAlignV.TOP
		Me.lblFont.TextBackColor = System.Drawing.Color.Transparent
		Me.lblFont.Val = "Font"
		'
		'cmbTabCnt
		'
		Me.cmbTabCnt.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbTabCnt.HasBlankItem = false
		Me.cmbTabCnt.Location = New System.Drawing.Point(161, 4)
		Me.cmbTabCnt.Name = "cmbTabCnt"
		Me.cmbTabCnt.NoEventByDataSet = false
		Me.cmbTabCnt.SelectedData = Nothing
		Me.cmbTabCnt.SelectedIndex = -1
		Me.cmbTabCnt.SelectedKey = ""
		Me.cmbTabCnt.Size = New System.Drawing.Size(119, 22)
		Me.cmbTabCnt.TabIndex = 19
		Me.cmbTabCnt.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbTabCnt.Val = ""
		'
		'lblTabClm
		'
		Me.lblTabClm.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTabClm.FontBold = false
		Me.lblTabClm.Location = New System.Drawing.Point(6, 6)
		Me.lblTabClm.Name = "lblTabClm"
		Me.lblTabClm.Size = New System.Drawing.Size(144, 18)
		Me.lblTabClm.TabIndex = 18
		Me.lblTabClm.TabStop = false
		Me.lblTabClm.Text = "Tab Column Count"
		Me.lblTabClm.TextAlign = TComLblDef.ETextAlign.LEFT
		Me.lblTabClm.TextAlignV = TComLblDef.ETextAlignV.TOP
		Me.lblTabClm.TextBackColor = System.Drawing.Color.Transparent
		Me.lblTabClm.Val = "Tab Column Count"
		'
		'lblTitleBy
		'
		Me.lblTitleBy.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTitleBy.FontBold = false
		Me.lblTitleBy.Location = New System.Drawing.Point(8, 90)
		Me.lblTitleBy.Name = "lblTitleBy"
		Me.lblTitleBy.Size = New System.Drawing.Size(144, 18)
		Me.lblTitleBy.TabIndex = 26
		Me.lblTitleBy.TabStop = false
		Me.lblTitleBy.Text = "Title by"
		Me.lblTitleBy.TextAlign = TComLblDef.ETextAlign.LEFT
		Me.lblTitleBy.TextAlignV = TComLblDef.ETextAlignV.TOP
		Me.lblTitleBy.TextBackColor = System.Drawing.Color.Transparent
		Me.lblTitleBy.Val = "Title by"
		'
		'cmbTitleBy
		'
		Me.cmbTitleBy.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.cmbTitleBy.HasBlankItem = false
		Me.cmbTitleBy.Location = New System.Drawing.Point(162, 86)
		Me.cmbTitleBy.Name = "cmbTitleBy"
		Me.cmbTitleBy.NoEventByDataSet = false
		Me.cmbTitleBy.SelectedData = Nothing
		Me.cmbTitleBy.SelectedIndex = -1
		Me.cmbTitleBy.SelectedKey = ""
		Me.cmbTitleBy.Size = New System.Drawing.Size(119, 22)
		Me.cmbTitleBy.TabIndex = 27
		Me.cmbTitleBy.TextBackColor = System.Drawing.Color.Transparent
		Me.cmbTitleBy.Val = ""
		'
		'FApOption
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BtnMode = FBaseEdit.EBtnMode.BTN_OK_CANCEL
		Me.ClientSize = New System.Drawing.Size(579, 293)
		Me.Controls.Add(Me.tabCtrl)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "FApOption"
		Me.Text = "Option"
		Me.Controls.SetChildIndex(Me.tabCtrl, 0)
		Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
		Me.tabCtrl.ResumeLayout(false)
		Me.tpgEnv.ResumeLayout(false)
		Me.ResumeLayout(false)

End Sub
	Private WithEvents tabCtrl As System.Windows.Forms.TabControl
	Private WithEvents tpgEnv As System.Windows.Forms.TabPage
	Private WithEvents cmbTabCnt As TComCmbEnum
	Private WithEvents lblTabClm As TComLblDef
	Private WithEvents cmbFontTarget As TComCmbEnum
	Private WithEvents lblFont As TComLblDef
	Private WithEvents cmbFontSize As TComCmbEnum
	Private WithEvents cmbFontNm As TComCmbEnum
	Private WithEvents cmbArwDefShapeMode As TComCmbEnum
	Private WithEvents lblArwDefShapeMode As TComLblDef
	Private WithEvents lblTitleBy As TComLblDef
	Private WithEvents cmbTitleBy As TComCmbEnum
End Class
