Imports System.IO
Imports Util.CInOut
Imports Util.CCmd
Imports Util.CLogMgr
Imports Util.CStrTmpConv
Imports Util.CXmlConf
Imports Util.CCnvConf
Imports Util.CListStr
Imports Util.CXml
Imports Util.CMsgMgr
Imports Util.CCode
Imports Util.CFileIo
Imports Util.CApp
Imports Util.CCommon
Imports CodeStruct.CEnumCmn
Imports CodeStruct.CEnumPf
Imports CodeStruct.CEnumCd
Imports CodeStruct.CEnumTestFactor
Imports CodeStruct.CPed
Imports Models.EditForm
Imports Models.EditList
Imports Models.DiffView
Imports Models.Req
Imports Models.TestSpec
Imports Models.Mdl.CMdlDefine
Imports Models.Project
Imports Models.Pf
Imports Models.Mdl
''' <summary>
''' Holds application-wide state and helpers as Shared members, so there is one copy per process.
''' Init must run first, then InitApp, before most members can be used.
''' </summary>
Public Class CMainCtrl
    '----------------------------------------------------------------------
    ' Class Name    : CMainCtrl  
    ' Decription    : 
    '----------------------------------------------------------------------
    Public Delegate Sub TitleChangedEventHandler()  ' TitleChanged発生に使うイベントハンドラの型
    ''' <summary>
    ''' SEARCH and REP_ONE both open FSrchRep (REP_ONE in its REPLACE mode); REP_MULTI opens
    ''' FRepMulti instead.
    ''' </summary>
    Public Enum ESrchMode
        SEARCH
        REP_ONE
        REP_MULTI
    End Enum

    ''' <summary> ログ出力管理に関するインスタンス </summary>
    Private Shared m_oLogger As Logger = Nothing

    ''' <summary> 現行プログラムのバージョン </summary>
    Public Const MDL_VERSION As String = "040001"

    ''' <summary> ｱﾌﾟﾘｹｰｼｮﾝﾀｲﾄﾙ(名称は現状) </summary>
    Private Shared ms_sApTitle As String = ""
    ''' <summary>
    ''' Appended to the user application data path by GetUserLocalPath. It must be set before
    ''' InitApp, because InitApp creates that directory.
    ''' </summary>
    Private Shared ms_sUsrDirNm As String = ""

    ''' <summary> ｱﾌﾟﾘｹｰｼｮﾝﾃﾞｨﾚｸﾄﾘﾊﾟｽ </summary>
    Private Shared ms_sAppPath As String = ""

    ''' <summary> アプリケーション設定状態に関する情報(ホーム、最近使った新規作成・編集開いた機能/画面情報など) </summary>
    Private Shared ms_infAppConf As CApConf

    ''' <summary> Current project information </summary>
    Private Shared ms_infCurPrj As CPrjInfo

    ''' <summary> 列挙値情報管理クラス </summary>
    Private Shared ms_infEnumJp As CComEnumValue
    ''' <summary>
    ''' Kept apart from the Japanese instance so that switching AppLang selects an already built set
    ''' instead of rebuilding it.
    ''' </summary>
    Private Shared ms_infEnumEn As CComEnumValue

    ''' <summary> MDI親フォーム </summary>
    Private Shared ms_frmAppMain As IMainForm

    ''' <summary> 表示タイトルをDscn or Nameどちらでも表示可能にする </summary>
    Private Shared ms_bTitleByDscn As Boolean = True

    ''' <summary> 構造不整合情報 </summary>
    Private Shared WithEvents ms_frmMdlInfoView As FComListView = Nothing
    Private Shared ms_bPrjClosing As Boolean = False
    Private Shared ms_sLastError As String = ""

    ''' <summary> モデルコピー情報 </summary>
    Private Shared ms_oMdlCopyInfo As CComElmCopy

    ''' <summary> アプリケーション終了中 </summary>
    Private Shared ms_ApClosing As Boolean = False

    ''' <summary> Single data controller of applicatio </summary>
    Private Shared ms_oModelsCtrl As CModelsCtlr

    ''' <summary> Current search and replace dialog </summary>
    Private Shared ms_frmSrchRep As FBase

    ''' <summary> ハイライトの対象文字列 </summary>
    Private Shared ms_sHighlightText As String = ""

    ''' <summary> DEBUGのSAVEデータ </summary>
    Private Shared ms_oDbgSave As Object
    Private Shared ms_bKeyReset As Boolean = False

    '----------------------------------------------------------------------
    '      プロパティ
    '----------------------------------------------------------------------
    ''' <summary> Get/Set Application title </summary>
    Public Shared Property ApTitle As String
        Get
            Return ms_sApTitle
        End Get
        Set(ByVal v_sNewVal As String)
            ms_sApTitle = v_sNewVal
        End Set
    End Property

    ''' <summary> ユーザ設定格納デフォルトディレクトリ名を取得/設定する </summary>
    Public Shared Property UsrDirNm As String
        Get
            Return ms_sUsrDirNm
        End Get
        Set(ByVal v_sNewVal As String)
            ms_sUsrDirNm = v_sNewVal
        End Set
    End Property

    ''' <summary> This event is notified when show by name or description is changed </summary>
    Public Shared Event TitleChanged As TitleChangedEventHandler

    ''' <summary> This event is notified when highliting string is change </summary>
    Public Shared Event HighlightTextUpdate(ByVal v_sText As String)
    Public Shared ReadOnly Property NoCodeDiffChk() As Boolean
        Get
            Return False
        End Get
    End Property
 

    Public Shared Property DbgSave() As Object
        Get
            Return ms_oDbgSave
        End Get
        Set(ByVal value As Object)
            ms_oDbgSave = value
        End Set
    End Property

    ''' <summary> キー設定値をリセット </summary>
    Public Shared Property KeyReset() As Boolean
        Get
            Return ms_bKeyReset
        End Get
        Set(ByVal value As Boolean)
            ms_bKeyReset = value
        End Set
    End Property

    ''' <summary> Applicaiton languge </summary>
    Public Shared Property AppLang() As CComResBase.ELang
        Get
            ' Forwards to ms_oModelsCtrl, which is assigned only in Init. Reading or writing
            ' AppLang before Init throws NullReferenceException.
            Return ms_oModelsCtrl.AppLang
        End Get
        Set(ByVal v_lang As CComResBase.ELang)
            ms_oModelsCtrl.AppLang = v_lang
        End Set
    End Property

    ''' <summary> Whether application title by description or name </summary>
    Public Shared Property TitleByDscn() As Boolean
        Get
            Return ms_bTitleByDscn
        End Get
        Set(ByVal value As Boolean)
            ms_bTitleByDscn = value

            ' Raised after the field is assigned, so handlers read the new value. It is raised
            ' even when the value is unchanged, including during InitApp.
            RaiseEvent TitleChanged()
        End Set
    End Property

    ''' <summary> ｱﾌﾟﾘｹｰｼｮﾝﾃﾞｨﾚｸﾄﾘﾊﾟｽを返します </summary>
    Public Shared ReadOnly Property AppPath() As String
        Get
            Return ms_sAppPath
        End Get
    End Property

    ''' <summary> アプリケーション設定状態に関する情報を返します </summary>
    Public Shared ReadOnly Property AppConfInfo() As CApConf
        Get
            ' Created on demand for callers that run before Init. Init later replaces it with a
            ' fresh instance.
            If IsNothing(ms_infAppConf) Then
                ms_infAppConf = New CApConf()
            End If
            Return ms_infAppConf
        End Get
    End Property

    Public Shared Property CurPrj() As CPrjInfo
        Get
            Return ms_infCurPrj
        End Get
        Set(ByVal v_infPrj As CPrjInfo)
            ms_infCurPrj = v_infPrj
        End Set
    End Property

    ''' <summary> Current model dat controller </summary>
    Public Shared ReadOnly Property CurMdlCtrl() As Models.Mdl.CCtlr
        Get
            ' Callers must make sure CurPrj is set. With no project, this getter throws
            ' NullReferenceException instead of returning Nothing.
            Return ms_infCurPrj.MdlCtrl
        End Get
    End Property

    ''' <summary> Current main form </summary>
    Public Shared ReadOnly Property MainFrm() As IMainForm
        Get
            Return ms_frmAppMain
        End Get
    End Property

    Public Shared ReadOnly Property MultiLangDiffChk() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Always Nothing, so callers must handle a missing list.
    ''' </summary>
    Public Shared ReadOnly Property DiffInfoList() As CComMdlViewInfoList
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary> Single instance of file resource </summary>
    Public Shared ReadOnly Property FileRes() As CMainFileRes
        Get
            Return CMainFileRes.Inst
        End Get
    End Property

    Public Shared ReadOnly Property HighlightText() As String
        Get
            Return ms_sHighlightText
        End Get
    End Property

    ''' <summary> Indicate whether highliting string is set </summary>
    Public Shared ReadOnly Property HasHighlightText() As Boolean
        Get
            If ms_sHighlightText.Length > 0 Then
                Return True
            End If

            Return False
        End Get
    End Property

    '--------------------------------------------------------------------------
    ' Name          : MdlCopyInfo
    ' Description   : モデルコピー情報を初期化する
    ' Arguments     : None
    ' Returns       : None
    '--------------------------------------------------------------------------
    Public Shared ReadOnly Property MdlCopyInfo() As CComElmCopy
        Get
            ' Created on first use and kept for the session, so every caller shares the same
            ' instance.
            If IsNothing(ms_oMdlCopyInfo) Then
                ms_oMdlCopyInfo = New CComElmCopy()
            End If

            Return ms_oMdlCopyInfo
        End Get
    End Property


    '----------------------------------------------------------------------
    ' Name          : PrjClosing
    ' Description   : プロジェクトクローズイベント
    ' Arguments     : None
    ' Returns       : None
    '----------------------------------------------------------------------
    Public Shared Property PrjClosing() As Boolean
        Get
            Return ms_bPrjClosing
        End Get
        Set(ByVal value As Boolean)
            ms_bPrjClosing = value
        End Set
    End Property

    '----------------------------------------------------------------------
    ' Name          : ApClosing
    ' Description   : アプリケーション終了イベント
    ' Arguments     : None
    ' Returns       : None
    '----------------------------------------------------------------------
    Public Shared Property ApClosing() As Boolean
        Get
            Return ms_ApClosing
        End Get
        Set(ByVal value As Boolean)
            ms_ApClosing = value
        End Set
    End Property

    Public Shared Property LastError() As String
        Get
            Return ms_sLastError
        End Get
        Set(ByVal value As String)
            ms_sLastError = value
        End Set
    End Property

    '----------------------------------------------------------------------
    '      イベント
    '----------------------------------------------------------------------

    '----------------------------------------------------------------------
    '      メソッド
    '----------------------------------------------------------------------
    ''' <summary>
    '''  Get selection data and name by enumeration kind
    ''' </summary>
    ''' <param name="v_eEnumKind"> Enumeration kind </param>
    Public Shared Function GetSelectionDt(ByVal v_eEnumKind As CComEnumValue.EEnumKind) As Util.CList
        Return GetEnumCtrl().GetSelectionDt(v_eEnumKind)
    End Function

    '--------------------------------------------------------------------------
    '      Description of value by model data enum kind
    '--------------------------------------------------------------------------
    Public Shared Function GetEnumDscn(ByVal v_eEnumKind As CComEnumValue.EEnumKind, ByVal v_iEnumVal As Integer) As String
        Return GetEnumCtrl().GetEnumDscn(v_eEnumKind, CStr(v_iEnumVal))
    End Function

    '--------------------------------------------------------------------------
    '      Single controller of enum
    '--------------------------------------------------------------------------
    Public Shared Function GetEnumCtrl() As CComEnumValue
        ' Each language has its own cached instance, built and initialized on first request.
        ' Neither is rebuilt afterwards.
        If AppLang = CComResBase.ELang.JPN Then
            If IsNothing(ms_infEnumJp) Then
                ms_infEnumJp = New CComEnumValue()
                ms_infEnumJp.InitEnumDt()
            End If

            Return ms_infEnumJp
        Else
            If IsNothing(ms_infEnumEn) Then
                ms_infEnumEn = New CComEnumValue()
                ms_infEnumEn.InitEnumDt()
            End If

            Return ms_infEnumEn
        End If
    End Function

    ''' <summary>
    ''' View model edit form
    ''' </summary>
    ''' <param name="v_mdlData"> Model data</param>
    ''' <param name="v_oTag">Optional, no need in some case</param>
    Public Shared Function ViewMdlElmForm(ByVal v_mdlData As Models.Mdl.CBaseElm, ByVal v_oTag As Object) As FBaseEdit
        Dim frm As FBaseEdit
        ' An element already open for editing reuses its form and brings it to the front. In that
        ' case v_oTag is not applied.
        If v_mdlData.IsEditing Then
            frm = v_mdlData.EditingForm

            ViewFormToTop(frm)
        Else
            'If no alert with deleting still can review
            If v_mdlData.Deleting Then
                ' Returns Nothing, so callers must handle a missing form. This check runs only
                ' when no editor is already open.
                CMsgMgr.ViewWarn(CComMsgRes.CANNOT_EDIT, "", "", "")
                Return Nothing
            End If

            frm = v_mdlData.CreateEditForm()
            pInitAndViewForm(frm, v_mdlData, v_oTag)
        End If

        Return frm
    End Function

    ''' <summary> Initialize and view sub form </summary>
    ''' <param name="v_frmEdit"> Form instance </param>
    ''' <param name="v_oInfo"> Data </param>
    ''' <param name="v_oTag"> Additional information </param>
    Public Shared Function ViewSubForm(ByVal v_frmEdit As FBaseEdit, ByVal v_oInfo As Object, ByVal v_oTag As Object) As FBaseEdit
        pInitAndViewForm(v_frmEdit, v_oInfo, v_oTag)

        Return v_frmEdit
    End Function

    ''' <summary> Initialize and view form </summary>
    ''' <param name="v_frm"> Form instance </param>
    ''' <param name="v_oInfo"> Data </param>
    Public Shared Function ViewForm(ByVal v_frm As FBase, ByVal v_oInfo As Object) As FBase
        pInitAndViewForm(v_frm, v_oInfo, Nothing)

        Return v_frm
    End Function

    '--------------------------------------------------------------------------
    ' Name          : View the model list by MDI
    ' Descriptoin   : Each model List form type must be registered every time of form setting changing.
    ' Arguments     : funcSet : Specific function set
    '                 dataKind: Specific data kind of function set
    ' Returns       : The Model list form.
    '--------------------------------------------------------------------------
    Public Shared Function ViewMdlListForm(ByVal v_mdlList As Models.Mdl.CBaseList, ByVal v_oTag As Object) As FBaseList
        Dim frm As FBaseList = Nothing
        ' Same reuse rule as ViewMdlElmForm: one edit form per list, and v_oTag is ignored when an
        ' existing form is reused.
        If Not v_mdlList.IsEditing Then
            frm = v_mdlList.CreateEditForm()
            pInitAndViewForm(frm, v_mdlList, v_oTag)
        Else
            frm = v_mdlList.EditingForm
            ViewFormToTop(frm)
        End If

        Return frm
    End Function

    '--------------------------------------------------------------------------
    ' Name          : View the model search list by MDI
    ' Descriptoin   : Each model List form type must be registered every time of form setting changing.
    ' Arguments     : funcSet : Specific function set
    '                 dataKind: Specific data kind of function set
    ' Returns       : The Model list form.
    '--------------------------------------------------------------------------
    Public Shared Function ViewMdlSearchListForm(ByVal v_mdlList As Models.Mdl.CBaseList, ByVal v_oTag As Object) As FBaseList
        Dim frm As FBaseList = Nothing
        ' Search forms are tracked apart from edit forms (IsSearching and SearchingForm), so one
        ' list can have both open at once.
        If Not v_mdlList.IsSearching Then
            frm = v_mdlList.CreateSearchForm()
            pInitAndViewForm(frm, v_mdlList, v_oTag)
        Else
            frm = v_mdlList.SearchingForm
            ViewFormToTop(frm)
        End If

        Return frm
    End Function

    ''' <summary> Move the form to top of parent form </summary>
    Public Shared Sub ViewFormToTop(ByVal v_frmTarget As System.Windows.Forms.Form)
        ' Restores the window first, because BringToFront alone leaves a minimized MDI child
        ' minimized.
        v_frmTarget.WindowState = Windows.Forms.FormWindowState.Normal
        v_frmTarget.BringToFront()
    End Sub

    '----------------------------------------------------------------------
    ' Name          : GetLogger
    ' Description   : ロギング管理クラスを取得する
    ' Arguments     : v_sCategory  - カテゴリ名
    ' Returns       : ロギング管理クラス
    '----------------------------------------------------------------------
    Public Shared Function GetLogger(ByVal v_sCategory As String) As Logger
        Return CLogMgr.GetLogger(v_sCategory)
    End Function

    Public Shared Sub ViewPrjConfEdit(ByVal v_eViewTab As FPrjInfo.EViewTab)
        If Not IsNothing(CurPrj) Then
            CurPrj.ViewEditForm(v_eViewTab)
        End If
    End Sub

    ''' <summary>
    ''' アプリケーションパスを返す
    ''' </summary>
    ''' <param name="v_sPathFromAp">パス情報（アプリケーションパスから以降）</param>
    ''' <returns>パス情報（フルパス）</returns>
    Public Shared Function GetWithAppPath(ByVal v_sPathFromAp As String) As String
        ' A ":" after the first character marks the path as absolute. For example, "C:\a.txt" is
        ' returned unchanged, while "logs\a.txt" becomes AppPath & "logs\a.txt". Relative paths
        ' must not start with "\", because AppPath already ends with one.
        If v_sPathFromAp.IndexOf(":") > 0 Then
            Return v_sPathFromAp
        End If
        Return ms_sAppPath & v_sPathFromAp
    End Function

    ''' <summary> Begin with specific dir path under user local path </summary>
    ''' <param name="v_sPathFromAp"> path relatively under application path </param>
    ''' <returns> full path with begin from user local </returns>
    Public Shared Function GetWithUserLocalPath(ByVal v_sPathFromAp As String) As String
        ' The separator is added here, so the argument should not begin with "\".
        Return GetUserLocalPath() & "\" & v_sPathFromAp
    End Function

    ''' <summary> View the path of read-writable dat </summary>
    ''' <returns> Read-Writable path </returns>
    Public Shared Function GetUserLocalPath() As String
        Return Util.CCommon.GetUserApDataPath() & "\" & UsrDirNm
    End Function

    Public Shared Function LoadTmplFile(ByVal v_eKind As CMainFileRes.ETmplKind) As String
        Dim sContent As String = ""
        ' Only FUNC_DEF has separate Japanese and English templates. Any kind not listed returns
        ' an empty string.
        Select Case v_eKind

            Case CMainFileRes.ETmplKind.FUNC_DEF
                If AppLang = CComResBase.ELang.JPN Then
                    sContent = My.Resources.ResSrcTmpl.FuncDef
                Else
                    sContent = My.Resources.ResSrcTmpl.FuncDef_en
                End If

            Case CMainFileRes.ETmplKind.FILE_HEADER
                sContent = My.Resources.ResSrcTmpl.FileHeader

            Case CMainFileRes.ETmplKind.HEADER
                sContent = My.Resources.ResSrcTmpl.Header
        End Select

        Return sContent
    End Function

    ''' <summary> Set status message </summary>
    ''' <param name="v_sMsg"> String message </param>
    Public Shared Sub SetStatusMsg(ByVal v_sMsg As String)
        ' ms_frmAppMain is assigned in InitApp. This method and the progress bar helpers below
        ' throw NullReferenceException if called before it.
        ms_frmAppMain.SetStatusMsg(v_sMsg)
    End Sub

    ''' <summary> Initialize status bar's progressbar </summary>
    Public Shared Sub InitProgressBar(ByVal v_iMaxVal As Integer)
        ms_frmAppMain.InitProgressBar(v_iMaxVal)
    End Sub

    ''' <summary> Update progressbar by specific value </summary>
    ''' <param name="v_iVal"> Value of the </param>
    Public Shared Sub UpdateProgressBar(ByVal v_iVal As Integer)
        ms_frmAppMain.UpdateProgressBar(v_iVal)
    End Sub

    ''' <summary> Update progressbar by 1 value </summary>
    Public Shared Sub UpdateProgressBar()
        ms_frmAppMain.UpdateProgressBar()
    End Sub

    ''' <summary> Terminate progressbar </summary>
    Public Shared Sub TermProgressBar()
        ms_frmAppMain.TermProgressBar()
    End Sub

    ''' <summary> Clear progressbar status </summary>
    Public Shared Sub ClearStatusMsg()
        ' Clears the status message by setting an empty string, not the progress bar.
        ms_frmAppMain.SetStatusMsg("")
    End Sub

    ''' <summary>
    ''' Must run before InitApp. InitApp calls ms_infAppConf.LoadConf and reads AppLang, and both
    ''' need the objects created here.
    ''' </summary>
    Public Shared Sub Init()
        ms_oModelsCtrl = CModelsCtlr.Inst()
        ms_infAppConf = New CApConf()
    End Sub

    ''' <summary> Application initialization </summary>
    ''' <param name="v_frmMain"> Main form object </param>
    ''' <returns> Initialize result of applicaiton </returns>
    Public Shared Function InitApp(ByVal v_frmMain As Form) As Boolean
        ' v_frmMain is typed as Form but stored as IMainForm, so the passed form must implement
        ' IMainForm. It is assigned first, because SetStatusMsg and the later steps call through
        ' it.
        ms_frmAppMain = v_frmMain
        ms_frmAppMain.InitRes()

        '--------------------------------------------------
        '  初期設定
        '--------------------------------------------------
        pInitMsgRes()

        SetStatusMsg(CMainMsgRes.INIT_APP)

        'local環境設定（保存領域)が存在しない場合は作成する----------
        Dim infFile As CFileIo = CFileIo.Inst()
        Dim sPath As String = GetUserLocalPath()
        If Not infFile.DirExists(sPath) Then
            ' A failure here is only reported. InitApp continues and still returns True.
            If Not infFile.MakeDir(sPath) Then
                CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CComWordRes.Inst.CONFIGURATION(), sPath, "")
            End If
        End If

        'アプリケーションフォルダパスを設定する
        infFile = Nothing
        ' If the log file named by APP_LOG_PATH exists, the current directory becomes the
        ' application path; otherwise the startup folder does. Both forms end with "\", which
        ' GetWithAppPath relies on.
        If New System.IO.FileInfo(FileRes.APP_LOG_PATH()).Exists Then
            ms_sAppPath = My.Computer.FileSystem.CurrentDirectory & "\"
        Else
            ms_sAppPath = Application.StartupPath & "\"
        End If

        ms_infAppConf.LoadConf()

        ' Only the exact value "Name" selects name titles. Any other value, including a missing
        ' one, selects description titles.
        If AppConfInfo("TITLE_BY") = "Name" Then
            TitleByDscn = False
        Else
            TitleByDscn = True
        End If

        ' The logger is obtained only here, so m_oLogger stays Nothing until InitApp runs.
        m_oLogger = GetLogger("Main.Ctrl")


        'app.xml保存データに特殊制御を指示する
        CComDbg.DumpMdlDataInit()

        'Initialize enum data
        GetEnumCtrl()

        '最近使った新規作成・編集の一覧を更新する
        ms_frmAppMain.UpdatePastPrjMenu(ms_infAppConf.PastPrjPathList)

        ' Removes the INIT_APP message shown at the start of initialization.
        ClearStatusMsg()

        ' Always True. Problems found during initialization are shown as messages, not returned.
        Return True

    End Function

    ''' <summary> reset functionset </summary>
    Public Shared Sub ResetPfConf()
        CurMdlCtrl.ResetPfConf()
    End Sub

    '--------------------------------------------------------------------------
    ' Name          : ResetPfAddedConf
    ' Description   : 機能セットのみユーザー追加分をリセット
    ' Arguments     : None
    ' Returns       : None
    '--------------------------------------------------------------------------
    Public Shared Sub ResetPfAddedConf()
        CurMdlCtrl.ResetPfAddedConf()
    End Sub

    ''' <summary> View model information list </summary>
    ''' <param name="v_lstErrInfoList"> Model information list </param>
    ''' <param name="v_sTitle"> View form title  </param>
    Public Shared Sub ViewMdlInfoListForm(ByVal v_lstErrInfoList As CComMdlViewInfoList, ByVal v_eViewMode As FComListView.EViewMode, ByVal v_sTitle As String)
        ' Only one information list form exists at a time; any previous one is closed first.
        ClearMdlInfoListForm()
        ms_frmMdlInfoView = New FComListView()
        With ms_frmMdlInfoView
            .MdiParent = MainFrm()
            .Dock = DockStyle.Bottom
            ' Mono's MDI layout loops while a docked child is maximized: the list is not to be
            ' maximized, and one that opens maximized (as Mono opens a child when the active one
            ' is) is restored.
            .MaximizeBox = False
            .ViewMode = v_eViewMode
            ' An empty title keeps the form's own default text.
            If v_sTitle.Length > 0 Then
                .Text = v_sTitle
            End If
            .ViewData(v_lstErrInfoList)
            .WindowState = FormWindowState.Normal
        End With
    End Sub

    ''' <summary> Review the relief form of current project </summary>
    Public Shared Sub ViewPfLinkForm()
        If IsNothing(CurPrj) Then
            Return
        End If

        CurPrj.ReviewPfLinkForm()
    End Sub

    ''' <summary> close the relief form of current project </summary>
    Public Shared Sub ClosePfLinkForm()
        If IsNothing(CurPrj) Then
            Return
        End If

        CurPrj.ClosePfLinkForm()
    End Sub

    ''' <summary> View search form </summary>
    ''' <param name="v_eMode"> The view mode </param>
    Public Shared Sub ViewSearchForm(ByVal v_eMode As CMainCtrl.ESrchMode)

        ' Only one search or replace dialog is kept. The field is not cleared when the user closes
        ' the dialog, so IsDisposed is checked before calling Close.
        If Not IsNothing(ms_frmSrchRep) Then
            With ms_frmSrchRep
                If Not .IsDisposed Then
                    .Close()
                End If
            End With
        End If

        If v_eMode = CMainCtrl.ESrchMode.REP_MULTI Then
            ms_frmSrchRep = New FRepMulti()
        Else
            Dim frmSrchRep As New FSrchRep

            If v_eMode = CMainCtrl.ESrchMode.SEARCH Then
                frmSrchRep.SrchMode = FSrchRep.ESrchMode.SEARCH
            Else
                frmSrchRep.SrchMode = FSrchRep.ESrchMode.REPLACE
            End If

            ms_frmSrchRep = frmSrchRep
        End If

        ' Attached to the main form as an MDI child before it is shown.
        ms_frmSrchRep.MdiParent = MainFrm()
        ms_frmSrchRep.View()
    End Sub

    '----------------------------------------------------------------------
    ' Name          : ViewHelp
    ' Description   : Help
    ' Arguments     : None
    ' Returns       : None
    '----------------------------------------------------------------------
    Public Shared Sub ViewHelp()
        CCommon.OpenDoc(CMainFileRes.Inst.HELP_URL)
    End Sub

    Public Shared Sub ViewWebsite()
        CCommon.OpenDoc(CMainFileRes.Inst.URL)
    End Sub

    Public Shared Function BuildCmd() As Boolean
        Return CurPrj.ExecBuildCmd
    End Function

    Public Shared Function LoadCmd() As Boolean
        Return CurPrj.ExecLoadCmd()
    End Function

    Public Shared Sub SearchString(ByVal v_sSearch As String)
        ' The trimmed text is stored before the blank check. Blank input therefore clears the
        ' stored text but returns before HighlightTextUpdate is raised.
        ms_sHighlightText = v_sSearch.Trim()

        If v_sSearch.Trim().Length = 0 Then
            Return
        End If

        'ハイライト
        HighlightString(v_sSearch)

        'モデルの検索
        If IsNothing(CurPrj) Then
            Return
        End If
        Dim ctrlMdl As Models.Mdl.CCtlr = CurPrj.MdlCtrl()
        Dim lstInfo As New CComMdlViewInfoList()
        ' The search uses the untrimmed input, while the highlight text is trimmed.
        Dim iHit As Integer = ctrlMdl.MakeSearchInfoList(v_sSearch, lstInfo)

        If 0 < iHit Then
            ' For example, a search for abc gives the title "Search Result ( abc )".
            Dim sTitle As String = "Search Result ( " & v_sSearch & " )"
            ViewMdlInfoListForm(lstInfo, FComListView.EViewMode.NM_KIND_MSG, sTitle)
            CMsgMgr.ViewInfo(CMainMsgRes.HIT_COUNT, CStr(iHit), "", "")
        Else
            CMsgMgr.ViewInfo(CMainMsgRes.NO_HIT, "", "", "")
        End If
    End Sub

    Public Shared Sub HighlightString(ByVal v_sTarget As String)
        ' Without a project, the trimmed text is stored but no HighlightTextUpdate is raised.
        ms_sHighlightText = v_sTarget.Trim()

        If CurPrj Is Nothing Then
            Return
        End If

        Dim ctrlMdl As Models.Mdl.CCtlr = CurPrj.MdlCtrl()

        '名称/説明による検索
        Dim elm As Models.Mdl.CBaseElm = ctrlMdl.SearchMdlByCode(ms_sHighlightText, False)

        'コード値取得
        If elm Is Nothing Then
            ' Falls back to a code value lookup only when the name or description lookup finds
            ' nothing.
            elm = ctrlMdl.SearchMdlByCode(ms_sHighlightText, True)
        End If

        If Not elm Is Nothing Then
            ' When an element matches, its Title replaces the typed text. Views then highlight the
            ' displayed title rather than the raw input.
            ms_sHighlightText = elm.Title
        End If

        ctrlMdl = Nothing

        RaiseEvent HighlightTextUpdate(ms_sHighlightText)
    End Sub

    Public Shared Sub SelectMdlInMdlMgr(ByVal v_recData As Models.Mdl.CNode)
        If IsNothing(CurPrj) Then
            Return
        End If

        Throw New Exception("未対応")
    End Sub

    Public Shared Sub SelectMdlInMdlMgr(ByVal v_sRecNm As String)

        If IsNothing(CurPrj) Then
            Return
        End If

        Throw New Exception("未対応")
    End Sub

    Public Shared Sub ReplaceString(ByVal v_sSearch As String, ByVal v_sReplace As String)
        If IsNothing(CurPrj) Then
            Return
        End If

        Dim lstReplace As New Models.Mdl.CNodeList()

        Debug.Assert(False, "未対応")
    End Sub

    Public Shared Sub ReplaceString(ByVal v_lstRepList As CListStr)
        If IsNothing(CurPrj) Then
            Return
        End If

        Dim ctrlMdl As Models.Mdl.CCtlr = CurPrj.MdlCtrl()
        Dim lstTarget As New Models.Mdl.CNodeList()
        Dim iHitCnt As Integer = 0
        For Each sRep As CListStr.Info In v_lstRepList.Items
            iHitCnt += ctrlMdl.ReplaceMdlInfo(sRep.Key, sRep.Val, lstTarget)
        Next
        ' The replaced elements are reported as updated: the model counts as changed and its views
        ' are redrawn.
        For Each elm As Models.Mdl.CNode In lstTarget
            ctrlMdl.ElmUpdated(elm)
        Next
        CMsgMgr.ViewInfo(CMainMsgRes.REPLACE_DONE, CStr(iHitCnt), "", "")
    End Sub

    '----------------------------------------------------------------------
    ' Name          : ViewMsg
    ' Description   : View message
    ' Arguments     : v_sMsg         - message
    '                 v_sDir        - directory
    '                 v_bViewFolder - 対象ディレクトリを表示するかどうか
    ' Returns       : None
    '----------------------------------------------------------------------
    Public Shared Function ViewMsg(ByVal v_sMsg As String, ByVal v_sDir As String, ByVal v_bViewFolder As Boolean, ByVal v_bViewKeepCheck As Boolean, ByVal v_bIsFile As Boolean) As Boolean
        ' The result defaults to v_bViewKeepCheck. It takes the checkbox value only when the
        ' dialog ends with Done and the checkbox was shown.
        Dim bKeepCheck = v_bViewKeepCheck
        Dim frmMsg As New FComMsg()

        With frmMsg
            .MsgTitle = v_sMsg
            .OutputDir = v_sDir
            .IsFile = v_bIsFile

            If v_bViewFolder Then
                .ViewFolder = True
            End If

            If v_bViewKeepCheck Then
                .ViewKeepCheck = True

                ' The keep checkbox starts ticked only when the folder option is also shown.
                If v_bViewFolder Then
                    .KeepCheck = True
                End If
            End If

            .StartPosition = FormStartPosition.CenterScreen
            .ViewModal()

            If .Done Then
                ' ViewFolder is read back after the dialog, so the directory opens only if the
                ' option is still set when the dialog is done.
                If .ViewFolder Then
                    CCommon.OpenDoc(v_sDir)
                End If

                If v_bViewKeepCheck Then
                    bKeepCheck = .KeepCheck
                End If
            End If
        End With

        frmMsg = Nothing
        Return bKeepCheck
    End Function

    Public Shared Sub ClearMdlInfoListForm()
        ' Close raises FormClosed, which clears the field through its handler. The field is
        ' cleared here as well, so it is Nothing afterwards in every case.
        If Not IsNothing(ms_frmMdlInfoView) Then
            ms_frmMdlInfoView.Close()
            ms_frmMdlInfoView = Nothing
        End If
    End Sub

    Public Shared Sub ReflectTabCnt()
        ' 4 columns is the default. CLM_8 gives 8, NO_EXCHANGE gives 0, and any other setting
        ' keeps 4. The result goes to the shared CComAp.TAB_CNT.
        Dim iTabCnt As Integer = 4

        Dim Xml As CApConf = AppConfInfo()
        Select Case Xml.TabClmCnt
            Case CApConf.ETabClmCnt.CLM_8
                iTabCnt = 8
            Case CApConf.ETabClmCnt.NO_EXCHANGE
                iTabCnt = 0
        End Select

        CComAp.TAB_CNT = iTabCnt
    End Sub

    Private Shared Sub pInitMsgRes()
        ' Uses ms_sApTitle, so ApTitle must be set before InitApp calls this.
        CMsgMgr.SetTitle(ms_sApTitle)

        'Global resource
        CComMsgRes.InitRes()
        CComTmgMsgRes.InitRes()

        'Main app resource
        CMainMsgRes.InitRes()
        CMainEditionMsgRes.InitRes()
        CMainVerInfoMsgRes.InitRes()
        CComParamHelpMsgRes.InitRes()
        CMsgResBehavior.InitRes()
        CMsgResDt.InitRes()
    End Sub

    ''' <summary> プロジェクトの設定が更新された時の処理を行う </summary>
    Public Shared Sub NotifyPrjConfUpdated(ByVal v_infPrj As CPrjInfo)
    End Sub

    ''' <summary> Save app configuration </summary>
    ''' <returns> The save result </returns>
    Public Shared Function StoreApConf() As Boolean
        ' On failure the error names APP_ENV_PATH, and the method returns False without retrying.
        If Not ms_infAppConf.StoreConf() Then
            CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CComWordRes.Inst.CONFIGURATION(), CMainFileRes.Inst.APP_ENV_PATH(), "")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Search model title by specific code value
    ''' </summary>
    ''' <param name="v_sCode">Code to value of command description or name text</param>
    ''' <returns>Command description or name text</returns>
    Public Shared Function SearchMdlTitleByCode(ByVal v_sCode As String) As String
        ' Only a code value lookup is done here, unlike HighlightString, which tries name or
        ' description first. With no match, the code is returned unchanged.
        If CurPrj Is Nothing OrElse CurMdlCtrl Is Nothing Then
            Return v_sCode
        End If

        Dim elm As Models.Mdl.CBaseElm = Nothing

        elm = CurMdlCtrl.SearchMdlByCode(v_sCode, True)

        If Not elm Is Nothing Then
            Return elm.Title
        End If

        Return v_sCode
    End Function

    Private Shared Sub pInitAndViewForm(ByVal v_frmBase As FBase, ByVal v_oData As Object, ByVal v_oSubInfo As Object)
        ' MdiParent and SubInfo are set before ViewData. The form is registered with the main form
        ' only after its data is shown.
        v_frmBase.MdiParent = MainFrm()
        v_frmBase.SubInfo = v_oSubInfo
        v_frmBase.ViewData(v_oData)
        MainFrm.AddNewMdlWin(v_frmBase)
    End Sub

    Private Shared Sub m_frmErrView_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles ms_frmMdlInfoView.FormClosed
        ' Clears the field when the user closes the list, so ClearMdlInfoListForm does not call
        ' Close on a closed form.
        ms_frmMdlInfoView = Nothing
    End Sub

End Class
