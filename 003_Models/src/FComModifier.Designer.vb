<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FComModifier
    Inherits Models.FBaseEditMdl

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
        Me.tabBase = New System.Windows.Forms.TabControl()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.lblNameSub = New Models.TComLblDef()
        Me.pnlFormula = New Models.TComFormulaEdit()
        Me.lblFormula = New Models.TComLblDef()
        Me.lblChoices = New Models.TComLblDef()
        Me.grdChoices = New Models.TComGrdDef()
        Me.cmbInputMode = New Models.TComCmbEnum()
        Me.lblInputMode = New Models.TComLblDef()
        Me.lblHelp = New Util.TLblBase()
        Me.btnMacroHelp = New Models.TComBtnS()
        Me.txtMax = New Models.TComTxtSngl()
        Me.lblRange2 = New Models.TComLblDef()
        Me.txtMin = New Models.TComTxtSngl()
        Me.lblRange = New Models.TComLblDef()
        Me.chkReadonly = New Models.TComChkDef()
        Me.txtDefVal = New Models.TComTxtSngl()
        Me.lblDefVal = New Models.TComLblDef()
        Me.txtNote = New Models.TComTxtSngl()
        Me.lblNote = New Models.TComLblDef()
        Me.txtDscn = New Models.TComTxtSngl()
        Me.lblDscn = New Models.TComLblDef()
        Me.lblNm = New Models.TComLblDef()
        Me.txtNm = New Models.TComTxtSngl()
        Me.tabParam = New System.Windows.Forms.TabPage()
        Me.lblOther = New Models.TComLblDef()
        Me.grdOther = New Models.TComGrdDef()
        Me.lblAddCharExp = New Models.TComLblDef()
        Me.lblAddChar = New Models.TComLblDef()
        Me.txtAddChar = New Models.TComTxtSngl()
        Me.lblMacro = New Models.TComLblDef()
        Me.txtMacro = New Models.TComTxtSngl()
        Me.chkNoOutputByDef = New Models.TComChkDef()
        Me.chkCodeGenerate = New Models.TComChkDef()
        Me.tabBase.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabParam.SuspendLayout()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(419, 0)
        '
        'tabBase
        '
        Me.tabBase.Controls.Add(Me.tabMain)
        Me.tabBase.Controls.Add(Me.tabParam)
        Me.tabBase.Location = New System.Drawing.Point(2, 6)
        Me.tabBase.Name = "tabBase"
        Me.tabBase.SelectedIndex = 0
        Me.tabBase.Size = New System.Drawing.Size(476, 414)
        Me.tabBase.TabIndex = 1
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.lblNameSub)
        Me.tabMain.Controls.Add(Me.pnlFormula)
        Me.tabMain.Controls.Add(Me.lblFormula)
        Me.tabMain.Controls.Add(Me.lblChoices)
        Me.tabMain.Controls.Add(Me.grdChoices)
        Me.tabMain.Controls.Add(Me.cmbInputMode)
        Me.tabMain.Controls.Add(Me.lblInputMode)
        Me.tabMain.Controls.Add(Me.lblHelp)
        Me.tabMain.Controls.Add(Me.btnMacroHelp)
        Me.tabMain.Controls.Add(Me.txtMax)
        Me.tabMain.Controls.Add(Me.lblRange2)
        Me.tabMain.Controls.Add(Me.txtMin)
        Me.tabMain.Controls.Add(Me.lblRange)
        Me.tabMain.Controls.Add(Me.chkReadonly)
        Me.tabMain.Controls.Add(Me.txtDefVal)
        Me.tabMain.Controls.Add(Me.lblDefVal)
        Me.tabMain.Controls.Add(Me.txtNote)
        Me.tabMain.Controls.Add(Me.lblNote)
        Me.tabMain.Controls.Add(Me.txtDscn)
        Me.tabMain.Controls.Add(Me.lblDscn)
        Me.tabMain.Controls.Add(Me.lblNm)
        Me.tabMain.Controls.Add(Me.txtNm)
        Me.tabMain.Location = New System.Drawing.Point(4, 22)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMain.Size = New System.Drawing.Size(468, 388)
        Me.tabMain.TabIndex = 0
        Me.tabMain.Text = "Parameter"
        Me.tabMain.UseVisualStyleBackColor = True
        '
        'lblNameSub
        '
        Me.lblNameSub.FontBold = False
        Me.lblNameSub.Location = New System.Drawing.Point(276, 6)
        Me.lblNameSub.Name = "TComLblDef1"
        Me.lblNameSub.Size = New System.Drawing.Size(184, 16)
        Me.lblNameSub.TabIndex = 40
        Me.lblNameSub.TabStop = False
        Me.lblNameSub.Text = "(Replace target)"
        Me.lblNameSub.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblNameSub.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblNameSub.TextBackColor = System.Drawing.Color.Transparent
        Me.lblNameSub.Val = "(Replace target)"
        '
        'pnlFormula
        '
        Me.pnlFormula.Location = New System.Drawing.Point(114, 228)
        Me.pnlFormula.Name = "pnlFormula"
        Me.pnlFormula.Size = New System.Drawing.Size(340, 86)
        Me.pnlFormula.TabIndex = 39
        Me.pnlFormula.TextBackColor = System.Drawing.Color.Transparent
        Me.pnlFormula.Val = ""
        '
        'lblFormula
        '
        Me.lblFormula.FontBold = False
        Me.lblFormula.Location = New System.Drawing.Point(11, 226)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(78, 18)
        Me.lblFormula.TabIndex = 37
        Me.lblFormula.TabStop = False
        Me.lblFormula.Text = "Setting Value"
        Me.lblFormula.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblFormula.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblFormula.TextBackColor = System.Drawing.Color.Transparent
        Me.lblFormula.Val = "Setting Value"
        '
        'lblChoices
        '
        Me.lblChoices.FontBold = False
        Me.lblChoices.Location = New System.Drawing.Point(8, 118)
        Me.lblChoices.Name = "lblChoices"
        Me.lblChoices.Size = New System.Drawing.Size(98, 18)
        Me.lblChoices.TabIndex = 36
        Me.lblChoices.TabStop = False
        Me.lblChoices.Text = "Choices"
        Me.lblChoices.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblChoices.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblChoices.TextBackColor = System.Drawing.Color.Transparent
        Me.lblChoices.Val = "Choices"
        '
        'grdChoices
        '
        Me.grdChoices.ClmCnt = 0
        Me.grdChoices.ClmHeaderSelect = False
        Me.grdChoices.ClmHeaderVisible = True
        Me.grdChoices.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdChoices.GridEditMode = Models.TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdChoices.Location = New System.Drawing.Point(114, 118)
        Me.grdChoices.MultiSelect = False
        Me.grdChoices.Name = "grdChoices"
        Me.grdChoices.RowCnt = 0
        Me.grdChoices.RowHeaderSelect = False
        Me.grdChoices.SelectedStr = ""
        Me.grdChoices.SelectedVal = Nothing
        Me.grdChoices.Size = New System.Drawing.Size(335, 107)
        Me.grdChoices.TabIndex = 35
        Me.grdChoices.TextBackColor = System.Drawing.Color.Transparent
        Me.grdChoices.Val = ""
        '
        'cmbInputMode
        '
        Me.cmbInputMode.HasBlankItem = False
        Me.cmbInputMode.Location = New System.Drawing.Point(112, 50)
        Me.cmbInputMode.Name = "cmbInputMode"
        Me.cmbInputMode.NoEventByDataSet = False
        Me.cmbInputMode.SelectedData = Nothing
        Me.cmbInputMode.SelectedIndex = -1
        Me.cmbInputMode.SelectedKey = ""
        Me.cmbInputMode.Size = New System.Drawing.Size(156, 22)
        Me.cmbInputMode.TabIndex = 6
        Me.cmbInputMode.TextBackColor = System.Drawing.Color.Transparent
        Me.cmbInputMode.Val = ""
        '
        'lblInputMode
        '
        Me.lblInputMode.FontBold = False
        Me.lblInputMode.Location = New System.Drawing.Point(6, 50)
        Me.lblInputMode.Name = "lblInputMode"
        Me.lblInputMode.Size = New System.Drawing.Size(65, 18)
        Me.lblInputMode.TabIndex = 5
        Me.lblInputMode.TabStop = False
        Me.lblInputMode.Text = "How to set"
        Me.lblInputMode.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblInputMode.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblInputMode.TextBackColor = System.Drawing.Color.Transparent
        Me.lblInputMode.Val = "How to set"
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(335, 52)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(81, 15)
        Me.lblHelp.TabIndex = 7
        Me.lblHelp.TabStop = False
        Me.lblHelp.Text = "How to create"
        '
        'btnMacroHelp
        '
        Me.btnMacroHelp.BtnKind = Models.TComBtnS.EBtnKind.BTN_HELP
        Me.btnMacroHelp.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_S
        Me.btnMacroHelp.Location = New System.Drawing.Point(418, 48)
        Me.btnMacroHelp.Name = "btnMacroHelp"
        Me.btnMacroHelp.Size = New System.Drawing.Size(41, 26)
        Me.btnMacroHelp.TabIndex = 8
        Me.btnMacroHelp.Text = "?"
        Me.btnMacroHelp.TextBackColor = System.Drawing.Color.Transparent
        Me.btnMacroHelp.Val = "?"
        '
        'txtMax
        '
        Me.txtMax.BackColor = System.Drawing.Color.Transparent
        Me.txtMax.Location = New System.Drawing.Point(268, 94)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(130, 20)
        Me.txtMax.TabIndex = 15
        Me.txtMax.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtMax.TextKind = Models.TComTxtSngl.ETextKind.CODE_VAL
        Me.txtMax.Val = ""
        '
        'lblRange2
        '
        Me.lblRange2.FontBold = False
        Me.lblRange2.Location = New System.Drawing.Point(241, 96)
        Me.lblRange2.Name = "lblRange2"
        Me.lblRange2.Size = New System.Drawing.Size(25, 18)
        Me.lblRange2.TabIndex = 14
        Me.lblRange2.TabStop = False
        Me.lblRange2.Text = "->"
        Me.lblRange2.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblRange2.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblRange2.TextBackColor = System.Drawing.Color.Transparent
        Me.lblRange2.Val = "->"
        '
        'txtMin
        '
        Me.txtMin.BackColor = System.Drawing.Color.Transparent
        Me.txtMin.Location = New System.Drawing.Point(112, 94)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(130, 20)
        Me.txtMin.TabIndex = 13
        Me.txtMin.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtMin.TextKind = Models.TComTxtSngl.ETextKind.CODE_VAL
        Me.txtMin.Val = ""
        '
        'lblRange
        '
        Me.lblRange.FontBold = False
        Me.lblRange.Location = New System.Drawing.Point(6, 94)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(100, 18)
        Me.lblRange.TabIndex = 12
        Me.lblRange.TabStop = False
        Me.lblRange.Text = "Value range"
        Me.lblRange.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblRange.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblRange.TextBackColor = System.Drawing.Color.Transparent
        Me.lblRange.Val = "Value range"
        '
        'chkReadonly
        '
        Me.chkReadonly.AutoSize = True
        Me.chkReadonly.Checked = False
        Me.chkReadonly.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.chkReadonly.Location = New System.Drawing.Point(266, 73)
        Me.chkReadonly.Name = "chkReadonly"
        Me.chkReadonly.Size = New System.Drawing.Size(181, 19)
        Me.chkReadonly.TabIndex = 11
        Me.chkReadonly.Text = "Readonly or automatic setting"
        Me.chkReadonly.TextBackColor = System.Drawing.Color.Transparent
        Me.chkReadonly.Val = "0"
        '
        'txtDefVal
        '
        Me.txtDefVal.BackColor = System.Drawing.Color.Transparent
        Me.txtDefVal.Location = New System.Drawing.Point(112, 72)
        Me.txtDefVal.Name = "txtDefVal"
        Me.txtDefVal.Size = New System.Drawing.Size(130, 20)
        Me.txtDefVal.TabIndex = 10
        Me.txtDefVal.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtDefVal.TextKind = Models.TComTxtSngl.ETextKind.CODE_VAL
        Me.txtDefVal.Val = ""
        '
        'lblDefVal
        '
        Me.lblDefVal.FontBold = False
        Me.lblDefVal.Location = New System.Drawing.Point(6, 70)
        Me.lblDefVal.Name = "lblDefVal"
        Me.lblDefVal.Size = New System.Drawing.Size(79, 18)
        Me.lblDefVal.TabIndex = 9
        Me.lblDefVal.TabStop = False
        Me.lblDefVal.Text = "Default Value"
        Me.lblDefVal.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblDefVal.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblDefVal.TextBackColor = System.Drawing.Color.Transparent
        Me.lblDefVal.Val = "Default Value"
        '
        'txtNote
        '
        Me.txtNote.BackColor = System.Drawing.Color.Transparent
        Me.txtNote.Location = New System.Drawing.Point(116, 318)
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(254, 21)
        Me.txtNote.TabIndex = 25
        Me.txtNote.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtNote.TextKind = Models.TComTxtSngl.ETextKind.NOTE
        Me.txtNote.Val = ""
        '
        'lblNote
        '
        Me.lblNote.FontBold = False
        Me.lblNote.Location = New System.Drawing.Point(10, 318)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(53, 15)
        Me.lblNote.TabIndex = 24
        Me.lblNote.TabStop = False
        Me.lblNote.Text = "Note"
        Me.lblNote.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblNote.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblNote.TextBackColor = System.Drawing.Color.Transparent
        Me.lblNote.Val = "Note"
        '
        'txtDscn
        '
        Me.txtDscn.BackColor = System.Drawing.Color.Transparent
        Me.txtDscn.Location = New System.Drawing.Point(112, 28)
        Me.txtDscn.Name = "txtDscn"
        Me.txtDscn.Size = New System.Drawing.Size(226, 21)
        Me.txtDscn.TabIndex = 4
        Me.txtDscn.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtDscn.TextKind = Models.TComTxtSngl.ETextKind.ANY_J
        Me.txtDscn.Val = ""
        '
        'lblDscn
        '
        Me.lblDscn.FontBold = False
        Me.lblDscn.Location = New System.Drawing.Point(6, 29)
        Me.lblDscn.Name = "lblDscn"
        Me.lblDscn.Size = New System.Drawing.Size(70, 19)
        Me.lblDscn.TabIndex = 3
        Me.lblDscn.TabStop = False
        Me.lblDscn.Text = "Description"
        Me.lblDscn.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblDscn.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblDscn.TextBackColor = System.Drawing.Color.Transparent
        Me.lblDscn.Val = "Description"
        '
        'lblNm
        '
        Me.lblNm.FontBold = False
        Me.lblNm.Location = New System.Drawing.Point(6, 6)
        Me.lblNm.Name = "lblNm"
        Me.lblNm.Size = New System.Drawing.Size(51, 19)
        Me.lblNm.TabIndex = 1
        Me.lblNm.TabStop = False
        Me.lblNm.Text = "Name"
        Me.lblNm.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblNm.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblNm.TextBackColor = System.Drawing.Color.Transparent
        Me.lblNm.Val = "Name"
        '
        'txtNm
        '
        Me.txtNm.BackColor = System.Drawing.Color.Transparent
        Me.txtNm.Location = New System.Drawing.Point(112, 6)
        Me.txtNm.Name = "txtNm"
        Me.txtNm.Size = New System.Drawing.Size(160, 22)
        Me.txtNm.TabIndex = 2
        Me.txtNm.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtNm.TextKind = Models.TComTxtSngl.ETextKind.NM
        Me.txtNm.Val = ""
        '
        'tabParam
        '
        Me.tabParam.Controls.Add(Me.lblOther)
        Me.tabParam.Controls.Add(Me.grdOther)
        Me.tabParam.Controls.Add(Me.lblAddCharExp)
        Me.tabParam.Controls.Add(Me.lblAddChar)
        Me.tabParam.Controls.Add(Me.txtAddChar)
        Me.tabParam.Controls.Add(Me.lblMacro)
        Me.tabParam.Controls.Add(Me.txtMacro)
        Me.tabParam.Controls.Add(Me.chkNoOutputByDef)
        Me.tabParam.Controls.Add(Me.chkCodeGenerate)
        Me.tabParam.Location = New System.Drawing.Point(4, 22)
        Me.tabParam.Name = "tabParam"
        Me.tabParam.Padding = New System.Windows.Forms.Padding(3)
        Me.tabParam.Size = New System.Drawing.Size(468, 388)
        Me.tabParam.TabIndex = 3
        Me.tabParam.Text = "Code generator"
        Me.tabParam.UseVisualStyleBackColor = True
        '
        'lblOther
        '
        Me.lblOther.FontBold = False
        Me.lblOther.Location = New System.Drawing.Point(8, 274)
        Me.lblOther.Name = "lblOther"
        Me.lblOther.Size = New System.Drawing.Size(91, 18)
        Me.lblOther.TabIndex = 35
        Me.lblOther.TabStop = False
        Me.lblOther.Text = "OtherTarget"
        Me.lblOther.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblOther.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblOther.TextBackColor = System.Drawing.Color.Transparent
        Me.lblOther.Val = "OtherTarget"
        '
        'grdOther
        '
        Me.grdOther.ClmCnt = 0
        Me.grdOther.ClmHeaderSelect = False
        Me.grdOther.ClmHeaderVisible = True
        Me.grdOther.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdOther.GridEditMode = Models.TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdOther.Location = New System.Drawing.Point(118, 274)
        Me.grdOther.MultiSelect = False
        Me.grdOther.Name = "grdOther"
        Me.grdOther.RowCnt = 0
        Me.grdOther.RowHeaderSelect = False
        Me.grdOther.SelectedStr = ""
        Me.grdOther.SelectedVal = Nothing
        Me.grdOther.Size = New System.Drawing.Size(244, 68)
        Me.grdOther.TabIndex = 34
        Me.grdOther.TextBackColor = System.Drawing.Color.Transparent
        Me.grdOther.Val = ""
        '
        'lblAddCharExp
        '
        Me.lblAddCharExp.FontBold = False
        Me.lblAddCharExp.Location = New System.Drawing.Point(113, 218)
        Me.lblAddCharExp.Name = "lblAddCharExp"
        Me.lblAddCharExp.Size = New System.Drawing.Size(348, 18)
        Me.lblAddCharExp.TabIndex = 31
        Me.lblAddCharExp.TabStop = False
        Me.lblAddCharExp.Text = "(If not specified, multiple Parameters are replaced with line break.)"
        Me.lblAddCharExp.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblAddCharExp.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblAddCharExp.TextBackColor = System.Drawing.Color.Transparent
        Me.lblAddCharExp.Val = "(If not specified, multiple Parameters are replaced with line break.)"
        '
        'lblAddChar
        '
        Me.lblAddChar.FontBold = False
        Me.lblAddChar.Location = New System.Drawing.Point(113, 176)
        Me.lblAddChar.Name = "lblAddChar"
        Me.lblAddChar.Size = New System.Drawing.Size(282, 18)
        Me.lblAddChar.TabIndex = 29
        Me.lblAddChar.TabStop = False
        Me.lblAddChar.Text = "Delimiter for multiple Parameters replacement"
        Me.lblAddChar.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblAddChar.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblAddChar.TextBackColor = System.Drawing.Color.Transparent
        Me.lblAddChar.Val = "Delimiter for multiple Parameters replacement"
        '
        'txtAddChar
        '
        Me.txtAddChar.BackColor = System.Drawing.Color.Transparent
        Me.txtAddChar.Location = New System.Drawing.Point(113, 194)
        Me.txtAddChar.Name = "txtAddChar"
        Me.txtAddChar.Size = New System.Drawing.Size(46, 20)
        Me.txtAddChar.TabIndex = 30
        Me.txtAddChar.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtAddChar.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
        Me.txtAddChar.Val = ""
        '
        'lblMacro
        '
        Me.lblMacro.FontBold = False
        Me.lblMacro.Location = New System.Drawing.Point(7, 134)
        Me.lblMacro.Name = "lblMacro"
        Me.lblMacro.Size = New System.Drawing.Size(188, 18)
        Me.lblMacro.TabIndex = 27
        Me.lblMacro.TabStop = False
        Me.lblMacro.Text = "Replacement Macro by Parameter"
        Me.lblMacro.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblMacro.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblMacro.TextBackColor = System.Drawing.Color.Transparent
        Me.lblMacro.Val = "Replacement Macro by Parameter"
        '
        'txtMacro
        '
        Me.txtMacro.BackColor = System.Drawing.Color.Transparent
        Me.txtMacro.Location = New System.Drawing.Point(113, 153)
        Me.txtMacro.Name = "txtMacro"
        Me.txtMacro.Size = New System.Drawing.Size(246, 20)
        Me.txtMacro.TabIndex = 28
        Me.txtMacro.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtMacro.TextKind = Models.TComTxtSngl.ETextKind.ANY_E
        Me.txtMacro.Val = ""
        '
        'chkNoOutputByDef
        '
        Me.chkNoOutputByDef.AutoSize = True
        Me.chkNoOutputByDef.Checked = False
        Me.chkNoOutputByDef.Location = New System.Drawing.Point(8, 28)
        Me.chkNoOutputByDef.Name = "chkNoOutputByDef"
        Me.chkNoOutputByDef.Size = New System.Drawing.Size(253, 19)
        Me.chkNoOutputByDef.TabIndex = 2
        Me.chkNoOutputByDef.Text = "In the case of default, Code does not output"
        Me.chkNoOutputByDef.TextBackColor = System.Drawing.Color.Transparent
        Me.chkNoOutputByDef.Val = "0"
        '
        'chkCodeGenerate
        '
        Me.chkCodeGenerate.AutoSize = True
        Me.chkCodeGenerate.Checked = False
        Me.chkCodeGenerate.Location = New System.Drawing.Point(8, 6)
        Me.chkCodeGenerate.Name = "chkCodeGenerate"
        Me.chkCodeGenerate.Size = New System.Drawing.Size(223, 19)
        Me.chkCodeGenerate.TabIndex = 1
        Me.chkCodeGenerate.Text = "Setting a variable (register) to a value"
        Me.chkCodeGenerate.TextBackColor = System.Drawing.Color.Transparent
        Me.chkCodeGenerate.Val = "0"
        '
        'FComModifier
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(481, 424)
        Me.Controls.Add(Me.tabBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MinimumSize = New System.Drawing.Size(50, 50)
        Me.Name = "FComModifier"
        Me.Text = "Parameter"
        Me.Controls.SetChildIndex(Me.tabBase, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.tabBase.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabMain.PerformLayout()
        Me.tabParam.ResumeLayout(False)
        Me.tabParam.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents tabBase As System.Windows.Forms.TabControl
    Protected WithEvents tabMain As System.Windows.Forms.TabPage
    Protected WithEvents tabParam As System.Windows.Forms.TabPage
    Private WithEvents chkReadonly As Models.TComChkDef
    Private WithEvents txtDefVal As Models.TComTxtSngl
    Private WithEvents lblDefVal As Models.TComLblDef
    Private WithEvents txtNote As Models.TComTxtSngl
    Private WithEvents lblNote As Models.TComLblDef
    Private WithEvents txtDscn As Models.TComTxtSngl
    Private WithEvents lblDscn As Models.TComLblDef
    Private WithEvents lblNm As Models.TComLblDef
    Private WithEvents txtNm As Models.TComTxtSngl
    Private WithEvents chkNoOutputByDef As Models.TComChkDef
    Private WithEvents chkCodeGenerate As Models.TComChkDef
    Private WithEvents txtMax As Models.TComTxtSngl
    Private WithEvents lblRange2 As Models.TComLblDef
    Private WithEvents txtMin As Models.TComTxtSngl
    Private WithEvents lblRange As Models.TComLblDef
    Private WithEvents lblHelp As Util.TLblBase
    Private WithEvents btnMacroHelp As Models.TComBtnS
    Private WithEvents cmbInputMode As Models.TComCmbEnum
    Private WithEvents lblInputMode As Models.TComLblDef
    Private WithEvents lblAddCharExp As Models.TComLblDef
    Private WithEvents lblAddChar As Models.TComLblDef
    Private WithEvents txtAddChar As Models.TComTxtSngl
    Private WithEvents lblMacro As Models.TComLblDef
    Private WithEvents txtMacro As Models.TComTxtSngl
    Private WithEvents lblChoices As Models.TComLblDef
    Private WithEvents grdChoices As Models.TComGrdDef
    Private WithEvents lblOther As Models.TComLblDef
    Private WithEvents grdOther As Models.TComGrdDef
    Private WithEvents pnlFormula As Models.TComFormulaEdit
    Private WithEvents lblFormula As Models.TComLblDef
    Private WithEvents lblNameSub As Models.TComLblDef
End Class
