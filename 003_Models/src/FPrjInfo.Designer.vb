Imports Util

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPrjInfo
    Inherits FBaseEdit

    'Form は dispose をオーバーライドしてコンポーネントリストをクリーンアップします。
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
        Me.tpgLoadCmd = New System.Windows.Forms.TabPage
        Me.btnLoadCmdHelp = New TComBtnS
        Me.btnLoadCmdWkDir = New TComBtnS
        Me.txtLoadCmdWkDir = New TComTxtSngl
        Me.lblLoadCmdWkDir = New TComLblDef
        Me.btnLoadCmdToFile = New TComBtnS
        Me.lblLoadCmdToFile = New TComLblDef
        Me.btnLoadCmdFromFile = New TComBtnS
        Me.lblLoadCmdFromFile = New TComLblDef
        Me.grdLoadCmd = New TComGrdDef
        Me.tabCtrl = New System.Windows.Forms.TabControl
        Me.tpgEnv = New System.Windows.Forms.TabPage
        Me.lblDefEnc = New TComLblDef
        Me.lblDefEncTitle = New TComLblDef
        Me.cmbEncoding = New TComCmbDef
        Me.lblEncoding = New TComLblDef
        Me.cmbDocPath = New TComCmbEnum
        Me.btnDocPath = New TComBtnS
        Me.txtDocPath = New TComTxtSngl
        Me.lblDocPath = New TComLblDef
        Me.lblPfSelect = New TComLblDef
        Me.cmbPlatform = New TComCmbEnum
        Me.lblPriortyRange = New TComLblDef
        Me.pnlIntLvl = New TComPnlIntLvlRng
        Me.txtPrjPath = New TComTxtSngl
        Me.lblPrjPath = New TComLblDef
        Me.btnGenPathDialg = New TComBtnS
        Me.btnGenFileNmDialg = New TComBtnS
        Me.txtGenFileNm = New TComTxtSngl
        Me.txtGenDirPath = New TComTxtSngl
        Me.txtPrjNm = New TComTxtSngl
        Me.lblPrjNm = New TComLblDef
        Me.lblCodeGenNm = New TComLblDef
        Me.lblCodeGenPath = New TComLblDef
        Me.tpgGen = New System.Windows.Forms.TabPage
        Me.chkNoPf = New TComChkDef
        Me.chkUseChar = New TComChkDef
        Me.chkOutputMemo = New TComChkDef
        Me.lblInclude = New TComLblDef
        Me.grdInclude = New TComGrdDef
        Me.btnCodeGenTree = New TComBtnM
        Me.chkMainFuncIsVoid = New TComChkDef
        Me.chkGenTaskPrcMacro = New TComChkDef
        Me.chkUseDbl = New TComChkDef
        Me.cmbGenerateBy = New TComCmbDef
        Me.lblGenerateBy = New TComLblDef
        Me.btnViewTypeDef = New TComBtnM
        Me.chkUseS8U8 = New TComChkDef
        Me.chkGenTypeDef = New TComChkDef
        Me.chkAddIdleTask = New TComChkDef
        Me.tpgStartCode = New System.Windows.Forms.TabPage
        Me.btnInsertToStartCode = New TComBtnS
        Me.txtStartCode = New Models.TComMdlCodeEdit
        Me.tpgBldCmd = New System.Windows.Forms.TabPage
        Me.txtBuildDelay = New TComTxtNum
        Me.lblBuildDelay = New TComLblDef
        Me.btnBldCmdHelp = New TComBtnS
        Me.btnBldCmdWkDir = New TComBtnS
        Me.txtBldCmdWkDir = New TComTxtSngl
        Me.lblBldCmdWkDir = New TComLblDef
        Me.btnBldCmdToFile = New TComBtnS
        Me.lblBldCmdToFile = New TComLblDef
        Me.btnBldCmdFromFile = New TComBtnS
        Me.lblBldCmdFromFile = New TComLblDef
        Me.grdBldCmd = New TComGrdDef
        Me.tpgLoadCmd.SuspendLayout()
        Me.tabCtrl.SuspendLayout()
        Me.tpgEnv.SuspendLayout()
        Me.tpgGen.SuspendLayout()
        Me.tpgStartCode.SuspendLayout()
        Me.tpgBldCmd.SuspendLayout()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(517, 0)
        '
        'tpgLoadCmd
        '
        Me.tpgLoadCmd.Controls.Add(Me.btnLoadCmdHelp)
        Me.tpgLoadCmd.Controls.Add(Me.btnLoadCmdWkDir)
        Me.tpgLoadCmd.Controls.Add(Me.txtLoadCmdWkDir)
        Me.tpgLoadCmd.Controls.Add(Me.lblLoadCmdWkDir)
        Me.tpgLoadCmd.Controls.Add(Me.btnLoadCmdToFile)
        Me.tpgLoadCmd.Controls.Add(Me.lblLoadCmdToFile)
        Me.tpgLoadCmd.Controls.Add(Me.btnLoadCmdFromFile)
        Me.tpgLoadCmd.Controls.Add(Me.lblLoadCmdFromFile)
        Me.tpgLoadCmd.Controls.Add(Me.grdLoadCmd)
        Me.tpgLoadCmd.Location = New System.Drawing.Point(4, 22)
        Me.tpgLoadCmd.Name = "tpgLoadCmd"
        Me.tpgLoadCmd.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgLoadCmd.Size = New System.Drawing.Size(565, 260)
        Me.tpgLoadCmd.TabIndex = 4
        Me.tpgLoadCmd.Text = "Load Command"
        Me.tpgLoadCmd.UseVisualStyleBackColor = True
        '
        'btnLoadCmdHelp
        '
        Me.btnLoadCmdHelp.BtnKind = TComBtnS.EBtnKind.BTN_HELP
        Me.btnLoadCmdHelp.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnLoadCmdHelp.Location = New System.Drawing.Point(520, 2)
        Me.btnLoadCmdHelp.Name = "btnLoadCmdHelp"
        Me.btnLoadCmdHelp.Size = New System.Drawing.Size(41, 26)
        Me.btnLoadCmdHelp.TabIndex = 8
        Me.btnLoadCmdHelp.Text = "?"
        Me.btnLoadCmdHelp.TextBackColor = System.Drawing.Color.Transparent
        Me.btnLoadCmdHelp.Val = "?"
        '
        'btnLoadCmdWkDir
        '
        Me.btnLoadCmdWkDir.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnLoadCmdWkDir.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnLoadCmdWkDir.Location = New System.Drawing.Point(478, 2)
        Me.btnLoadCmdWkDir.Name = "btnLoadCmdWkDir"
        Me.btnLoadCmdWkDir.Size = New System.Drawing.Size(41, 25)
        Me.btnLoadCmdWkDir.TabIndex = 7
        Me.btnLoadCmdWkDir.Text = "..."
        Me.btnLoadCmdWkDir.TextBackColor = System.Drawing.Color.Transparent
        Me.btnLoadCmdWkDir.Val = "..."
        '
        'txtLoadCmdWkDir
        '
        Me.txtLoadCmdWkDir.BackColor = System.Drawing.Color.Transparent
        Me.txtLoadCmdWkDir.Location = New System.Drawing.Point(364, 4)
        Me.txtLoadCmdWkDir.Name = "txtLoadCmdWkDir"
        Me.txtLoadCmdWkDir.Size = New System.Drawing.Size(110, 23)
        Me.txtLoadCmdWkDir.TabIndex = 6
        Me.txtLoadCmdWkDir.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtLoadCmdWkDir.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtLoadCmdWkDir.Val = ""
        '
        'lblLoadCmdWkDir
        '
        Me.lblLoadCmdWkDir.FontBold = False
        Me.lblLoadCmdWkDir.Location = New System.Drawing.Point(266, 6)
        Me.lblLoadCmdWkDir.Name = "lblLoadCmdWkDir"
        Me.lblLoadCmdWkDir.Size = New System.Drawing.Size(96, 18)
        Me.lblLoadCmdWkDir.TabIndex = 5
        Me.lblLoadCmdWkDir.TabStop = False
        Me.lblLoadCmdWkDir.Text = "Working Directory"
        Me.lblLoadCmdWkDir.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblLoadCmdWkDir.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblLoadCmdWkDir.TextBackColor = System.Drawing.Color.Transparent
        Me.lblLoadCmdWkDir.Val = "Working Directory"
        '
        'btnLoadCmdToFile
        '
        Me.btnLoadCmdToFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnLoadCmdToFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnLoadCmdToFile.Location = New System.Drawing.Point(218, 2)
        Me.btnLoadCmdToFile.Name = "btnLoadCmdToFile"
        Me.btnLoadCmdToFile.Size = New System.Drawing.Size(41, 24)
        Me.btnLoadCmdToFile.TabIndex = 4
        Me.btnLoadCmdToFile.Text = "..."
        Me.btnLoadCmdToFile.TextBackColor = System.Drawing.Color.Transparent
        Me.btnLoadCmdToFile.Val = "..."
        '
        'lblLoadCmdToFile
        '
        Me.lblLoadCmdToFile.FontBold = False
        Me.lblLoadCmdToFile.Location = New System.Drawing.Point(136, 6)
        Me.lblLoadCmdToFile.Name = "lblLoadCmdToFile"
        Me.lblLoadCmdToFile.Size = New System.Drawing.Size(80, 18)
        Me.lblLoadCmdToFile.TabIndex = 3
        Me.lblLoadCmdToFile.TabStop = False
        Me.lblLoadCmdToFile.Text = "Output to file"
        Me.lblLoadCmdToFile.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblLoadCmdToFile.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblLoadCmdToFile.TextBackColor = System.Drawing.Color.Transparent
        Me.lblLoadCmdToFile.Val = "Output to file"
        '
        'btnLoadCmdFromFile
        '
        Me.btnLoadCmdFromFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnLoadCmdFromFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnLoadCmdFromFile.Location = New System.Drawing.Point(88, 2)
        Me.btnLoadCmdFromFile.Name = "btnLoadCmdFromFile"
        Me.btnLoadCmdFromFile.Size = New System.Drawing.Size(41, 24)
        Me.btnLoadCmdFromFile.TabIndex = 2
        Me.btnLoadCmdFromFile.Text = "..."
        Me.btnLoadCmdFromFile.TextBackColor = System.Drawing.Color.Transparent
        Me.btnLoadCmdFromFile.Val = "..."
        '
        'lblLoadCmdFromFile
        '
        Me.lblLoadCmdFromFile.FontBold = False
        Me.lblLoadCmdFromFile.Location = New System.Drawing.Point(6, 6)
        Me.lblLoadCmdFromFile.Name = "lblLoadCmdFromFile"
        Me.lblLoadCmdFromFile.Size = New System.Drawing.Size(80, 18)
        Me.lblLoadCmdFromFile.TabIndex = 1
        Me.lblLoadCmdFromFile.TabStop = False
        Me.lblLoadCmdFromFile.Text = "Input from file"
        Me.lblLoadCmdFromFile.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblLoadCmdFromFile.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblLoadCmdFromFile.TextBackColor = System.Drawing.Color.Transparent
        Me.lblLoadCmdFromFile.Val = "Input from file"
        '
        'grdLoadCmd
        '
        Me.grdLoadCmd.ClmCnt = 0
        Me.grdLoadCmd.ClmHeaderSelect = False
        Me.grdLoadCmd.ClmHeaderVisible = True
        Me.grdLoadCmd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdLoadCmd.GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdLoadCmd.Location = New System.Drawing.Point(6, 28)
        Me.grdLoadCmd.MultiSelect = False
        Me.grdLoadCmd.Name = "grdLoadCmd"
        Me.grdLoadCmd.RowCnt = 0
        Me.grdLoadCmd.RowHeaderSelect = False
        Me.grdLoadCmd.SelectedStr = ""
        Me.grdLoadCmd.SelectedVal = Nothing
        Me.grdLoadCmd.Size = New System.Drawing.Size(552, 227)
        Me.grdLoadCmd.TabIndex = 9
        Me.grdLoadCmd.TextBackColor = System.Drawing.Color.Transparent
        Me.grdLoadCmd.Val = ""
        '
        'tabCtrl
        '
        Me.tabCtrl.Controls.Add(Me.tpgEnv)
        Me.tabCtrl.Controls.Add(Me.tpgGen)
        Me.tabCtrl.Controls.Add(Me.tpgStartCode)
        Me.tabCtrl.Controls.Add(Me.tpgBldCmd)
        Me.tabCtrl.Controls.Add(Me.tpgLoadCmd)
        Me.tabCtrl.Location = New System.Drawing.Point(2, 5)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.SelectedIndex = 0
        Me.tabCtrl.Size = New System.Drawing.Size(573, 286)
        Me.tabCtrl.TabIndex = 16
        '
        'tpgEnv
        '
        Me.tpgEnv.Controls.Add(Me.lblDefEnc)
        Me.tpgEnv.Controls.Add(Me.lblDefEncTitle)
        Me.tpgEnv.Controls.Add(Me.cmbEncoding)
        Me.tpgEnv.Controls.Add(Me.lblEncoding)
        Me.tpgEnv.Controls.Add(Me.cmbDocPath)
        Me.tpgEnv.Controls.Add(Me.btnDocPath)
        Me.tpgEnv.Controls.Add(Me.txtDocPath)
        Me.tpgEnv.Controls.Add(Me.lblDocPath)
        Me.tpgEnv.Controls.Add(Me.lblPfSelect)
        Me.tpgEnv.Controls.Add(Me.cmbPlatform)
        Me.tpgEnv.Controls.Add(Me.lblPriortyRange)
        Me.tpgEnv.Controls.Add(Me.pnlIntLvl)
        Me.tpgEnv.Controls.Add(Me.txtPrjPath)
        Me.tpgEnv.Controls.Add(Me.lblPrjPath)
        Me.tpgEnv.Controls.Add(Me.btnGenPathDialg)
        Me.tpgEnv.Controls.Add(Me.btnGenFileNmDialg)
        Me.tpgEnv.Controls.Add(Me.txtGenFileNm)
        Me.tpgEnv.Controls.Add(Me.txtGenDirPath)
        Me.tpgEnv.Controls.Add(Me.txtPrjNm)
        Me.tpgEnv.Controls.Add(Me.lblPrjNm)
        Me.tpgEnv.Controls.Add(Me.lblCodeGenNm)
        Me.tpgEnv.Controls.Add(Me.lblCodeGenPath)
        Me.tpgEnv.Location = New System.Drawing.Point(4, 22)
        Me.tpgEnv.Name = "tpgEnv"
        Me.tpgEnv.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgEnv.Size = New System.Drawing.Size(565, 260)
        Me.tpgEnv.TabIndex = 0
        Me.tpgEnv.Text = "Configuration"
        Me.tpgEnv.UseVisualStyleBackColor = True
        '
        'lblDefEnc
        '
        Me.lblDefEnc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDefEnc.FontBold = False
        Me.lblDefEnc.Location = New System.Drawing.Point(438, 108)
        Me.lblDefEnc.Name = "lblDefEnc"
        Me.lblDefEnc.Size = New System.Drawing.Size(122, 18)
        Me.lblDefEnc.TabIndex = 22
        Me.lblDefEnc.TabStop = False
        Me.lblDefEnc.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblDefEnc.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblDefEnc.TextBackColor = System.Drawing.Color.Transparent
        Me.lblDefEnc.Val = ""
        '
        'lblDefEncTitle
        '
        Me.lblDefEncTitle.FontBold = False
        Me.lblDefEncTitle.Location = New System.Drawing.Point(378, 108)
        Me.lblDefEncTitle.Name = "lblDefEncTitle"
        Me.lblDefEncTitle.Size = New System.Drawing.Size(54, 18)
        Me.lblDefEncTitle.TabIndex = 21
        Me.lblDefEncTitle.TabStop = False
        Me.lblDefEncTitle.Text = "デフォルト:"
        Me.lblDefEncTitle.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblDefEncTitle.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblDefEncTitle.TextBackColor = System.Drawing.Color.Transparent
        Me.lblDefEncTitle.Val = "デフォルト:"
        '
        'cmbEncoding
        '
        Me.cmbEncoding.HasBlankItem = False
        Me.cmbEncoding.Location = New System.Drawing.Point(136, 108)
        Me.cmbEncoding.Name = "cmbEncoding"
        Me.cmbEncoding.NoEventByDataSet = False
        Me.cmbEncoding.SelectedData = Nothing
        Me.cmbEncoding.SelectedIndex = -1
        Me.cmbEncoding.SelectedKey = ""
        Me.cmbEncoding.Size = New System.Drawing.Size(238, 22)
        Me.cmbEncoding.TabIndex = 20
        Me.cmbEncoding.TextBackColor = System.Drawing.Color.Transparent
        Me.cmbEncoding.Val = Nothing
        '
        'lblEncoding
        '
        Me.lblEncoding.FontBold = False
        Me.lblEncoding.Location = New System.Drawing.Point(6, 110)
        Me.lblEncoding.Name = "lblEncoding"
        Me.lblEncoding.Size = New System.Drawing.Size(126, 18)
        Me.lblEncoding.TabIndex = 19
        Me.lblEncoding.TabStop = False
        Me.lblEncoding.Text = "Encoding"
        Me.lblEncoding.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblEncoding.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblEncoding.TextBackColor = System.Drawing.Color.Transparent
        Me.lblEncoding.Val = "Encoding"
        '
        'cmbDocPath
        '
        Me.cmbDocPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbDocPath.HasBlankItem = False
        Me.cmbDocPath.Location = New System.Drawing.Point(161, 226)
        Me.cmbDocPath.Name = "cmbDocPath"
        Me.cmbDocPath.NoEventByDataSet = False
        Me.cmbDocPath.SelectedData = Nothing
        Me.cmbDocPath.SelectedIndex = -1
        Me.cmbDocPath.SelectedKey = ""
        Me.cmbDocPath.Size = New System.Drawing.Size(119, 22)
        Me.cmbDocPath.TabIndex = 15
        Me.cmbDocPath.TextBackColor = System.Drawing.Color.Transparent
        Me.cmbDocPath.Val = ""
        Me.cmbDocPath.Visible = False
        '
        'btnDocPath
        '
        Me.btnDocPath.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnDocPath.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnDocPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDocPath.Location = New System.Drawing.Point(496, 225)
        Me.btnDocPath.Name = "btnDocPath"
        Me.btnDocPath.Size = New System.Drawing.Size(41, 20)
        Me.btnDocPath.TabIndex = 17
        Me.btnDocPath.Text = "..."
        Me.btnDocPath.TextBackColor = System.Drawing.Color.Transparent
        Me.btnDocPath.Val = "..."
        Me.btnDocPath.Visible = False
        '
        'txtDocPath
        '
        Me.txtDocPath.BackColor = System.Drawing.Color.Transparent
        Me.txtDocPath.Location = New System.Drawing.Point(284, 226)
        Me.txtDocPath.Name = "txtDocPath"
        Me.txtDocPath.Size = New System.Drawing.Size(209, 23)
        Me.txtDocPath.TabIndex = 16
        Me.txtDocPath.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtDocPath.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtDocPath.Val = ""
        Me.txtDocPath.Visible = False
        '
        'lblDocPath
        '
        Me.lblDocPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDocPath.FontBold = False
        Me.lblDocPath.Location = New System.Drawing.Point(6, 226)
        Me.lblDocPath.Name = "lblDocPath"
        Me.lblDocPath.Size = New System.Drawing.Size(144, 18)
        Me.lblDocPath.TabIndex = 14
        Me.lblDocPath.TabStop = False
        Me.lblDocPath.Text = "Document File output path"
        Me.lblDocPath.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblDocPath.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblDocPath.TextBackColor = System.Drawing.Color.Transparent
        Me.lblDocPath.Val = "Document File output path"
        Me.lblDocPath.Visible = False
        '
        'lblPfSelect
        '
        Me.lblPfSelect.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPfSelect.FontBold = False
        Me.lblPfSelect.Location = New System.Drawing.Point(6, 82)
        Me.lblPfSelect.Name = "lblPfSelect"
        Me.lblPfSelect.Size = New System.Drawing.Size(126, 18)
        Me.lblPfSelect.TabIndex = 10
        Me.lblPfSelect.TabStop = False
        Me.lblPfSelect.Text = "Platoform"
        Me.lblPfSelect.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPfSelect.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPfSelect.TextBackColor = System.Drawing.Color.Transparent
        Me.lblPfSelect.Val = "Platoform"
        '
        'cmbPlatform
        '
        Me.cmbPlatform.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPlatform.HasBlankItem = False
        Me.cmbPlatform.Location = New System.Drawing.Point(136, 82)
        Me.cmbPlatform.Name = "cmbPlatform"
        Me.cmbPlatform.NoEventByDataSet = False
        Me.cmbPlatform.SelectedData = Nothing
        Me.cmbPlatform.SelectedIndex = -1
        Me.cmbPlatform.SelectedKey = ""
        Me.cmbPlatform.Size = New System.Drawing.Size(160, 22)
        Me.cmbPlatform.TabIndex = 11
        Me.cmbPlatform.TextBackColor = System.Drawing.Color.Transparent
        Me.cmbPlatform.Val = ""
        '
        'lblPriortyRange
        '
        Me.lblPriortyRange.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPriortyRange.FontBold = False
        Me.lblPriortyRange.Location = New System.Drawing.Point(6, 179)
        Me.lblPriortyRange.Name = "lblPriortyRange"
        Me.lblPriortyRange.Size = New System.Drawing.Size(135, 18)
        Me.lblPriortyRange.TabIndex = 12
        Me.lblPriortyRange.TabStop = False
        Me.lblPriortyRange.Text = "Set priority range"
        Me.lblPriortyRange.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPriortyRange.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPriortyRange.TextBackColor = System.Drawing.Color.Transparent
        Me.lblPriortyRange.Val = "Set priority range"
        Me.lblPriortyRange.Visible = False
        '
        'pnlIntLvl
        '
        Me.pnlIntLvl.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlIntLvl.Location = New System.Drawing.Point(161, 176)
        Me.pnlIntLvl.Name = "pnlIntLvl"
        Me.pnlIntLvl.Size = New System.Drawing.Size(336, 49)
        Me.pnlIntLvl.TabIndex = 13
        Me.pnlIntLvl.TextBackColor = System.Drawing.Color.Transparent
        Me.pnlIntLvl.Val = ""
        Me.pnlIntLvl.Visible = False
        '
        'txtPrjPath
        '
        Me.txtPrjPath.BackColor = System.Drawing.Color.Transparent
        Me.txtPrjPath.Location = New System.Drawing.Point(137, 32)
        Me.txtPrjPath.Name = "txtPrjPath"
        Me.txtPrjPath.Size = New System.Drawing.Size(275, 20)
        Me.txtPrjPath.TabIndex = 3
        Me.txtPrjPath.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPrjPath.TextKind = TComTxtSngl.ETextKind.FILE_NM
        Me.txtPrjPath.Val = ""
        '
        'lblPrjPath
        '
        Me.lblPrjPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrjPath.FontBold = False
        Me.lblPrjPath.Location = New System.Drawing.Point(6, 32)
        Me.lblPrjPath.Name = "lblPrjPath"
        Me.lblPrjPath.Size = New System.Drawing.Size(126, 18)
        Me.lblPrjPath.TabIndex = 2
        Me.lblPrjPath.TabStop = False
        Me.lblPrjPath.Text = "Project File Path"
        Me.lblPrjPath.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPrjPath.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPrjPath.TextBackColor = System.Drawing.Color.Transparent
        Me.lblPrjPath.Val = "Project File Path"
        '
        'btnGenPathDialg
        '
        Me.btnGenPathDialg.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnGenPathDialg.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnGenPathDialg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGenPathDialg.Location = New System.Drawing.Point(436, 56)
        Me.btnGenPathDialg.Name = "btnGenPathDialg"
        Me.btnGenPathDialg.Size = New System.Drawing.Size(41, 26)
        Me.btnGenPathDialg.TabIndex = 6
        Me.btnGenPathDialg.Text = "..."
        Me.btnGenPathDialg.TextBackColor = System.Drawing.Color.Transparent
        Me.btnGenPathDialg.Val = "..."
        '
        'btnGenFileNmDialg
        '
        Me.btnGenFileNmDialg.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnGenFileNmDialg.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnGenFileNmDialg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGenFileNmDialg.Location = New System.Drawing.Point(436, 156)
        Me.btnGenFileNmDialg.Name = "btnGenFileNmDialg"
        Me.btnGenFileNmDialg.Size = New System.Drawing.Size(41, 26)
        Me.btnGenFileNmDialg.TabIndex = 9
        Me.btnGenFileNmDialg.Text = "..."
        Me.btnGenFileNmDialg.TextBackColor = System.Drawing.Color.Transparent
        Me.btnGenFileNmDialg.Val = "..."
        Me.btnGenFileNmDialg.Visible = False
        '
        'txtGenFileNm
        '
        Me.txtGenFileNm.BackColor = System.Drawing.Color.Transparent
        Me.txtGenFileNm.Location = New System.Drawing.Point(161, 157)
        Me.txtGenFileNm.Name = "txtGenFileNm"
        Me.txtGenFileNm.Size = New System.Drawing.Size(281, 23)
        Me.txtGenFileNm.TabIndex = 8
        Me.txtGenFileNm.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtGenFileNm.TextKind = TComTxtSngl.ETextKind.FILE_NM
        Me.txtGenFileNm.Val = ""
        Me.txtGenFileNm.Visible = False
        '
        'txtGenDirPath
        '
        Me.txtGenDirPath.BackColor = System.Drawing.Color.Transparent
        Me.txtGenDirPath.Location = New System.Drawing.Point(137, 57)
        Me.txtGenDirPath.Name = "txtGenDirPath"
        Me.txtGenDirPath.Size = New System.Drawing.Size(281, 23)
        Me.txtGenDirPath.TabIndex = 5
        Me.txtGenDirPath.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtGenDirPath.TextKind = TComTxtSngl.ETextKind.FILE_NM
        Me.txtGenDirPath.Val = ""
        '
        'txtPrjNm
        '
        Me.txtPrjNm.BackColor = System.Drawing.Color.Transparent
        Me.txtPrjNm.Location = New System.Drawing.Point(137, 7)
        Me.txtPrjNm.Name = "txtPrjNm"
        Me.txtPrjNm.Size = New System.Drawing.Size(314, 21)
        Me.txtPrjNm.TabIndex = 1
        Me.txtPrjNm.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPrjNm.TextKind = TComTxtSngl.ETextKind.NM
        Me.txtPrjNm.Val = ""
        '
        'lblPrjNm
        '
        Me.lblPrjNm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrjNm.FontBold = False
        Me.lblPrjNm.Location = New System.Drawing.Point(6, 6)
        Me.lblPrjNm.Name = "lblPrjNm"
        Me.lblPrjNm.Size = New System.Drawing.Size(126, 18)
        Me.lblPrjNm.TabIndex = 0
        Me.lblPrjNm.TabStop = False
        Me.lblPrjNm.Text = "Name"
        Me.lblPrjNm.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPrjNm.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPrjNm.TextBackColor = System.Drawing.Color.Transparent
        Me.lblPrjNm.Val = "Name"
        '
        'lblCodeGenNm
        '
        Me.lblCodeGenNm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCodeGenNm.FontBold = False
        Me.lblCodeGenNm.Location = New System.Drawing.Point(6, 157)
        Me.lblCodeGenNm.Name = "lblCodeGenNm"
        Me.lblCodeGenNm.Size = New System.Drawing.Size(143, 18)
        Me.lblCodeGenNm.TabIndex = 7
        Me.lblCodeGenNm.TabStop = False
        Me.lblCodeGenNm.Text = "Source File Name (.c.h)"
        Me.lblCodeGenNm.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblCodeGenNm.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblCodeGenNm.TextBackColor = System.Drawing.Color.Transparent
        Me.lblCodeGenNm.Val = "Source File Name (.c.h)"
        Me.lblCodeGenNm.Visible = False
        '
        'lblCodeGenPath
        '
        Me.lblCodeGenPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCodeGenPath.FontBold = False
        Me.lblCodeGenPath.Location = New System.Drawing.Point(6, 57)
        Me.lblCodeGenPath.Name = "lblCodeGenPath"
        Me.lblCodeGenPath.Size = New System.Drawing.Size(126, 18)
        Me.lblCodeGenPath.TabIndex = 4
        Me.lblCodeGenPath.TabStop = False
        Me.lblCodeGenPath.Text = "Source File output path"
        Me.lblCodeGenPath.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblCodeGenPath.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblCodeGenPath.TextBackColor = System.Drawing.Color.Transparent
        Me.lblCodeGenPath.Val = "Source File output path"
        '
        'tpgGen
        '
        Me.tpgGen.Controls.Add(Me.chkNoPf)
        Me.tpgGen.Controls.Add(Me.chkUseChar)
        Me.tpgGen.Controls.Add(Me.chkOutputMemo)
        Me.tpgGen.Controls.Add(Me.lblInclude)
        Me.tpgGen.Controls.Add(Me.grdInclude)
        Me.tpgGen.Controls.Add(Me.btnCodeGenTree)
        Me.tpgGen.Controls.Add(Me.chkMainFuncIsVoid)
        Me.tpgGen.Controls.Add(Me.chkGenTaskPrcMacro)
        Me.tpgGen.Controls.Add(Me.chkUseDbl)
        Me.tpgGen.Controls.Add(Me.cmbGenerateBy)
        Me.tpgGen.Controls.Add(Me.lblGenerateBy)
        Me.tpgGen.Controls.Add(Me.btnViewTypeDef)
        Me.tpgGen.Controls.Add(Me.chkUseS8U8)
        Me.tpgGen.Controls.Add(Me.chkGenTypeDef)
        Me.tpgGen.Controls.Add(Me.chkAddIdleTask)
        Me.tpgGen.Location = New System.Drawing.Point(4, 22)
        Me.tpgGen.Name = "tpgGen"
        Me.tpgGen.Size = New System.Drawing.Size(565, 260)
        Me.tpgGen.TabIndex = 2
        Me.tpgGen.Text = "Source Code"
        Me.tpgGen.UseVisualStyleBackColor = True
        '
        'chkNoPf
        '
        Me.chkNoPf.AutoSize = True
        Me.chkNoPf.Checked = False
        Me.chkNoPf.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNoPf.Location = New System.Drawing.Point(6, 28)
        Me.chkNoPf.Name = "chkNoPf"
        Me.chkNoPf.Size = New System.Drawing.Size(164, 19)
        Me.chkNoPf.TabIndex = 5
        Me.chkNoPf.TabStop = False
        Me.chkNoPf.Text = "Do not use Platform Model"
        Me.chkNoPf.TextBackColor = System.Drawing.Color.Transparent
        Me.chkNoPf.Val = "0"
        '
        'chkUseChar
        '
        Me.chkUseChar.AutoSize = True
        Me.chkUseChar.Checked = False
        Me.chkUseChar.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUseChar.Location = New System.Drawing.Point(284, 136)
        Me.chkUseChar.Name = "chkUseChar"
        Me.chkUseChar.Size = New System.Drawing.Size(166, 19)
        Me.chkUseChar.TabIndex = 11
        Me.chkUseChar.TabStop = False
        Me.chkUseChar.Text = "Use ""CH"" (no signed char)"
        Me.chkUseChar.TextBackColor = System.Drawing.Color.Transparent
        Me.chkUseChar.Val = "0"
        '
        'chkOutputMemo
        '
        Me.chkOutputMemo.AutoSize = True
        Me.chkOutputMemo.Checked = False
        Me.chkOutputMemo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOutputMemo.Location = New System.Drawing.Point(6, 221)
        Me.chkOutputMemo.Name = "chkOutputMemo"
        Me.chkOutputMemo.Size = New System.Drawing.Size(249, 19)
        Me.chkOutputMemo.TabIndex = 19
        Me.chkOutputMemo.Text = "Output memo of Logic"
        Me.chkOutputMemo.TextBackColor = System.Drawing.Color.Transparent
        Me.chkOutputMemo.Val = "0"
        '
        'lblInclude
        '
        Me.lblInclude.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInclude.FontBold = False
        Me.lblInclude.Location = New System.Drawing.Point(3, 47)
        Me.lblInclude.Name = "lblInclude"
        Me.lblInclude.Size = New System.Drawing.Size(82, 18)
        Me.lblInclude.TabIndex = 6
        Me.lblInclude.TabStop = False
        Me.lblInclude.Text = "Include"
        Me.lblInclude.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblInclude.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblInclude.TextBackColor = System.Drawing.Color.Transparent
        Me.lblInclude.Val = "Include"
        '
        'grdInclude
        '
        Me.grdInclude.ClmCnt = 0
        Me.grdInclude.ClmHeaderSelect = False
        Me.grdInclude.ClmHeaderVisible = True
        Me.grdInclude.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdInclude.GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdInclude.Location = New System.Drawing.Point(93, 47)
        Me.grdInclude.MultiSelect = False
        Me.grdInclude.Name = "grdInclude"
        Me.grdInclude.RowCnt = 0
        Me.grdInclude.RowHeaderSelect = False
        Me.grdInclude.SelectedStr = ""
        Me.grdInclude.SelectedVal = Nothing
        Me.grdInclude.Size = New System.Drawing.Size(282, 61)
        Me.grdInclude.TabIndex = 7
        Me.grdInclude.TextBackColor = System.Drawing.Color.Transparent
        Me.grdInclude.Val = ""
        '
        'btnCodeGenTree
        '
        Me.btnCodeGenTree.BtnKind = TComBtnM.EBtnKind.BTN_SET
        Me.btnCodeGenTree.BtnSize = TComBtnDef.EBtnSize.SIZE_M
        Me.btnCodeGenTree.Location = New System.Drawing.Point(294, 2)
        Me.btnCodeGenTree.Name = "btnCodeGenTree"
        Me.btnCodeGenTree.Size = New System.Drawing.Size(65, 24)
        Me.btnCodeGenTree.TabIndex = 4
        Me.btnCodeGenTree.Text = "Set"
        Me.btnCodeGenTree.TextBackColor = System.Drawing.Color.Transparent
        Me.btnCodeGenTree.Val = "Set"
        '
        'chkMainFuncIsVoid
        '
        Me.chkMainFuncIsVoid.AutoSize = True
        Me.chkMainFuncIsVoid.Checked = False
        Me.chkMainFuncIsVoid.Location = New System.Drawing.Point(6, 180)
        Me.chkMainFuncIsVoid.Name = "chkMainFuncIsVoid"
        Me.chkMainFuncIsVoid.Size = New System.Drawing.Size(271, 19)
        Me.chkMainFuncIsVoid.TabIndex = 14
        Me.chkMainFuncIsVoid.Text = "Return type of main function is void"
        Me.chkMainFuncIsVoid.TextBackColor = System.Drawing.Color.Transparent
        Me.chkMainFuncIsVoid.Val = "0"
        '
        'chkGenTaskPrcMacro
        '
        Me.chkGenTaskPrcMacro.AutoSize = True
        Me.chkGenTaskPrcMacro.Checked = False
        Me.chkGenTaskPrcMacro.Location = New System.Drawing.Point(6, 159)
        Me.chkGenTaskPrcMacro.Name = "chkGenTaskPrcMacro"
        Me.chkGenTaskPrcMacro.Size = New System.Drawing.Size(271, 19)
        Me.chkGenTaskPrcMacro.TabIndex = 13
        Me.chkGenTaskPrcMacro.Text = "Generate Task and Process by macro function"
        Me.chkGenTaskPrcMacro.TextBackColor = System.Drawing.Color.Transparent
        Me.chkGenTaskPrcMacro.Val = "0"
        '
        'chkUseDbl
        '
        Me.chkUseDbl.AutoSize = True
        Me.chkUseDbl.Checked = False
        Me.chkUseDbl.Location = New System.Drawing.Point(284, 118)
        Me.chkUseDbl.Name = "chkUseDbl"
        Me.chkUseDbl.Size = New System.Drawing.Size(130, 19)
        Me.chkUseDbl.TabIndex = 10
        Me.chkUseDbl.TabStop = False
        Me.chkUseDbl.Text = "Use ""DBL ""(double)"
        Me.chkUseDbl.TextBackColor = System.Drawing.Color.Transparent
        Me.chkUseDbl.Val = "0"
        '
        'cmbGenerateBy
        '
        Me.cmbGenerateBy.HasBlankItem = False
        Me.cmbGenerateBy.Location = New System.Drawing.Point(93, 3)
        Me.cmbGenerateBy.Name = "cmbGenerateBy"
        Me.cmbGenerateBy.NoEventByDataSet = False
        Me.cmbGenerateBy.SelectedData = Nothing
        Me.cmbGenerateBy.SelectedIndex = -1
        Me.cmbGenerateBy.SelectedKey = ""
        Me.cmbGenerateBy.Size = New System.Drawing.Size(184, 22)
        Me.cmbGenerateBy.TabIndex = 3
        Me.cmbGenerateBy.TextBackColor = System.Drawing.Color.Transparent
        Me.cmbGenerateBy.Val = Nothing
        '
        'lblGenerateBy
        '
        Me.lblGenerateBy.FontBold = False
        Me.lblGenerateBy.Location = New System.Drawing.Point(3, 4)
        Me.lblGenerateBy.Name = "lblGenerateBy"
        Me.lblGenerateBy.Size = New System.Drawing.Size(82, 18)
        Me.lblGenerateBy.TabIndex = 2
        Me.lblGenerateBy.TabStop = False
        Me.lblGenerateBy.Text = "Generate by"
        Me.lblGenerateBy.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblGenerateBy.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblGenerateBy.TextBackColor = System.Drawing.Color.Transparent
        Me.lblGenerateBy.Val = "Generate by"
        '
        'btnViewTypeDef
        '
        Me.btnViewTypeDef.BtnKind = TComBtnM.EBtnKind.BTN_VIEW
        Me.btnViewTypeDef.BtnSize = TComBtnDef.EBtnSize.SIZE_M
        Me.btnViewTypeDef.Location = New System.Drawing.Point(208, 114)
        Me.btnViewTypeDef.Name = "btnViewTypeDef"
        Me.btnViewTypeDef.Size = New System.Drawing.Size(65, 24)
        Me.btnViewTypeDef.TabIndex = 9
        Me.btnViewTypeDef.Text = "View"
        Me.btnViewTypeDef.TextBackColor = System.Drawing.Color.Transparent
        Me.btnViewTypeDef.Val = "View"
        '
        'chkUseS8U8
        '
        Me.chkUseS8U8.AutoSize = True
        Me.chkUseS8U8.Checked = False
        Me.chkUseS8U8.Location = New System.Drawing.Point(396, 8)
        Me.chkUseS8U8.Name = "chkUseS8U8"
        Me.chkUseS8U8.Size = New System.Drawing.Size(143, 19)
        Me.chkUseS8U8.TabIndex = 20
        Me.chkUseS8U8.TabStop = False
        Me.chkUseS8U8.Text = "Use S8,U8 (long long)"
        Me.chkUseS8U8.TextBackColor = System.Drawing.Color.Transparent
        Me.chkUseS8U8.Val = "0"
        Me.chkUseS8U8.Visible = False
        '
        'chkGenTypeDef
        '
        Me.chkGenTypeDef.AutoSize = True
        Me.chkGenTypeDef.Checked = False
        Me.chkGenTypeDef.Location = New System.Drawing.Point(6, 118)
        Me.chkGenTypeDef.Name = "chkGenTypeDef"
        Me.chkGenTypeDef.Size = New System.Drawing.Size(160, 19)
        Me.chkGenTypeDef.TabIndex = 8
        Me.chkGenTypeDef.Text = "Output file for type define"
        Me.chkGenTypeDef.TextBackColor = System.Drawing.Color.Transparent
        Me.chkGenTypeDef.Val = "0"
        '
        'chkAddIdleTask
        '
        Me.chkAddIdleTask.AutoSize = True
        Me.chkAddIdleTask.Checked = False
        Me.chkAddIdleTask.Location = New System.Drawing.Point(6, 139)
        Me.chkAddIdleTask.Name = "chkAddIdleTask"
        Me.chkAddIdleTask.Size = New System.Drawing.Size(113, 19)
        Me.chkAddIdleTask.TabIndex = 12
        Me.chkAddIdleTask.Text = "Insert idle Task"
        Me.chkAddIdleTask.TextBackColor = System.Drawing.Color.Transparent
        Me.chkAddIdleTask.Val = "0"
        '
        'tpgStartCode
        '
        Me.tpgStartCode.Controls.Add(Me.btnInsertToStartCode)
        Me.tpgStartCode.Controls.Add(Me.txtStartCode)
        Me.tpgStartCode.Location = New System.Drawing.Point(4, 22)
        Me.tpgStartCode.Name = "tpgStartCode"
        Me.tpgStartCode.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgStartCode.Size = New System.Drawing.Size(565, 260)
        Me.tpgStartCode.TabIndex = 5
        Me.tpgStartCode.Text = "Start Code"
        Me.tpgStartCode.UseVisualStyleBackColor = True
        '
        'btnInsertToStartCode
        '
        Me.btnInsertToStartCode.BtnKind = TComBtnS.EBtnKind.BTN_INSERT
        Me.btnInsertToStartCode.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnInsertToStartCode.Location = New System.Drawing.Point(522, 2)
        Me.btnInsertToStartCode.Name = "btnInsertToStartCode"
        Me.btnInsertToStartCode.Size = New System.Drawing.Size(42, 24)
        Me.btnInsertToStartCode.TabIndex = 10
        Me.btnInsertToStartCode.Text = "<-"
        Me.btnInsertToStartCode.TextBackColor = System.Drawing.Color.Transparent
        Me.btnInsertToStartCode.Val = "<-"
        '
        'txtStartCode
        '
        Me.txtStartCode.DscnView = False
        Me.txtStartCode.EditModeFixMode = False
        Me.txtStartCode.EnterToLeave = False
        Me.txtStartCode.HasEditModeFixMode = False
        Me.txtStartCode.Location = New System.Drawing.Point(4, 28)
        Me.txtStartCode.Name = "txtStartCode"
        Me.txtStartCode.NoDefMenu = False
        Me.txtStartCode.NoRightClick = False
        Me.txtStartCode.SelectedText = ""
        Me.txtStartCode.Size = New System.Drawing.Size(554, 227)
        Me.txtStartCode.TabAccept = True
        Me.txtStartCode.TabIndex = 9
        Me.txtStartCode.TextBackColor = System.Drawing.Color.Transparent
        Me.txtStartCode.TextKind = TComTxtMlt.ETextKind.CODE_L
        Me.txtStartCode.Val = ""
        '
        'tpgBldCmd
        '
        Me.tpgBldCmd.Controls.Add(Me.txtBuildDelay)
        Me.tpgBldCmd.Controls.Add(Me.lblBuildDelay)
        Me.tpgBldCmd.Controls.Add(Me.btnBldCmdHelp)
        Me.tpgBldCmd.Controls.Add(Me.btnBldCmdWkDir)
        Me.tpgBldCmd.Controls.Add(Me.txtBldCmdWkDir)
        Me.tpgBldCmd.Controls.Add(Me.lblBldCmdWkDir)
        Me.tpgBldCmd.Controls.Add(Me.btnBldCmdToFile)
        Me.tpgBldCmd.Controls.Add(Me.lblBldCmdToFile)
        Me.tpgBldCmd.Controls.Add(Me.btnBldCmdFromFile)
        Me.tpgBldCmd.Controls.Add(Me.lblBldCmdFromFile)
        Me.tpgBldCmd.Controls.Add(Me.grdBldCmd)
        Me.tpgBldCmd.Location = New System.Drawing.Point(4, 22)
        Me.tpgBldCmd.Name = "tpgBldCmd"
        Me.tpgBldCmd.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgBldCmd.Size = New System.Drawing.Size(565, 260)
        Me.tpgBldCmd.TabIndex = 3
        Me.tpgBldCmd.Text = "Build Command"
        Me.tpgBldCmd.UseVisualStyleBackColor = True
        '
        'txtBuildDelay
        '
        Me.txtBuildDelay.Location = New System.Drawing.Point(97, 235)
        Me.txtBuildDelay.Name = "txtBuildDelay"
        Me.txtBuildDelay.NumKind = TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtBuildDelay.Size = New System.Drawing.Size(78, 19)
        Me.txtBuildDelay.TabIndex = 11
        Me.txtBuildDelay.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtBuildDelay.Val = ""
        '
        'lblBuildDelay
        '
        Me.lblBuildDelay.FontBold = False
        Me.lblBuildDelay.Location = New System.Drawing.Point(6, 236)
        Me.lblBuildDelay.Name = "lblBuildDelay"
        Me.lblBuildDelay.Size = New System.Drawing.Size(80, 18)
        Me.lblBuildDelay.TabIndex = 10
        Me.lblBuildDelay.TabStop = False
        Me.lblBuildDelay.Text = "Delay (msec)"
        Me.lblBuildDelay.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblBuildDelay.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblBuildDelay.TextBackColor = System.Drawing.Color.Transparent
        Me.lblBuildDelay.Val = "Delay (msec)"
        '
        'btnBldCmdHelp
        '
        Me.btnBldCmdHelp.BtnKind = TComBtnS.EBtnKind.BTN_HELP
        Me.btnBldCmdHelp.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnBldCmdHelp.Location = New System.Drawing.Point(520, 2)
        Me.btnBldCmdHelp.Name = "btnBldCmdHelp"
        Me.btnBldCmdHelp.Size = New System.Drawing.Size(41, 26)
        Me.btnBldCmdHelp.TabIndex = 8
        Me.btnBldCmdHelp.Text = "?"
        Me.btnBldCmdHelp.TextBackColor = System.Drawing.Color.Transparent
        Me.btnBldCmdHelp.Val = "?"
        '
        'btnBldCmdWkDir
        '
        Me.btnBldCmdWkDir.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnBldCmdWkDir.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnBldCmdWkDir.Location = New System.Drawing.Point(478, 2)
        Me.btnBldCmdWkDir.Name = "btnBldCmdWkDir"
        Me.btnBldCmdWkDir.Size = New System.Drawing.Size(41, 25)
        Me.btnBldCmdWkDir.TabIndex = 7
        Me.btnBldCmdWkDir.Text = "..."
        Me.btnBldCmdWkDir.TextBackColor = System.Drawing.Color.Transparent
        Me.btnBldCmdWkDir.Val = "..."
        '
        'txtBldCmdWkDir
        '
        Me.txtBldCmdWkDir.BackColor = System.Drawing.Color.Transparent
        Me.txtBldCmdWkDir.Location = New System.Drawing.Point(364, 4)
        Me.txtBldCmdWkDir.Name = "txtBldCmdWkDir"
        Me.txtBldCmdWkDir.Size = New System.Drawing.Size(110, 23)
        Me.txtBldCmdWkDir.TabIndex = 6
        Me.txtBldCmdWkDir.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtBldCmdWkDir.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtBldCmdWkDir.Val = ""
        '
        'lblBldCmdWkDir
        '
        Me.lblBldCmdWkDir.FontBold = False
        Me.lblBldCmdWkDir.Location = New System.Drawing.Point(266, 6)
        Me.lblBldCmdWkDir.Name = "lblBldCmdWkDir"
        Me.lblBldCmdWkDir.Size = New System.Drawing.Size(96, 18)
        Me.lblBldCmdWkDir.TabIndex = 5
        Me.lblBldCmdWkDir.TabStop = False
        Me.lblBldCmdWkDir.Text = "Working Directory"
        Me.lblBldCmdWkDir.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblBldCmdWkDir.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblBldCmdWkDir.TextBackColor = System.Drawing.Color.Transparent
        Me.lblBldCmdWkDir.Val = "Working Directory"
        '
        'btnBldCmdToFile
        '
        Me.btnBldCmdToFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnBldCmdToFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnBldCmdToFile.Location = New System.Drawing.Point(218, 2)
        Me.btnBldCmdToFile.Name = "btnBldCmdToFile"
        Me.btnBldCmdToFile.Size = New System.Drawing.Size(41, 24)
        Me.btnBldCmdToFile.TabIndex = 4
        Me.btnBldCmdToFile.Text = "..."
        Me.btnBldCmdToFile.TextBackColor = System.Drawing.Color.Transparent
        Me.btnBldCmdToFile.Val = "..."
        '
        'lblBldCmdToFile
        '
        Me.lblBldCmdToFile.FontBold = False
        Me.lblBldCmdToFile.Location = New System.Drawing.Point(136, 6)
        Me.lblBldCmdToFile.Name = "lblBldCmdToFile"
        Me.lblBldCmdToFile.Size = New System.Drawing.Size(80, 18)
        Me.lblBldCmdToFile.TabIndex = 3
        Me.lblBldCmdToFile.TabStop = False
        Me.lblBldCmdToFile.Text = "Output to file"
        Me.lblBldCmdToFile.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblBldCmdToFile.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblBldCmdToFile.TextBackColor = System.Drawing.Color.Transparent
        Me.lblBldCmdToFile.Val = "Output to file"
        '
        'btnBldCmdFromFile
        '
        Me.btnBldCmdFromFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnBldCmdFromFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnBldCmdFromFile.Location = New System.Drawing.Point(88, 2)
        Me.btnBldCmdFromFile.Name = "btnBldCmdFromFile"
        Me.btnBldCmdFromFile.Size = New System.Drawing.Size(41, 24)
        Me.btnBldCmdFromFile.TabIndex = 2
        Me.btnBldCmdFromFile.Text = "..."
        Me.btnBldCmdFromFile.TextBackColor = System.Drawing.Color.Transparent
        Me.btnBldCmdFromFile.Val = "..."
        '
        'lblBldCmdFromFile
        '
        Me.lblBldCmdFromFile.FontBold = False
        Me.lblBldCmdFromFile.Location = New System.Drawing.Point(6, 6)
        Me.lblBldCmdFromFile.Name = "lblBldCmdFromFile"
        Me.lblBldCmdFromFile.Size = New System.Drawing.Size(80, 18)
        Me.lblBldCmdFromFile.TabIndex = 1
        Me.lblBldCmdFromFile.TabStop = False
        Me.lblBldCmdFromFile.Text = "Input from file"
        Me.lblBldCmdFromFile.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblBldCmdFromFile.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblBldCmdFromFile.TextBackColor = System.Drawing.Color.Transparent
        Me.lblBldCmdFromFile.Val = "Input from file"
        '
        'grdBldCmd
        '
        Me.grdBldCmd.ClmCnt = 0
        Me.grdBldCmd.ClmHeaderSelect = False
        Me.grdBldCmd.ClmHeaderVisible = True
        Me.grdBldCmd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdBldCmd.GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdBldCmd.Location = New System.Drawing.Point(6, 28)
        Me.grdBldCmd.MultiSelect = False
        Me.grdBldCmd.Name = "grdBldCmd"
        Me.grdBldCmd.RowCnt = 0
        Me.grdBldCmd.RowHeaderSelect = False
        Me.grdBldCmd.SelectedStr = ""
        Me.grdBldCmd.SelectedVal = Nothing
        Me.grdBldCmd.Size = New System.Drawing.Size(552, 202)
        Me.grdBldCmd.TabIndex = 9
        Me.grdBldCmd.TextBackColor = System.Drawing.Color.Transparent
        Me.grdBldCmd.Val = ""
        '
        'FMainPrjInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(579, 293)
        Me.Controls.Add(Me.tabCtrl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FMainPrjInfo"
        Me.Text = "Project Configuration"
        Me.Controls.SetChildIndex(Me.tabCtrl, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.tpgLoadCmd.ResumeLayout(False)
        Me.tabCtrl.ResumeLayout(False)
        Me.tpgEnv.ResumeLayout(False)
        Me.tpgGen.ResumeLayout(False)
        Me.tpgGen.PerformLayout()
        Me.tpgStartCode.ResumeLayout(False)
        Me.tpgBldCmd.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents tabCtrl As System.Windows.Forms.TabControl
    Private WithEvents tpgEnv As System.Windows.Forms.TabPage
    Private WithEvents lblPrjNm As TComLblDef
    Private WithEvents lblCodeGenNm As TComLblDef
    Private WithEvents lblCodeGenPath As TComLblDef
    Private WithEvents txtPrjNm As TComTxtSngl
    Private WithEvents txtGenFileNm As TComTxtSngl
    Private WithEvents txtGenDirPath As TComTxtSngl
    Private WithEvents btnGenPathDialg As TComBtnS
    Private WithEvents btnGenFileNmDialg As TComBtnS
    Private WithEvents tpgGen As System.Windows.Forms.TabPage
    Private WithEvents btnViewTypeDef As TComBtnM
    Private WithEvents chkUseS8U8 As TComChkDef
    Private WithEvents chkGenTypeDef As TComChkDef
    Private WithEvents chkAddIdleTask As TComChkDef
    Private WithEvents txtPrjPath As TComTxtSngl
    Private WithEvents lblPrjPath As TComLblDef
    Private WithEvents lblPriortyRange As TComLblDef
    Private WithEvents pnlIntLvl As TComPnlIntLvlRng
    Private WithEvents lblGenerateBy As TComLblDef
    Private WithEvents cmbGenerateBy As TComCmbDef
    Private WithEvents chkUseDbl As TComChkDef
    Private WithEvents chkGenTaskPrcMacro As TComChkDef
    Private WithEvents chkMainFuncIsVoid As TComChkDef
    Private WithEvents tpgBldCmd As System.Windows.Forms.TabPage
    Private WithEvents btnBldCmdToFile As TComBtnS
    Private WithEvents lblBldCmdToFile As TComLblDef
    Private WithEvents btnBldCmdFromFile As TComBtnS
    Private WithEvents lblBldCmdFromFile As TComLblDef
    Private WithEvents grdBldCmd As TComGrdDef
    Private WithEvents btnLoadCmdToFile As TComBtnS
    Private WithEvents lblLoadCmdToFile As TComLblDef
    Private WithEvents btnLoadCmdFromFile As TComBtnS
    Private WithEvents lblLoadCmdFromFile As TComLblDef
    Private WithEvents grdLoadCmd As TComGrdDef
    Private WithEvents btnBldCmdWkDir As TComBtnS
    Private WithEvents txtBldCmdWkDir As TComTxtSngl
    Private WithEvents lblBldCmdWkDir As TComLblDef
    Private WithEvents btnLoadCmdWkDir As TComBtnS
    Private WithEvents txtLoadCmdWkDir As TComTxtSngl
    Private WithEvents lblLoadCmdWkDir As TComLblDef
    Private WithEvents btnBldCmdHelp As TComBtnS
    Private WithEvents btnLoadCmdHelp As TComBtnS
    Private WithEvents lblPfSelect As TComLblDef
    Private WithEvents cmbPlatform As TComCmbEnum
    Private WithEvents tpgStartCode As System.Windows.Forms.TabPage
    Private WithEvents txtStartCode As TComMdlCodeEdit
    Private WithEvents btnInsertToStartCode As TComBtnS
    Private WithEvents btnCodeGenTree As TComBtnM
    Private WithEvents lblInclude As TComLblDef
    Private WithEvents grdInclude As TComGrdDef
    Private WithEvents btnDocPath As TComBtnS
    Private WithEvents txtDocPath As TComTxtSngl
    Private WithEvents lblDocPath As TComLblDef
    Private WithEvents cmbDocPath As TComCmbEnum
    Private WithEvents chkOutputMemo As TComChkDef
    Private WithEvents chkUseChar As TComChkDef
    Private WithEvents txtBuildDelay As TComTxtNum
    Private WithEvents lblBuildDelay As TComLblDef
    Private WithEvents chkNoPf As TComChkDef
    Friend WithEvents tpgLoadCmd As System.Windows.Forms.TabPage
    Private WithEvents lblDefEnc As TComLblDef
    Private WithEvents lblDefEncTitle As TComLblDef
    Private WithEvents cmbEncoding As TComCmbDef
    Private WithEvents lblEncoding As TComLblDef
End Class
