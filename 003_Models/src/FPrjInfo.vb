' Lets the user edit a project's settings (CPrjInfo) in a dialog derived from FBaseEdit. pInitForm
' fills the combos and grids, hides unused controls and removes four tab pages, and pLoadRes sets
' every caption from the word resources. pSetDataInfoToForm copies a CPrjInfo into the controls,
' and pSetFormInfoToData writes the controls back, recording a name change in m_bPrjRenamed.
' pDtUpdate passes that flag to UpdatePrj and then clears it, so the write-back must run before
' the update for a rename to reach the project. The build and load command grids share one set of
' handlers, which find their grid and working-directory box through a CmdOwnerItem held in each
' button's Tag.
Imports Util
Imports Util.CList
Imports Models.TComGrdDef
Imports Models.TComBtnDef
Imports Models.Mdl
Imports Models.CodeGen.CCom
Imports Models.TComCmbEnum


Public Class FPrjInfo
    Inherits FBaseEdit

    '	/*******************************************************************************
    '	*	ユーザ管理
    '	*******************************************************************************/
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Main.FrmMainPrjCond")

    '	/*------------------------------------------------------------------------------
    '	 表示タブ
    '	------------------------------------------------------------------------------*/
    Enum EViewTab
        ''' <summary>
        ''' DEF and ENV both lead to the environment tab in the ViewTab setter.
        ''' </summary>
        DEF

        ENV
        GEN
        BLD_CMD
        LOAD_CMD
    End Enum

    ''' <summary>
    ''' Links one command grid to its working-directory text box, so a single handler can serve both
    ''' the build and the load command buttons.
    ''' </summary>
    Private Class CmdOwnerItem
        Public OwnerGrid As TComGrdDef
        Public OwnerWkDirText As TComTxtDef


        ''' <summary>
        ''' Starting folder for the file and folder dialogs. The working-directory text is turned
        ''' into an absolute path through the current project when it is project-relative.
        ''' </summary>
        Public Function GetDefDir() As String
            Dim v_sCur As String
            v_sCur = OwnerWkDirText.Text

            Return CMainCtrl.CurPrj.MakeAbsPathIfPrjRelative(v_sCur)
        End Function
    End Class


    ''' <summary>
    ''' Last value given to ViewTab; the getter returns this, not whichever tab the user has since
    ''' clicked.
    ''' </summary>
    Private m_eViewTab As EViewTab

    ''' <summary>
    ''' One context menu shared by the include, build and load grids; LinkData tells its click
    ''' handler which grid was right-clicked.
    ''' </summary>
    Private WithEvents m_mnuGrdMenu As New CComMnu()

    ''' <summary>
    ''' Setting the value also brings the matching tab page to the front; DEF and ENV select the
    ''' same page.
    ''' </summary>
    Public Property ViewTab() As EViewTab
        Get
            Return m_eViewTab
        End Get
        Set(ByVal value As EViewTab)
            m_eViewTab = value
            Select Case m_eViewTab
                Case EViewTab.DEF
                    Me.tabCtrl.SelectTab(Me.tpgEnv)
                Case EViewTab.ENV
                    Me.tabCtrl.SelectTab(Me.tpgEnv)
                Case EViewTab.GEN
                    Me.tabCtrl.SelectTab(Me.tpgGen)
                Case EViewTab.BLD_CMD
                    Me.tabCtrl.SelectTab(Me.tpgBldCmd)
                Case EViewTab.LOAD_CMD
                    Me.tabCtrl.SelectTab(Me.tpgLoadCmd)
            End Select
        End Set
    End Property

    '	/*------------------------------------------------------------------------------
    '	 フォーム初期処理
    '	------------------------------------------------------------------------------*/
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()

        '---------------------------------------------------------------------------------------------
        '		リソース文字列設定
        '---------------------------------------------------------------------------------------------
        Dim v_oMainWord As CMainWordRes
        v_oMainWord = CMainWordRes.Inst
        Dim v_oCommon As CComWordRes
        v_oCommon = CComWordRes.Inst


        '----------------------------------------------------------
        ' 各種コンボのセット
        '----------------------------------------------------------
        With Me.cmbGenerateBy
            ' Each entry pairs a CPrjInfo.EGenTarget value with its caption; pSetDataInfoToForm
            ' and pSetFormInfoToData read and write that value through SelectedData.
            .AddBegin()

            .AddData(CPrjInfo.EGenTarget.ALL_MODEL, v_oMainWord.GEN_ALL_MODEL)
            .AddData(CPrjInfo.EGenTarget.UNDER_TASK, v_oMainWord.GEN_UNDER_TASK)
            .AddData(CPrjInfo.EGenTarget.UNDER_LOGIC, v_oMainWord.GEN_UNDER_LOGIC)
            .AddData(CPrjInfo.EGenTarget.PF_ONLY, v_oMainWord.GEN_PF_ONLY)

            .AddEnd()

        End With

        ' The platform combo is filled from the PLATFORM enum kind; its key is read back as the
        ' project's GenLang.
        Me.cmbPlatform.SetSelectData(TComCmbEnum.EEnumKind.PLATFORM)


        '----------------------------------------------------------
        ' encodingコンボのセット
        '----------------------------------------------------------
        With Me.cmbEncoding
            .AddBegin()

            ' Key 0 is the "not specified" entry; every other key is a .NET code page, for example
            ' 65001 for UTF-8, so EncodingId round-trips through SelectedData unchanged.
            .AddData(0, CComWordRes.Inst.NOT_SPECIFY)

            For Each v_oEncInfo As System.Text.EncodingInfo In System.Text.Encoding.GetEncodings()
                Dim v_oEncode As System.Text.Encoding = v_oEncInfo.GetEncoding()
                .AddData(v_oEncode.CodePage, v_oEncode.EncodingName)
            Next

            .AddEnd()
        End With

        ' Shows the system default encoding next to the combo, so the user knows what "not
        ' specified" falls back to.
        Me.lblDefEnc.Text = System.Text.Encoding.Default.EncodingName

        '	/*------------------------------------------------------------------------------
        '	 include部グリッドの初期化
        '	------------------------------------------------------------------------------*/
        With Me.grdInclude
            ' All three grids are single-column, fully editable lists of file-name text;
            ' pSetFormInfoToData later drops their empty rows.
            .GridEditMode = EGridEditMode.FULL_EDITABLE
            .AddTextClm("INC", v_oCommon.INCUDE(), -1, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.FILE_NM)
        End With

        '	/*------------------------------------------------------------------------------
        '	 起動コマンドのグリッドの初期化
        '	------------------------------------------------------------------------------*/
        With Me.grdBldCmd
            .GridEditMode = EGridEditMode.FULL_EDITABLE
            .AddTextClm("CMD", v_oMainWord.BUILD_CMD, -1, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.FILE_NM)
        End With

        '	/*------------------------------------------------------------------------------
        '	 読み込みコマンドのグリッドの初期化
        '	------------------------------------------------------------------------------*/
        With Me.grdLoadCmd
            .GridEditMode = EGridEditMode.FULL_EDITABLE
            .AddTextClm("CMD", v_oMainWord.LOAD_CMD, -1, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.FILE_NM)
        End With

        ' OK/Cancel mode: the validate and update overrides below run on OK.
        BtnMode = FBaseEdit.EBtnMode.BTN_OK_CANCEL

        '	プロジェクトファイルパスはリードオンリー
        Me.txtPrjPath.SetReadonly(True)

        '	日付挿入のみ
        Me.m_mnuGrdMenu.HasEdit = False
        Me.m_mnuGrdMenu.HasInsert = True


        '	/*------------------------------------------------------------------------------
        '	 処理関数ツリー設定ボタンを非表示
        '	------------------------------------------------------------------------------*/
        Me.btnCodeGenTree.Visible = False

        '	/*------------------------------------------------------------------------------
        '	 ドキュメント出力ディレクトリを非表示
        '	------------------------------------------------------------------------------*/
        Me.lblDocPath.Visible = False
        Me.cmbDocPath.Visible = False
        Me.txtDocPath.Visible = False
        Me.btnDocPath.Visible = False


        '	/*------------------------------------------------------------------------------
        '	 ロジックメモを非表示
        '	------------------------------------------------------------------------------*/
        Me.chkOutputMemo.Visible = False

        '	/*------------------------------------------------------------------------------
        '	 初期化文設定
        '	------------------------------------------------------------------------------*/
        Me.m_mnuInsertMenu.MenuMode = CComMnuInsert.EMenuMode.FE_MODULE
        ' The selection menu is initialised once here and then attached, together with the insert
        ' menu, to the start-code editor; txtStartCode.Term releases the editor when the form
        ' closes.
        Me.m_oSelectionMenu.Init()

        With Me.txtStartCode
            .SetInsertMenu(Me.m_mnuInsertMenu)
            .SetSelectionMenu(Me.m_oSelectionMenu)
        End With


        ' These pages are built and filled like the others but are taken out of the tab control,
        ' so only the remaining pages are shown to the user.
        tabCtrl.TabPages.Remove(Me.tpgGen)
        tabCtrl.TabPages.Remove(Me.tpgStartCode)
        tabCtrl.TabPages.Remove(Me.tpgBldCmd)
        tabCtrl.TabPages.Remove(Me.tpgLoadCmd)


    End Sub

    '	/*------------------------------------------------------------------------------
    '	 リソース文字列読み込み
    '	------------------------------------------------------------------------------*/
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        Dim v_oMainWord As CMainWordRes
        v_oMainWord = CMainWordRes.Inst()

        ' Captions come from resource singletons, so the same form text follows the active
        ' language.
        Me.pSetFormTitle(v_oMainWord.PRJ_CONF)

        '	/* 環境設定タブ*/
        '		タブタイトル
        Me.tpgEnv.Text = v_oMainWord.CONF

        Me.lblPrjPath.Text = v_oMainWord.PRJ_FILE_PATH
        Me.lblPrjNm.Text = v_oMainWord.PRJ_NM
        Me.lblCodeGenNm.Text = v_oMainWord.SRC_FILE_NM
        Me.lblCodeGenPath.Text = v_oMainWord.SRC_FILE_OUT_PATH

        Me.lblPriortyRange.Text = v_oMainWord.SET_PRIORITY_RANGE
        Me.lblPfSelect.Text = v_oMainWord.CODE_LANG
        Me.chkUseDbl.Text = v_oMainWord.USE_DBL
        Me.chkUseS8U8.Text = v_oMainWord.USE_S8_U8
        Me.chkUseChar.Text = v_oMainWord.USE_CHAR
        Me.chkGenTypeDef.Text = v_oMainWord.OUTPUT_DEFINE
        Me.chkAddIdleTask.Text = v_oMainWord.INSERT_IDLE_TASK
        Me.chkGenTaskPrcMacro.Text = v_oMainWord.GEN_TASK_PRC_MACRO
        Me.chkMainFuncIsVoid.Text = v_oMainWord.MAIN_FUNC_IS_VOID
        Me.chkNoPf.Text = v_oMainWord.NO_PF

        '	/* 起動設定タブ*/

        '		タブタイトル
        Me.tpgBldCmd.Text = v_oMainWord.BUILD_CMD
        Me.tpgLoadCmd.Text = v_oMainWord.LOAD_CMD


        '	/* 生成物タブ*/

        '		生成対象
        Me.lblGenerateBy.Text = v_oMainWord.GEN_TARGET

        Me.lblBldCmdFromFile.Text = v_oMainWord.INPUT_FROM_FILE
        Me.lblBldCmdToFile.Text = v_oMainWord.OUTPUT_TO_FILE
        Me.lblBldCmdWkDir.Text = v_oMainWord.WORKING_DIR

        Me.lblLoadCmdFromFile.Text = v_oMainWord.INPUT_FROM_FILE
        Me.lblLoadCmdToFile.Text = v_oMainWord.OUTPUT_TO_FILE
        Me.lblLoadCmdWkDir.Text = v_oMainWord.WORKING_DIR

        '----------------------------------------------------------
        '     起動処理
        '----------------------------------------------------------
        Me.tpgStartCode.Text = v_oMainWord.START_OPRT


        Me.lblDocPath.Text = v_oMainWord.DOC_OUT_PATH
        Me.chkOutputMemo.Text = v_oMainWord.OUTPUT_MEMO_OF_LOGIC

        '       前処理遅延時間
        Me.lblBuildDelay.Text = v_oMainWord.BUILD_DELAY & " (msec)"
        v_oMainWord = Nothing

        Dim v_oCommon As CComWordRes
        v_oCommon = CComWordRes.Inst
        Me.tpgGen.Text = v_oCommon.SRC_CODE()
        Me.lblEncoding.Text = v_oCommon.ENCODING()
        Me.lblDefEncTitle.Text = v_oCommon.DEFAULT_()
        Me.lblInclude.Text = v_oCommon.INCUDE()
        v_oCommon = Nothing

        '----------------------------------------------------------
        '     コントロールのリソース読込
        '----------------------------------------------------------
        Me.pnlIntLvl.LoadCtlRes()
    End Sub

    '	/*------------------------------------------------------------------------------
    '	 データからフォーム情報伝達
    '	------------------------------------------------------------------------------*/
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        Dim v_oPrjInfo As CPrjInfo

        ' The data object must be a CPrjInfo; DirectCast throws InvalidCastException otherwise.
        v_oPrjInfo = DirectCast(v_oData, CPrjInfo)

        txtPrjNm.Text = v_oPrjInfo.PrjNm
        txtPrjPath.Text = v_oPrjInfo.PrjFilePath
        txtGenDirPath.Text = v_oPrjInfo.GenDirPath()
        txtGenFileNm.Text = v_oPrjInfo.GenFileNm()

        cmbPlatform.AddBegin()
        ' Only the platform key is set inside an AddBegin/AddEnd bracket; the other combos below
        ' are set directly.
        Me.cmbPlatform.SelectedKey = v_oPrjInfo.GenLang
        cmbPlatform.AddEnd()

        Me.chkGenTypeDef.Checked = v_oPrjInfo.GenTypeDef
        Me.chkGenTaskPrcMacro.Checked = v_oPrjInfo.GenTaskPrcByMacro
        Me.cmbGenerateBy.SelectedData = v_oPrjInfo.GenTarget
        Me.chkNoPf.Checked = v_oPrjInfo.NoPf
        Me.chkAddIdleTask.Checked = v_oPrjInfo.AddIdleTask
        Me.chkUseS8U8.Checked = v_oPrjInfo.UseS8U8
        Me.chkUseDbl.Checked = v_oPrjInfo.UseDBL
        Me.chkUseChar.Checked = v_oPrjInfo.UseChar
        ' A stored EncodingId of 0 selects the "not specified" entry added in pInitForm.
        Me.cmbEncoding.SelectedData = v_oPrjInfo.EncodingId
        Me.chkGenTaskPrcMacro.Checked = v_oPrjInfo.GenTaskPrcByMacro
        Me.chkMainFuncIsVoid.Checked = v_oPrjInfo.MainFuncIsVoid

        ' The panel receives the project's interrupt-level range object and shows its values.
        Me.pnlIntLvl.SetRange(v_oPrjInfo.IntLvlRng())

        '	/* include部*/
        Dim v_oList As CList


        v_oList = v_oPrjInfo.IncFileNmList()
        ' The grid is sized to the list first, then filled row by row; an empty list leaves zero
        ' data rows.
        Me.grdInclude.RowCnt = v_oList.Count()
        Dim v_i As Integer

        For v_i = 0 To v_oList.Count() - 1
            Me.grdInclude.CellStr(v_i, 0) = CType(v_oList(v_i), String)
        Next
        v_oList = Nothing


        Me.txtStartCode.Text = v_oPrjInfo.StartCode

        '------------------------------------------------------------
        '　起動コマンド設定
        '------------------------------------------------------------

        Dim v_oCmdList As CList
        v_oCmdList = v_oPrjInfo.BuildCmdList

        With Me.grdBldCmd
            .RowCnt = v_oCmdList.Count()
            For v_i = 0 To v_oCmdList.Count - 1
                .CellStr(v_i, 0) = CType(v_oCmdList(v_i), String)
            Next
            v_oCmdList = Nothing
        End With


        Me.txtBldCmdWkDir.Text = v_oPrjInfo.BuildDirPath

        '       前処理遅延時間設定()
        If v_oPrjInfo.BuildDely > 0 Then
            Me.txtBuildDelay.Text = v_oPrjInfo.BuildDely
        Else
            Me.txtBuildDelay.Text = ""
        End If

   
        '------------------------------------------------------------
        '　ロードコマンド設定
        '------------------------------------------------------------
        v_oCmdList = v_oPrjInfo.LoadCmdList

        With Me.grdLoadCmd
            .RowCnt = v_oCmdList.Count()
            For v_i = 0 To v_oCmdList.Count - 1
                .CellStr(v_i, 0) = CType(v_oCmdList(v_i), String)
            Next
            v_oCmdList = Nothing
        End With

        Me.txtLoadCmdWkDir.Text = v_oPrjInfo.LoadDirPath

        ' For GAINER the type-definition controls and the void-main option are disabled. The other
        ' branch re-enables only the button, so the two checkboxes keep whatever Enabled state
        ' they already had.
        If v_oPrjInfo.GenLang = CComEnumValue.EGenLang.GAINER Then
            Me.btnViewTypeDef.Enabled = False
            Me.chkGenTypeDef.Enabled = False
            Me.chkMainFuncIsVoid.Enabled = False
        Else
            Me.btnViewTypeDef.Enabled = True
        End If

        v_oPrjInfo = Nothing
    End Sub

    ''' <summary>
    ''' Set by pSetFormInfoToData when the project name text differs from the stored name; pDtUpdate
    ''' passes it to UpdatePrj and then resets it.
    ''' </summary>
    Private m_bPrjRenamed As Boolean = False

    Private m_lstGenMdlList As New Util.CList()

    Private WithEvents m_mnuInsertMenu As New CComMnuInsert()

    Private m_oSelectionMenu As New CComMnuGrpSelection()

    '	/*------------------------------------------------------------------------------
    '	 フォーム情報からデータへ伝達
    '	------------------------------------------------------------------------------*/
    Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)
        Dim v_oPrjInfo As CPrjInfo

        v_oPrjInfo = DirectCast(v_oData, CPrjInfo)

        ' The flag is raised only on a real change: re-saving the same name leaves it False.
        If v_oPrjInfo.PrjNm <> txtPrjNm.Text Then
            v_oPrjInfo.PrjNm = txtPrjNm.Text
            m_bPrjRenamed = True
        End If

        v_oPrjInfo.GenDirPath = txtGenDirPath.Text
        v_oPrjInfo.GenFileNm = txtGenFileNm.Text

        v_oPrjInfo.GenLang = CInt(Me.cmbPlatform.SelectedKey())


        ' The panel writes the edited interrupt-level range into the project's own IntLvlRng
        ' object.
        Me.pnlIntLvl.GetRangeInfo(v_oPrjInfo.IntLvlRng())


        v_oPrjInfo.GenTaskPrcByMacro = Me.chkGenTaskPrcMacro.Checked

        v_oPrjInfo.GenTarget = CType(Me.cmbGenerateBy.SelectedData(), CPrjInfo.EGenTarget)

        Dim v_bNoPf As Boolean
        v_bNoPf = v_oPrjInfo.NoPf
        ' NoPf is assigned before the comparison, so when the checkbox differs from the stored
        ' value the exception is thrown with the data object already partly updated.
        v_oPrjInfo.NoPf = Me.chkNoPf.Checked()
        If v_bNoPf <> v_oPrjInfo.NoPf Then
            Dim v_oEx As Exception
            v_oEx = New Exception("未対応")
            Throw v_oEx
        End If

        v_oPrjInfo.GenTypeDef = Me.chkGenTypeDef.Checked
        v_oPrjInfo.AddIdleTask = Me.chkAddIdleTask.Checked
        v_oPrjInfo.UseS8U8 = Me.chkUseS8U8.Checked
        v_oPrjInfo.UseDBL = Me.chkUseDbl.Checked
        v_oPrjInfo.UseChar = Me.chkUseChar.Checked

        v_oPrjInfo.GenTaskPrcByMacro = Me.chkGenTaskPrcMacro.Checked

        v_oPrjInfo.MainFuncIsVoid = Me.chkMainFuncIsVoid.Checked()

        v_oPrjInfo.EncodingId = CType(Me.cmbEncoding.SelectedData, Integer)

        Dim v_oList As CList

        '	/* include部*/
        v_oList = v_oPrjInfo.IncFileNmList()
        ' Each list is cleared and rebuilt from its grid, skipping empty cells. For example, rows
        ' "a.h", "" and "b.h" become the list a.h, b.h, so blank rows disappear after a save and
        ' reload.
        v_oList.Clear()
        For v_i As Integer = 0 To Me.grdInclude.RowCnt - 1
            Dim v_sIncNm As String
            v_sIncNm = Me.grdInclude.CellStr(v_i, 0)
            If v_sIncNm.Length > 0 Then
                v_oList.Add(v_sIncNm)
            End If
        Next
        v_oList = Nothing


        v_oPrjInfo.StartCode = Me.txtStartCode.Text()

        '	/*------------------------------------------------------------------------------
        '	 起動コマンド設定
        '	------------------------------------------------------------------------------*/

        Dim v_oCmdList As CList

        v_oCmdList = v_oPrjInfo.BuildCmdList
        v_oCmdList.Clear()
        For v_i As Integer = 0 To Me.grdBldCmd.RowCnt() - 1
            Dim v_sCmd As String
            v_sCmd = Me.grdBldCmd.CellStr(v_i, 0)
            If v_sCmd.Length > 0 Then
                v_oCmdList.Add(v_sCmd)
            End If
        Next
        v_oCmdList = Nothing

        v_oPrjInfo.BuildDirPath = Me.txtBldCmdWkDir.Text

        '	/*------------------------------------------------------------------------------
        '	 前処理遅延時間設定()
        '	------------------------------------------------------------------------------*/
        If txtBuildDelay.Text.Length > 0 Then
            ' CInt accepts any numeric text, for example "250" gives 250 ms; non-numeric text
            ' makes CInt throw InvalidCastException, since pDtChk does not check this box.
            v_oPrjInfo.BuildDely = CInt(txtBuildDelay.Text)
        Else
            v_oPrjInfo.BuildDely = 0
        End If


        '	/*------------------------------------------------------------------------------
        '	 ロードコマンド設定
        '	------------------------------------------------------------------------------*/
        v_oCmdList = v_oPrjInfo.LoadCmdList()
        v_oCmdList.Clear()
        For v_i As Integer = 0 To Me.grdLoadCmd.RowCnt() - 1
            Dim v_sCmd As String
            v_sCmd = Me.grdLoadCmd.CellStr(v_i, 0)
            If v_sCmd.Length > 0 Then
                v_oCmdList.Add(v_sCmd)
            End If
        Next
        v_oCmdList = Nothing

        v_oPrjInfo.LoadDirPath = Me.txtLoadCmdWkDir.Text

        v_oPrjInfo = Nothing
    End Sub

    '	/*------------------------------------------------------------------------------
    '	 データ更新
    '	------------------------------------------------------------------------------*/
    Protected Overrides Function pDtUpdate() As Boolean
        ' Runs after the form values have been written into DataInfo.
        Dim v_oPrjInfo As CPrjInfo

        v_oPrjInfo = DirectCast(Me.DataInfo, CPrjInfo)

        If v_oPrjInfo.IsJavaLike() Then
        End If

        ' Renames are applied by UpdatePrj from the flag. Resetting it right after means a later
        ' update without a new name change is not treated as a rename.
        v_oPrjInfo.UpdatePrj(Me.m_bPrjRenamed)
        Me.m_bPrjRenamed = False

        pDtUpdate = MyBase.pDtUpdate()
    End Function

    '	/*------------------------------------------------------------------------------
    '	 データチェック
    '	------------------------------------------------------------------------------*/
    Protected Overrides Function pDtChk() As Boolean
        Dim v_oData As CPrjInfo
        v_oData = DirectCast(Me.DataInfo, CPrjInfo)

        ' Checks run in form order and stop at the first failure: project name, project path,
        ' output directory, output file name, then the interrupt-level panel. Each box is passed
        ' with its label text.
        If pNullChk(txtPrjNm, lblPrjNm.Text) = False Then
            pDtChk = False
            Exit Function
        End If

        If pNullChk(txtPrjPath, lblPrjPath.Text) = False Then
            pDtChk = False
            Exit Function
        End If

        If pNullChk(txtGenDirPath, lblCodeGenPath.Text) = False Then
            pDtChk = False
            Exit Function
        End If

        If pNullChk(txtGenFileNm, lblCodeGenNm.Text) = False Then
            pDtChk = False
            Exit Function
        End If

        ' The panel validates its own range inputs.
        If pnlIntLvl.DtChk = False Then
            pDtChk = False
            Exit Function
        End If

        Dim v_oIntLvlRng As CSubIntLvlRng
        v_oIntLvlRng = New CSubIntLvlRng()
        pnlIntLvl.GetRangeInfo(v_oIntLvlRng) '#2012/09/20

        pDtChk = True
    End Function


    '	/*------------------------------------------------------------------------------
    '	 生成パスのダイアログ表示
    '	------------------------------------------------------------------------------*/
    Private Sub btnGenPathDialg_BtnClick(ByVal sender As Object) Handles btnGenPathDialg.BtnClick
        Dim v_sWord As String = CMainWordRes.Inst.SRC_FILE_OUT_PATH

        Dim v_sDir As String
        ' The folder dialog opens at the current output directory, resolved against the project
        ' folder when it is project-relative.
        v_sDir = CMainCtrl.CurPrj.MakeAbsPathIfPrjRelative(Me.txtGenDirPath.Text)


        Dim v_sFileNm As String

        v_sFileNm = CComAp.GetDirPathByDlg(v_sWord, v_sDir)
        ' An empty result means the dialog was cancelled, and the box is left unchanged.
        If v_sFileNm.Length <= 0 Then
            Exit Sub
        End If

        Dim v_oFileIo As CFileIo
        v_oFileIo = CFileIo.Inst

        Me.txtGenDirPath.Text = v_sFileNm
    End Sub

    Private Sub btnGenFileNmDialg_BtnClick(ByVal sender As Object) Handles btnGenFileNmDialg.BtnClick
        Dim v_sWord As String = CMainWordRes.Inst.SRC_FILE_OUT_PATH

        Dim v_sFileNm As String
        ' Opens a file dialog restricted to .c and .h files, starting in the current output
        ' directory.
        v_sFileNm = CComAp.GetPathByDlg(True, v_sWord, Me.txtGenFileNm.Text, Me.txtGenDirPath.Text, v_sWord & "(*.c,*.h)|*.c;*.h")
        If v_sFileNm.Length <= 0 Then
            Exit Sub
        End If

        Dim v_oFileIo As CFileIo
        v_oFileIo = CFileIo.Inst


        ' The chosen path is split in two: the name without extension goes to the file-name box
        ' and its parent folder to the directory box. For example, "D:\out\main.c" gives "main"
        ' and "D:\out".
        Me.txtGenFileNm.Text = v_oFileIo.CutOffExt(v_sFileNm)
        Me.txtGenDirPath.Text = v_oFileIo.ParentDir(v_sFileNm)
        v_oFileIo = Nothing
    End Sub


    '	/*------------------------------------------------------------------------------
    '	 型定義出力or型定義出力処理ボタンクリック
    '	------------------------------------------------------------------------------*/
    Private Sub btnShowOutType_BtnClick(ByVal sender As Object) Handles btnViewTypeDef.BtnClick
        ' The preview is built from a fresh CPrjInfo filled from the current form, so unsaved
        ' edits show without touching DataInfo. The full form-to-data routine runs, including its
        ' m_bPrjRenamed comparison against this new object's name.
        Dim v_oPrjInfo As New CPrjInfo()

        Me.pSetFormInfoToData(v_oPrjInfo)

        Dim v_sType As String
        v_sType = Com.GetTypeDef(v_oPrjInfo)

        ' Every line of the generated type definitions is indented by two spaces, and a leading
        ' line break is added before the text is shown.
        v_sType = CSrchRep.AddIndent(v_sType, "  ")
        v_sType = vbCrLf + v_sType
        FPrjTypeDef.ViewInfo(v_sType)
    End Sub

    Private Sub txtPrjNm_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrjNm.Leave
        Dim v_oPrjInfo As CPrjInfo
        v_oPrjInfo = CType(Me.DataInfo, CPrjInfo)
        ' The project file path follows the name box whenever the box loses focus: folder + "\" +
        ' name + "." + PRJ_FILE_EXT. For a folder "C:\work" and name "Foo" this gives
        ' "C:\work\Foo." followed by the extension constant.
        Me.txtPrjPath.Text = v_oPrjInfo.PrjDirPath + "\" + Me.txtPrjNm.Text + "." + CPrjInfo.PRJ_FILE_EXT
    End Sub

    Private Sub grdInclude_RightClick(ByVal v_oSender As TComGrdDef, ByVal v_iRowIdx As Integer,
                                      ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdInclude.RightClick, grdBldCmd.RightClick, grdLoadCmd.RightClick
        ' Records which grid was clicked before showing the menu, because the menu is shared by
        ' three grids.
        Me.m_mnuGrdMenu.LinkData = v_oSender
        Me.m_mnuGrdMenu.ShowMenu(v_oSender, e.X, e.Y)
    End Sub

    Private Sub m_mnuGrdMenu_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuGrdMenu.MenuClick
        With CType(Me.m_mnuGrdMenu.LinkData, TComGrdDef)

            Select Case v_eMenuKey

                Case CComMnu.EMenu.INSERT
                    ' Insert needs a selected row; a negative SelectedIdx means none, so nothing
                    ' happens.
                    If .SelectedIdx < 0 Then
                        Exit Sub
                    End If
                    .InsertRow(.SelectedIdx)

                Case CComMnu.EMenu.DELETE
                    .RemoveSelectedRow()

            End Select
        End With
    End Sub

    ''' <summary>
    ''' The Delete key removes the selected row, but only in the build and load command grids, which
    ''' are the grids this handler is attached to.
    ''' </summary>
    Private Sub grdInclude_DelKeyDn(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer) Handles grdBldCmd.DelKeyDn, grdLoadCmd.DelKeyDn
        v_grdList.RemoveSelectedRow()
    End Sub

    ''' <summary>
    ''' Double support depends on type-definition output: unchecking type definitions also clears
    ''' chkUseDbl and disables it, and checking re-enables it without changing its value.
    ''' </summary>
    Private Sub chkGenTypeDef_CheckedChanged(ByVal v_oChkDef As TComChkDef, ByVal e As System.EventArgs) Handles chkGenTypeDef.CheckedChanged
        If Me.chkGenTypeDef.Checked() Then
            Me.chkUseDbl.Enabled = True

        Else
            Me.chkUseDbl.Checked = False

            Me.chkUseDbl.Enabled = False
        End If
    End Sub


    '	/*------------------------------------------------------------------------------
    '	 起動コマンドをファイルへ
    '	------------------------------------------------------------------------------*/
    Private Sub btnBldCmdFromFile_BtnClick(ByVal sender As Object) Handles btnBldCmdFromFile.BtnClick, btnLoadCmdFromFile.BtnClick
        Dim v_sFileNm As String
        Dim v_oBtn As TComBtnDef = CType(sender, TComBtnDef)
        ' Each of these buttons is expected to carry a CmdOwnerItem in its Tag; the cast throws if
        ' the Tag holds something else.
        Dim v_oInfo As CmdOwnerItem = CType(v_oBtn.Tag, CmdOwnerItem)

        Dim v_sWord As String = CMainWordRes.Inst.INPUT_FROM_FILE

        ' The file dialog starts in the owning grid's working directory.
        v_sFileNm = CComAp.GetPathByDlg(True, v_sWord, "", v_oInfo.GetDefDir, "")

        If v_sFileNm.Length <> 0 Then
            Dim v_grdCmd As TComGrdDef
            v_grdCmd = v_oInfo.OwnerGrid
            ' The grid's old rows are cleared first, so importing replaces the list rather than
            ' appending to it.
            v_grdCmd.Clear()

            Dim v_oStreamReader As System.IO.StreamReader
            v_oStreamReader = CFileIo.Inst.CreateReadStream(v_sFileNm)

            ' A one-element array acts as the row's single cell. It is refilled for each line, and
            ' the loop ends when ReadLine returns Nothing at end of file.
            Dim v_asCurs(0) As String
            v_asCurs(0) = v_oStreamReader.ReadLine()
            Do Until IsNothing(v_asCurs(0))
                v_grdCmd.AddData(v_asCurs)
                v_asCurs(0) = v_oStreamReader.ReadLine()
            Loop
            v_oStreamReader.Close()
        End If
    End Sub

    Private Sub btnBldCmdToFile_BtnClick(ByVal sender As Object) Handles btnBldCmdToFile.BtnClick, btnLoadCmdToFile.BtnClick
        Dim v_sFileNm As String
        Dim v_oBtn As TComBtnDef = CType(sender, TComBtnDef)
        Dim v_oInfo As CmdOwnerItem = CType(v_oBtn.Tag, CmdOwnerItem)

        Dim v_sWord As String = CMainWordRes.Inst.OUTPUT_TO_FILE


        ' The save dialog starts in the owning grid's working directory; an empty file name means
        ' it was cancelled.
        v_sFileNm = CComAp.GetPathByDlg(False, v_sWord, "", v_oInfo.GetDefDir, "")

        If v_sFileNm.Length <> 0 Then
            Dim v_grdCmd As TComGrdDef
            v_grdCmd = v_oInfo.OwnerGrid


            Dim v_oStr As System.Text.StringBuilder
            v_oStr = New System.Text.StringBuilder()

            With v_grdCmd
                ' RowCnt counts the grid's new row, so stopping at RowCnt - 2 writes every data row.
                ' Empty cells are written as blank lines.
                For v_i As Integer = 0 To .RowCnt - 1 - 1
                    Dim v_sCmd As String
                    v_sCmd = .CellStr(v_i, 0)
                    ' AppendLine ends every command, including the last, with a line break, so
                    ' each grid row becomes one line of the file.
                    v_oStr.AppendLine(v_sCmd)
                Next
            End With

            Dim v_oFileIo As CFileIo
            v_oFileIo = CFileIo.Inst

            v_oFileIo.WriteFileConts(v_sFileNm, v_oStr.ToString, False)
        End If

    End Sub


    Private Sub btnBldCmdWkDir_BtnClick(ByVal sender As Object) Handles btnBldCmdWkDir.BtnClick, btnLoadCmdWkDir.BtnClick
        Dim v_sDir As String
        Dim v_oBtn As TComBtnDef = CType(sender, TComBtnDef)
        Dim v_oInfo As CmdOwnerItem = CType(v_oBtn.Tag, CmdOwnerItem)

        ' The new folder is written to the working-directory box only when the dialog returns a
        ' path.
        v_sDir = CComAp.GetDirPathByDlg(CMainWordRes.Inst.WORKING_DIR, v_oInfo.GetDefDir)

        If v_sDir.Length <> 0 Then
            v_oInfo.OwnerWkDirText.Text = v_sDir
        End If
    End Sub

    Private Sub btnBldCmdHelp_BtnClick(ByVal sender As Object) Handles btnBldCmdHelp.BtnClick, btnLoadCmdHelp.BtnClick
        Dim v_oDlg As FPrjConfCmdHelp
        v_oDlg = New FPrjConfCmdHelp()
        v_oDlg.ViewModal()
    End Sub

    Private Sub cmbPlatform_Selected2(ByVal v_oSender As Util.TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbPlatform.Selected2
        ' The selected key is converted to the EGenLang enum to decide which platform-specific
        ' adjustments apply.
        Dim v_eGenLang As CComEnumValue.EGenLang = CInt(Me.cmbPlatform.SelectedKey)

        ' Switching to ARDUINO or GAINER first asks for confirmation. Only a NO answer stops, and
        ' it also skips the enable and disable block further down.
        If v_eGenLang = CComEnumValue.EGenLang.ARDUINO Or
            v_eGenLang = CComEnumValue.EGenLang.GAINER Then
            Dim v_sMsg = ""
            If v_eGenLang = CComEnumValue.EGenLang.ARDUINO Then
                v_sMsg = CMainMsgRes.CONF_CHG_TO_ARDUINO
            Else
                v_sMsg = CMainMsgRes.CONF_CHG_TO_GAINER
            End If

            Dim v_iYesNo As CMsgMgr.EKindYesNoCan
            v_iYesNo = CMsgMgr.ViewConfirmYesNo(v_sMsg, False, "", "", "")
            If v_iYesNo = CMsgMgr.EKindYesNoCan.NO Then
                Exit Sub
            End If

            Dim v_oUtf8 As New System.Text.UTF8Encoding()
            ' Both platforms get UTF-8 (code page 65001), chosen through the same key scheme as
            ' the encoding combo.
            Me.cmbEncoding.SelectedData = v_oUtf8.CodePage

            ' The three assignments are chained: the directory box takes the file-name text, and
            ' both working directories then copy the directory box, so all three end up with the
            ' same value.
            Me.txtGenDirPath.Text = Me.txtGenFileNm.Text
            Me.txtBldCmdWkDir.Text = Me.txtGenDirPath.Text
            Me.txtLoadCmdWkDir.Text = Me.txtGenDirPath.Text
        End If

        If v_eGenLang = CComEnumValue.EGenLang.GAINER Then
            Dim v_oPrjInfo As CPrjInfo
            v_oPrjInfo = Me.DataInfo

            ' The GAINER definitions are added to DataInfo at once, before OK or Cancel is
            ' pressed.
            v_oPrjInfo.AddGainerDefInfo()

            Me.btnViewTypeDef.Enabled = False
            ' Order matters here: clearing chkGenTypeDef fires its CheckedChanged handler, which
            ' unchecks and disables chkUseDbl. The next line then checks it again, so it ends up
            ' checked but disabled. In the other branch, checking type definitions re-enables
            ' chkUseDbl before it is cleared.
            Me.chkGenTypeDef.Checked = False
            Me.chkGenTypeDef.Enabled = False
            Me.chkUseDbl.Checked = True
            Me.chkMainFuncIsVoid.Enabled = False
        Else
            Me.btnViewTypeDef.Enabled = True
            Me.chkGenTypeDef.Checked = True
            Me.chkGenTypeDef.Enabled = True
            Me.chkUseDbl.Checked = False
            Me.chkMainFuncIsVoid.Enabled = True
        End If

    End Sub

    Private Sub btnInsertToStartCode_BtnClick(ByVal sender As Object) Handles btnInsertToStartCode.BtnClick
        With Me.btnInsertToStartCode
            ' The insert menu is shown only when it has entries, placed at the button's width and
            ' height, which is its lower-right corner.
            If Me.m_mnuInsertMenu.MenuCnt = 0 Then
                Exit Sub
            End If

            Me.m_mnuInsertMenu.ShowMenu(Me.btnInsertToStartCode, .Width, .Height)

        End With
    End Sub

    Private Sub FMainPrjConf_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.txtStartCode.Term()
    End Sub

    Private Sub btnCodeGenTree_BtnClick(ByVal sender As Object) Handles btnCodeGenTree.BtnClick
    End Sub

    Private Sub cmbGenerateBy_Selected2(v_oSender As TCtrlBase, v_iIdx As Integer, v_oData As Object) Handles cmbGenerateBy.Selected2
        ' USER_SPECIFIED shows the code-generation tree button, and every other target hides it.
        ' PF_ONLY also clears chkNoPf, which keeps the platform code in.
        Dim v_iGenTarget As Integer = Me.cmbGenerateBy.SelectedData


        If v_iGenTarget = CPrjInfo.EGenTarget.USER_SPECIFIED Then
            Me.btnCodeGenTree.Visible = True
        Else
            Me.btnCodeGenTree.Visible = False
            If v_iGenTarget = CPrjInfo.EGenTarget.PF_ONLY Then
                Me.chkNoPf.Checked = False
            End If
        End If
    End Sub
End Class
