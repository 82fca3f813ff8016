' Holds one project's settings and moves them between memory and the project XML file. The
' settings cover names and folders, code-generation options, build and load commands, and
' shared-project fields. The constructor creates a CCtlr and links it back to this instance, and
' model loading, saving and code generation all go through that controller. ResetInfo and
' ChangePath set up a new project and create its folders. LoadConf and StoreConf map each field to
' a named child element, and LoadConf fills defaults for elements an older file lacks. The gen,
' build and load folders may be relative; they resolve against the project folder through
' MakeAbsPathIfPrjRelative, and the build and load actions run their command lists after replacing
' the $src$ and $prj$ tokens.
Imports System.IO
Imports System.Xml

Imports Util
Imports Util.CXml
Imports Models.Mdl
Imports CodeStruct.SimpleCode

Public Class CPrjInfo
  ''' <summary>
  ''' File name that SharedCheckOutFilePath joins to the shared project's folder.
  ''' </summary>
  Public Const CHECKOUT_MGR_FILE As String = "CheckoutMgr.xml"

#Region "Enum"
  ''' <summary>
  ''' The numbers matter. LoadConf casts a one-character GEN_TARGET value straight to this enum,
  ''' while StoreConf writes the member name, so both forms must stay readable.
  ''' </summary>
  Enum EGenTarget
    ALL_MODEL = 0
    UNDER_TASK = 1
    UNDER_LOGIC = 2
    NO_PF = 3
    PF_ONLY = 4
    USER_SPECIFIED = 5
  End Enum
#End Region
#Region "Member"
  ''' <summary>
  ''' Created in New and never replaced, so every model load, save and code generation for this
  ''' project uses the same controller.
  ''' </summary>
  Private m_oMdlCtrl As CCtlr

  Private m_sPrjNm As String = ""
  Private m_sPrjDirPath As String = ""
  Private m_sPrjFileNm As String = ""
  Private m_sMdlDirNm As String = ""
  Private m_sGenDirPath As String = ""
  Private m_sGenFileNm As String = ""
  Private m_eGenLang As CComEnumValue.EGenLang = CComEnumValue.EGenLang.JAVA
  Private m_eGenTarget As CPrjInfo.EGenTarget = CPrjInfo.EGenTarget.ALL_MODEL
  ''' <summary>
  ''' Starts as True here and in ResetInfo. LoadConf sets it to False when the NO_PF element is
  ''' absent.
  ''' </summary>
  Private m_bNoPf As Boolean = True
  Private m_bAddIdleTask As Boolean = False
  Private m_bGenTypeDef As Boolean = True
  Private m_bUseS8U8 As Boolean = False
  Private m_bUseDBL As Boolean = False
  Private m_bUseChar As Boolean = False
  ''' <summary>
  ''' Copied into the CFileIo that CodeGen writes through and into CPrjGenMdl. LoadConf sets it to 0
  ''' when ENC_ID is empty.
  ''' </summary>
  Private m_iEncodeId As Integer = 0
  Private m_recIntLvlRng As New CSubIntLvlRng
  Private m_bGenDocForFixPath As Boolean = False
  Private m_sDocPath As String = ""
  Private m_bGenTaskPrcByMacro As Boolean = False
  Private m_bMainFuncIsVoid As Boolean = False
  Private m_lstIncFileNmList As New CList
  Private m_bOutputMemoOfLogic As Boolean = False
  ''' <summary>
  ''' StoreConf writes this only when it is above zero. LoadConf changes it only when BUILD_DELAY is
  ''' present.
  ''' </summary>
  Private m_iBuildDely As Integer = 0
  Private m_sStartCode As String = ""
  ''' <summary>
  ''' Set only by LoadConf and read only by ChkMdlVersion.
  ''' </summary>
  Private m_sMdlVersion As String = ""
  Private m_lstBuildCmd As New CList
  Private m_sBuildDirPath As String = ""
  Private m_lstLoadCmd As New CList
  Private m_sLoadDirPath As String = ""
  ''' <summary>
  ''' Filled only by LoadMdlAndGenMdl, from the GEN_MDL element of the project file.
  ''' </summary>
  Private m_lstGenMdl As New CList
  Private m_bIsSharedPrj As Boolean = False
  Private m_sSharedPrjPath As String = ""
  Private m_sLocalEditorNm As String = ""
  Private m_sUpdateTime As String = ""
  ''' <summary>
  ''' Only one editor form is kept. ViewEditForm closes the current one before it opens another.
  ''' </summary>
  Private WithEvents m_frmPrjConf As FPrjInfo
  Private m_eLang As CComResBase.ELang
  Private m_sMdlFileDefConfPath As String = ""
  Private m_lstGenErrList As New CComMdlViewInfoList
#End Region
#Region "Property"
  Public Property Lang() As CComResBase.ELang
    Get
      Return m_eLang
    End Get
    Set(ByVal v_eVal As CComResBase.ELang)
      m_eLang = v_eVal
    End Set
  End Property
  Public Property PrjNm() As String
    Get
      Return m_sPrjNm
    End Get
    Set(ByVal v_sPrjNm As String)
      m_sPrjNm = v_sPrjNm
      ' Keeps the file name in step with the name: "p1" becomes "p1." followed by PRJ_FILE_EXT.
      ' Setting PrjFileNm afterwards can make the two differ.
      m_sPrjFileNm = m_sPrjNm + "." + PRJ_FILE_EXT
    End Set
  End Property
  Public Property PrjDirPath() As String
    Get
      Return m_sPrjDirPath
    End Get
    Set(ByVal v_sPrjDirPath As String)
      m_sPrjDirPath = v_sPrjDirPath
    End Set
  End Property
  Public Property PrjFileNm() As String
    Get
      Return m_sPrjFileNm
    End Get
    Set(ByVal v_sPrjFileNm As String)
      m_sPrjFileNm = v_sPrjFileNm
    End Set
  End Property
  Public ReadOnly Property PrjFilePath() As String
    Get
      ' Joins with a backslash and does not normalise, so PrjDirPath must not end in a separator.
      Return m_sPrjDirPath + "\" + m_sPrjFileNm
    End Get
  End Property
  Public Property MdlDirNm() As String
    Get
      Return m_sMdlDirNm
    End Get
    Set(ByVal v_sMdlDirNm As String)
      m_sMdlDirNm = v_sMdlDirNm
    End Set
  End Property
  Public ReadOnly Property MdlDirPath() As String
    Get
      ' For example, "C:\w\p1" with "mdl" gives "C:\w\p1\mdl". The behavior and field paths below
      ' add one more level to this.
      Return m_sPrjDirPath + "\" + m_sMdlDirNm
    End Get
  End Property
  Public ReadOnly Property MdlDirPathBehavior() As String
    Get
      Return MdlDirPath + "\behavior"
    End Get
  End Property
  Public ReadOnly Property MdlDirPathField() As String
    Get
      Return MdlDirPath + "\field"
    End Get
  End Property
  Public Property GenDirPath() As String
    Get
      Return m_sGenDirPath
    End Get
    Set(ByVal v_sGenDirPath As String)
      m_sGenDirPath = v_sGenDirPath
    End Set
  End Property
  Public ReadOnly Property GenDirPathAbs() As String
    Get
      ' A relative "gen" becomes "C:\w\p1\gen" for the project folder "C:\w\p1". A path with a
      ' drive such as "D:\out" is returned unchanged.
      Return MakeAbsPathIfPrjRelative(m_sGenDirPath)
    End Get
  End Property
  Public Property GenFileNm() As String
    Get
      Return m_sGenFileNm
    End Get
    Set(ByVal v_sFileNm As String)
      m_sGenFileNm = v_sFileNm
    End Set
  End Property
  Public Property GenDocForFixPath() As Boolean
    Get
      Return m_bGenDocForFixPath
    End Get
    Set(ByVal v_bGenDocForFixPath As Boolean)
      m_bGenDocForFixPath = v_bGenDocForFixPath
    End Set
  End Property
  Public Property DocPath() As String
    Get
      Return m_sDocPath
    End Get
    Set(ByVal v_sDocPath As String)
      m_sDocPath = v_sDocPath
    End Set
  End Property
  Public Property GenTarget() As EGenTarget
    Get
      Return m_eGenTarget
    End Get
    Set(ByVal v_eGenTarget As EGenTarget)
      m_eGenTarget = v_eGenTarget
    End Set
  End Property
  Public Property NoPf() As Boolean
    Get
      Return m_bNoPf
    End Get
    Set(ByVal v_bNoPf As Boolean)
      m_bNoPf = v_bNoPf
    End Set
  End Property
  Public Property OutputMemoOfLogic() As Boolean
    Get
      Return m_bOutputMemoOfLogic
    End Get
    Set(ByVal v_bOutputMemo As Boolean)
      m_bOutputMemoOfLogic = v_bOutputMemo
    End Set
  End Property
  Public Property BuildDely() As Integer
    Get
      Return m_iBuildDely
    End Get
    Set(ByVal v_iBuildDely As Integer)
      m_iBuildDely = v_iBuildDely
    End Set
  End Property
  Public Property AddIdleTask() As Boolean
    Get
      Return m_bAddIdleTask
    End Get
    Set(ByVal v_bAddIdleTask As Boolean)
      m_bAddIdleTask = v_bAddIdleTask
    End Set
  End Property
  Public Property GenTypeDef() As Boolean
    Get
      Return m_bGenTypeDef
    End Get
    Set(ByVal v_bGenTypeDef As Boolean)
      m_bGenTypeDef = v_bGenTypeDef
    End Set
  End Property
  Public Property UseS8U8() As Boolean
    Get
      Return m_bUseS8U8
    End Get
    Set(ByVal v_bUseS8U8 As Boolean)
      m_bUseS8U8 = v_bUseS8U8
    End Set
  End Property
  Public Property UseDBL() As Boolean
    Get
      Return m_bUseDBL
    End Get
    Set(ByVal v_bUseDBL As Boolean)
      m_bUseDBL = v_bUseDBL
    End Set
  End Property
  Public Property UseChar() As Boolean
    Get
      Return m_bUseChar
    End Get
    Set(ByVal v_bUseChar As Boolean)
      m_bUseChar = v_bUseChar
    End Set
  End Property
  Public Property EncodingId() As Integer
    Get
      Return m_iEncodeId
    End Get
    Set(ByVal v_iEncodeId As Integer)
      m_iEncodeId = v_iEncodeId
    End Set
  End Property
  Public Property GenLang() As CComEnumValue.EGenLang
    Get
      Return m_eGenLang
    End Get
    Set(ByVal v_eVal As CComEnumValue.EGenLang)
      m_eGenLang = v_eVal
    End Set
  End Property
  ''' <summary>
  ''' CodeGen copies this flag into CCtrl.IsJava before any source is written, so generation for
  ''' GAINER and JAVA follows the Java path.
  ''' </summary>
  Public ReadOnly Property IsJavaLike() As Boolean
    Get
      Select Case m_eGenLang
        Case CComEnumValue.EGenLang.GAINER, CComEnumValue.EGenLang.JAVA
          Return True
      End Select
      Return False
    End Get
  End Property
  Public ReadOnly Property PragmaToTop() As Boolean
    Get
      Return True
    End Get
  End Property
  Public ReadOnly Property IntLvlRng() As CSubIntLvlRng
    Get
      Return m_recIntLvlRng
    End Get
  End Property
  Public ReadOnly Property IncFileNmList() As CList
    Get
      Return m_lstIncFileNmList
    End Get
  End Property
  Public Property StartCode() As String
    Get
      Return m_sStartCode
    End Get
    Set(ByVal v_sStartCode As String)
      m_sStartCode = v_sStartCode
    End Set
  End Property
  Public ReadOnly Property BuildCmdList() As CList
    Get
      Return m_lstBuildCmd
    End Get
  End Property
  Public Property BuildDirPath() As String
    Get
      Return m_sBuildDirPath
    End Get
    Set(ByVal v_sBuildDirPath As String)
      m_sBuildDirPath = v_sBuildDirPath
    End Set
  End Property
  Public ReadOnly Property BuildDirPathAbs() As String
    Get
      Return MakeAbsPathIfPrjRelative(m_sBuildDirPath)
    End Get
  End Property
  Public ReadOnly Property LoadCmdList() As CList
    Get
      Return m_lstLoadCmd
    End Get
  End Property
  Public Property LoadDirPath() As String
    Get
      Return m_sLoadDirPath
    End Get
    Set(ByVal v_sLoadDirPath As String)
      m_sLoadDirPath = v_sLoadDirPath
    End Set
  End Property
  Public ReadOnly Property LoadDirPathAbs() As String
    Get
      Return MakeAbsPathIfPrjRelative(m_sLoadDirPath)
    End Get
  End Property
  Public ReadOnly Property GenMdlList() As CList
    Get
      Return m_lstGenMdl
    End Get
  End Property
  Public Property GenTaskPrcByMacro() As Boolean
    Get
      Return m_bGenTaskPrcByMacro
    End Get
    Set(ByVal v_bGenTaskByMacro As Boolean)
      m_bGenTaskPrcByMacro = v_bGenTaskByMacro
    End Set
  End Property
  Public Property MainFuncIsVoid() As Boolean
    Get
      Return m_bMainFuncIsVoid
    End Get
    Set(ByVal v_bNoArgs As Boolean)
      m_bMainFuncIsVoid = v_bNoArgs
    End Set
  End Property
  Public Property IsSharedPrj() As Boolean
    Get
      Return m_bIsSharedPrj
    End Get
    Set(ByVal v_bIsSharedPrj As Boolean)
      m_bIsSharedPrj = v_bIsSharedPrj
    End Set
  End Property
  Public Property SharedPrjPath() As String
    Get
      Return m_sSharedPrjPath
    End Get
    Set(ByVal v_sSharedPrjPath As String)
      m_sSharedPrjPath = v_sSharedPrjPath
    End Set
  End Property
  Public ReadOnly Property SharedPrjDir() As String
    Get
      ' The folder that holds the shared project file. SharedMdlDir and the checkout file path are
      ' both built from it.
      Return CFileIo.Inst().ParentDir(m_sSharedPrjPath)
    End Get
  End Property
  Public ReadOnly Property SharedMdlDir() As String
    Get
      Return SharedPrjDir + "\" + m_sMdlDirNm
    End Get
  End Property
  Public ReadOnly Property SharedCheckOutFilePath() As String
    Get
      Return SharedPrjDir + "/" + CHECKOUT_MGR_FILE
    End Get
  End Property
  Public Property LocalEditorNm() As String
    Get
      Return m_sLocalEditorNm
    End Get
    Set(ByVal v_sLocalEditorNm As String)
      m_sLocalEditorNm = v_sLocalEditorNm
    End Set
  End Property
  Public Property UpdateTime() As String
    Get
      Return m_sUpdateTime
    End Get
    Set(ByVal v_sUpdateTime As String)
      m_sUpdateTime = v_sUpdateTime
    End Set
  End Property
  Public Property MdlFileDefConfPath() As String
    Get
      Return m_sMdlFileDefConfPath
    End Get
    Set(ByVal v_sPath As String)
      m_sMdlFileDefConfPath = v_sPath
    End Set
  End Property
  Public ReadOnly Property LastGenErrList() As CComMdlViewInfoList
    Get
      Return m_lstGenErrList
    End Get
  End Property
  Public Property GenAppMain() As Boolean
    Get
      Return False
    End Get
    Set(ByVal v_bGenAppMain As Boolean)
    End Set
  End Property
#End Region
#Region "Method"
  Public Function MdlCtrl() As CCtlr
    Return m_oMdlCtrl
  End Function
  Public Sub ViewEditForm()
    ViewEditForm(FPrjInfo.EViewTab.DEF)
  End Sub
  ''' <summary>
  ''' Passes this instance to the form through ViewData, so the form shows and edits these settings.
  ''' The tab argument lets the command methods open the form on the build or load page.
  ''' </summary>
  Public Sub ViewEditForm(ByVal v_eViewTab As FPrjInfo.EViewTab)
    If IsNothing(m_frmPrjConf) = False Then
      m_frmPrjConf.Close()
    End If

    m_frmPrjConf = New FPrjInfo
    With m_frmPrjConf
      .MdiParent = CMainCtrl.MainFrm
      .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      .ViewTab = v_eViewTab
      .ViewData(Me)
    End With
  End Sub
  ''' <summary>
  ''' Compares the versions as strings, which matches numeric order only because both are six
  ''' digits. For example, "030005" against "040001" gives False and "040001" gives True. An empty
  ''' stored version gives False, which is the case before any LoadConf or when MDL_VERSION is
  ''' absent.
  ''' </summary>
  Public Function ChkMdlVersion(ByVal v_sChkVersion As String) As Boolean
    If (m_sMdlVersion.Length = 0) Then
      Return False
    ElseIf m_sMdlVersion < v_sChkVersion Then
      Return False
    End If
    Return True
  End Function
  Public Function IsLatestMdlVersion() As Boolean
    Return ChkMdlVersion("040001")
  End Function
  ''' <summary>
  ''' True only when the stored version is older than "040001" and CMainMdlConvert.ConverChk also
  ''' accepts this project.
  ''' </summary>
  Public Function NeedConvert() As Boolean
    If IsLatestMdlVersion() = True Then
      Return False
    ElseIf CMainMdlConvert.ConverChk(Me) = False Then
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' ChangePath must run first, because it sets m_sPrjNm and m_sPrjDirPath. GenFileNm copies the
  ''' first and GenDirPathAbs resolves against the second. The build and load folders copy the
  ''' relative "gen", so all three resolve to the same folder. Passing False for v_bListClear keeps
  ''' the include, build and load lists.
  ''' </summary>
  Public Sub ResetInfo(ByVal v_sPrjFilePath As String, ByVal v_bListClear As Boolean)
    ChangePath(v_sPrjFilePath) '必ず、プロジェクト作成時に呼ばれるメソッドであること。
    m_sGenDirPath = "gen"
    m_sGenFileNm = m_sPrjNm
    If v_bListClear Then
      m_lstIncFileNmList.Clear()
      m_lstBuildCmd.Clear()
      m_lstLoadCmd.Clear()
    End If
    m_sBuildDirPath = m_sGenDirPath
    m_sLoadDirPath = m_sGenDirPath
    m_bGenDocForFixPath = False
    m_sDocPath = ""
    m_bOutputMemoOfLogic = False
    m_iBuildDely = 0
    m_eGenTarget = CPrjInfo.EGenTarget.ALL_MODEL
    m_bNoPf = True
    With CFileIo.Inst
      ' A failure here only shows an error; the rest of the reset has already been applied.
      If .MakeDirIfNotExists(GenDirPathAbs()) = False Then
        CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_MAKE, CMainWordRes.Inst.GEN_SRC_OUT_FOLDER(), m_sGenDirPath, "")
      End If
    End With
  End Sub
  ''' <summary>
  ''' For example, "C:\w\p1" gives the name "p1" and the folder "C:\w\p1", and so does "C:\w\p1\p1"
  ''' followed by the project extension. The model folder name is reset to "mdl" each time. Folder
  ''' creation errors are shown, but execution goes on.
  ''' </summary>
  Public Sub ChangePath(ByVal v_sPrjFilePath As String)
    Dim sPath As String = v_sPrjFilePath
    With CFileIo.Inst
      Dim sFileNm As String = .GetFileNm(sPath)
      Dim sDirPath As String = .GetParentDirPath(sPath)
      ' A path not ending in the project extension is treated as the project folder. It is created
      ' if needed, and its last element becomes the project name. A path ending in it is the
      ' project file, whose name without the extension is the project name.
      If sFileNm.EndsWith("." + PRJ_FILE_EXT) = False Then
        If .MakeDirIfNotExists(sPath) = False Then
          CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_MAKE, CMainWordRes.Inst.PRJ_FOLDER(), sPath, "")
        End If
        sDirPath = sPath
      Else
        sFileNm = .GetFileNmWithoutExt(sPath)
      End If
      m_sPrjNm = sFileNm
      m_sPrjDirPath = sDirPath
      m_sPrjFileNm = sFileNm + "." + PRJ_FILE_EXT
      m_sMdlDirNm = "mdl"
      If .MakeDirIfNotExists(MdlDirPath()) = False Then
        CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_MAKE, CMainWordRes.Inst.MODEL_OUT_FOLDER(), MdlDirPath, "")
      End If
    End With
  End Sub
  ''' <summary>
  ''' With an empty list, no command runs: the method warns, opens the editor on the build tab and
  ''' returns False. Build output is captured (v_bHasWin False), so errors appear in the info list.
  ''' </summary>
  Public Function ExecBuildCmd() As Boolean
    If BuildCmdList.Count = 0 Then
      CMsgMgr.ViewWarn(CMainMsgRes.CMD_NONE, "", "", "")
      ViewEditForm(FPrjInfo.EViewTab.BLD_CMD)
      Return False
    End If
    Return pExecCmd(BuildCmdList, False, BuildDirPathAbs)
  End Function
  ''' <summary>
  ''' Load commands run with a window (v_bHasWin True), so pExecCmd shows no captured output and
  ''' reports only the failed command.
  ''' </summary>
  Public Function ExecLoadCmd() As Boolean
    If LoadCmdList.Count = 0 Then
      CMsgMgr.ViewWarn(CMainMsgRes.CMD_NONE, "", "", "")
      ViewEditForm(FPrjInfo.EViewTab.LOAD_CMD)
      Return False
    End If
    Return pExecCmd(LoadCmdList, True, LoadDirPathAbs)
  End Function
  ''' <summary>
  ''' Uses a new CFileIo so the project encoding applies only to this run. Each child of the
  ''' behavior root generates its own sources under the gen folder. The loop stops at the first root
  ''' that fails, and files already written by earlier roots stay on disk.
  ''' </summary>
  Public Function CodeGen() As Boolean
    CodeStruct.SimpleCode.CCtrl.IsJava = Me.IsJavaLike()

    Dim oFileIo As New CFileIo
    oFileIo.EncodingId = m_iEncodeId
    Dim sDirBase As String = GenDirPathAbs()
    oFileIo.MakeDirIfNotExists(sDirBase)
    For Each oRoot As CNode In MdlCtrl.BehaviorRoot.ChildNodes
      If oRoot.GenSrc(sDirBase, oFileIo) = False Then
        Return False
      End If
    Next
    Return True
  End Function

  ''' <summary>
  ''' Builds a full-generation description for the whole model with ALL_MODEL, whatever m_eGenTarget
  ''' holds.
  ''' </summary>
  Public Function CreateGenInfo() As CPrjGenMdl
    Dim oGenMdl As New CPrjGenMdl
    oGenMdl.IsGen = True
    oGenMdl.IsFull = True
    oGenMdl.MdlCtrl = MdlCtrl()
    oGenMdl.GenLang = GenLang()
    oGenMdl.EncodingId = Me.EncodingId
    oGenMdl.GenDirBasePath = GenDirPathAbs()
    oGenMdl.SetModelByMode(MdlCtrl(), CPrjInfo.EGenTarget.ALL_MODEL)
    Return oGenMdl
  End Function
  Public Function GenDoc(ByVal v_oXlsBook As CXls.CBook) As Boolean
  End Function


  Public Function AddGainerDefInfo() As Boolean
    Throw New Exception("–¢‘Î‰ž")
  End Function

  Public Function InitPrj() As Boolean
    m_oMdlCtrl.InitOprt()
  End Function

  Public Function LoadConf() As Boolean
    Return LoadConf(PrjFilePath)
  End Function
  ''' <summary>
  ''' When PRJ_NM is empty the method returns False, but MDL_VERSION has already been overwritten by
  ''' then.
  ''' </summary>
  Public Function LoadConf(ByVal v_sPath As String) As Boolean
    Dim info As New FileInfo(v_sPath)
    Dim oXml As New CXml
    'ユーザーがタグを編集してXML読み込みでエラーになる可能性があるため
    '戻り値をチェックする
    Dim xmlDitcAcs As NodeTree = oXml.LoadData(v_sPath)
    If IsNothing(xmlDitcAcs) = True Then
      Return False
    End If

    With xmlDitcAcs
      m_sMdlVersion = .GetChildVal("MDL_VERSION")
      m_sPrjNm = .GetChildVal("PRJ_NM")
      If m_sPrjNm.Length = 0 Then
        Return False
      End If
      m_sPrjDirPath = .GetChildVal("PRJ_DIR_PATH")
      m_sPrjFileNm = .GetChildVal("PRJ_FILE_NM")
      m_sMdlDirNm = .GetChildVal("MDL_DIR_NM")
      m_sGenDirPath = .GetChildVal("GEN_DIR_PATH")
      m_sGenFileNm = .GetChildVal("GEN_FILE_NM")
      ' Elements missing from older files get fixed defaults here rather than keeping the current
      ' values.
      If .ChildExists("GEN_DOC_FOR_FIX_PATH") Then
        m_bGenDocForFixPath = CBool(.GetChildVal("GEN_DOC_FOR_FIX_PATH"))
      Else
        m_bGenDocForFixPath = False
      End If
      m_sDocPath = .GetChildVal("DOC_PATH")
      If .ChildExists("BUILD_PLATFORM") Then
        ' Stored as the enum's integer. When the element is absent the language is C_LNG, not the
        ' field's JAVA default.
        m_eGenLang = CType(CInt(.GetChildVal("BUILD_PLATFORM")), CComEnumValue.EGenLang)
      Else
        m_eGenLang = CComEnumValue.EGenLang.C_LNG
      End If

      ' A one-character value is the digit form, for example "1" gives UNDER_TASK and "3" gives
      ' ALL_MODEL. A longer value is the name form that StoreConf writes, for example "PF_ONLY".
      ' An unknown name falls back to ALL_MODEL.
      If .ChildExists("GEN_TARGET") Then
        Dim sVal As String = .GetChildVal("GEN_TARGET")
        If sVal.Length = 1 Then
          m_bNoPf = False
          m_eGenTarget = CType(CInt(sVal), CPrjInfo.EGenTarget)
          If m_eGenTarget = CPrjInfo.EGenTarget.NO_PF Then
            m_eGenTarget = CPrjInfo.EGenTarget.ALL_MODEL
            m_bNoPf = True
          End If
        Else
          m_eGenTarget = CPrjInfo.EGenTarget.ALL_MODEL
          Select Case sVal
            Case CPrjInfo.EGenTarget.PF_ONLY.ToString
              m_eGenTarget = CPrjInfo.EGenTarget.PF_ONLY
            Case CPrjInfo.EGenTarget.UNDER_TASK.ToString
              m_eGenTarget = CPrjInfo.EGenTarget.UNDER_TASK
            Case CPrjInfo.EGenTarget.UNDER_LOGIC.ToString
              m_eGenTarget = CPrjInfo.EGenTarget.UNDER_LOGIC
            Case CPrjInfo.EGenTarget.USER_SPECIFIED.ToString
              m_eGenTarget = CPrjInfo.EGenTarget.USER_SPECIFIED
          End Select
        End If
      Else
        m_eGenTarget = CPrjInfo.EGenTarget.ALL_MODEL
      End If

      m_bAddIdleTask = CBool(.GetChildVal("ADD_IDLE_TASK"))
      m_bGenTypeDef = CBool(.GetChildVal("GEN_TYPE_DEF"))
      m_bUseS8U8 = CBool(.GetChildVal("USE_S8U8"))
      ' USE_DBL and ENC_ID are tested by the length of their value, so an element that is present
      ' but empty also gives the default.
      If .GetChildVal("USE_DBL").Length > 0 Then
        m_bUseDBL = CBool(.GetChildVal("USE_DBL"))
      Else
        m_bUseDBL = False
      End If
      If .ChildExists("USE_CHAR") Then
        m_bUseChar = CBool(.GetChildVal("USE_CHAR"))
      Else
        m_bUseChar = False
      End If
      If .GetChildVal("ENC_ID").Length > 0 Then
        m_iEncodeId = CInt(.GetChildVal("ENC_ID"))
      Else
        m_iEncodeId = 0
      End If
      If .ChildExists("NO_PF") Then
        m_bNoPf = CBool(.GetChildVal("NO_PF"))
      Else
        m_bNoPf = False
      End If
      If .ChildExists("OUTPUT_MEMO_OF_LOGIC") Then
        m_bOutputMemoOfLogic = CBool(.GetChildVal("OUTPUT_MEMO_OF_LOGIC"))
      End If

      If .ChildExists("BUILD_DELAY") Then
        m_iBuildDely = CInt(.GetChildVal("BUILD_DELAY"))
      End If

      ' Reading is delegated to CSubIntLvlRng. When the element is absent the current range is
      ' left as it is.
      If .ChildExists("INT_LVL_RNG_INFO") Then
        m_recIntLvlRng.GetInfoByNode(.GetChild("INT_LVL_RNG_INFO"))
      End If

      If .ChildExists("GEN_TASK_PRC_BY_MACRO") Then
        m_bGenTaskPrcByMacro = CBool(.GetChildVal("GEN_TASK_PRC_BY_MACRO"))
      Else
        m_bGenTaskPrcByMacro = False
      End If
      If .ChildExists("MAIN_FUNC_IS_VOID") Then
        m_bMainFuncIsVoid = CBool(.GetChildVal("MAIN_FUNC_IS_VOID"))
      Else
        ' An absent element gives True, although the field's own default is False.
        m_bMainFuncIsVoid = True
      End If

      ' The folder and file name follow where the file was actually read from. A project saved in
      ' "C:\old\p1" and opened from "D:\new\p1" gets "D:\new\p1", so relative gen, build and load
      ' paths resolve at the new place.
      If info.DirectoryName <> m_sPrjDirPath Then
        m_sPrjDirPath = info.DirectoryName
      End If
      If info.Name <> m_sPrjFileNm Then
        m_sPrjFileNm = info.Name
      End If
      ' Each list is cleared before it is filled, so reloading into the same instance does not
      ' append duplicates.
      m_lstIncFileNmList.Clear() : .GetStrListFromNodeAry("INC_LIST", m_lstIncFileNmList)
      m_sStartCode = .GetChildVal("START_CODE")
      m_lstBuildCmd.Clear() : .GetStrListFromNodeAry("BUILD_CMD_LIST", m_lstBuildCmd)
      ' An empty build or load folder falls back to the gen folder, as in ResetInfo.
      m_sBuildDirPath = .GetChildVal("BUILD_DIR_PATH") : If m_sBuildDirPath.Length = 0 Then m_sBuildDirPath = m_sGenDirPath
      m_lstLoadCmd.Clear() : .GetStrListFromNodeAry("LOAD_CMD_LIST", m_lstLoadCmd)
      m_sLoadDirPath = .GetChildVal("LOAD_DIR_PATH") : If m_sLoadDirPath.Length = 0 Then m_sLoadDirPath = m_sGenDirPath

      ' The four shared-project fields are read only when IS_SHARED_PRJ has a value; otherwise all
      ' of them are reset.
      If .GetChildVal("IS_SHARED_PRJ").Length > 0 Then
        m_bIsSharedPrj = CBool(.GetChildVal("IS_SHARED_PRJ"))
        m_sSharedPrjPath = .GetChildVal("SHARED_PRJ_PATH")
        m_sLocalEditorNm = .GetChildVal("LOCAL_EDITOR_NM")
        m_sUpdateTime = .GetChildVal("UPDATE_TIME")
      Else
        m_bIsSharedPrj = False
        m_sSharedPrjPath = ""
        m_sLocalEditorNm = ""
        m_sUpdateTime = ""
      End If
    End With
    Return True
  End Function
  Public Function Save() As Boolean
    If StorePrjAndMdl() = False Then
      Return False
    End If
    Return True
  End Function
  Public Function StoreConf() As Boolean
    If StoreConf(PrjFilePath) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CMainWordRes.Inst.PRJ_FILE, PrjFilePath, "")
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Writes MDL_VERSION as "040001", the value IsLatestMdlVersion checks, so a file saved here
  ''' reads back as current. GEN_TARGET is written by name, which LoadConf's multi-character branch
  ''' parses. USE_CHAR and BUILD_DELAY are left out at their defaults, and LoadConf treats absence
  ''' as False and as no change.
  ''' </summary>
  Public Function StoreConf(ByVal v_sPath As String) As Boolean
    Dim PrjDitcAcs As New CXml.NodeGroup("ND")
    With PrjDitcAcs
      .AddData("MDL_VERSION", "040001")
      .AddData("PRJ_NM", m_sPrjNm)
      .AddData("PRJ_DIR_PATH", m_sPrjDirPath)
      .AddData("PRJ_FILE_NM", m_sPrjFileNm)
      .AddData("MDL_DIR_NM", m_sMdlDirNm)
      .AddData("GEN_DIR_PATH", m_sGenDirPath)
      .AddData("GEN_FILE_NM", m_sGenFileNm)
      .AddData("BUILD_PLATFORM", CStr(CInt(m_eGenLang)))
      .AddData("GEN_TARGET", m_eGenTarget.ToString)
      .AddData("ADD_IDLE_TASK", CStr(m_bAddIdleTask))
      .AddData("GEN_TYPE_DEF", CStr(m_bGenTypeDef))
      .AddData("USE_S8U8", CStr(m_bUseS8U8))
      .AddData("USE_DBL", CStr(m_bUseDBL))
      If m_bUseChar = True Then
        .AddData("USE_CHAR", CStr(m_bUseChar))
      End If
      .AddData("ENC_ID", CStr(m_iEncodeId))

      m_recIntLvlRng.SetInfoToNode(.AddGroup("INT_LVL_RNG_INFO"))

      .AddData("GEN_TASK_PRC_BY_MACRO", CStr(m_bGenTaskPrcByMacro))
      .AddData("MAIN_FUNC_IS_VOID", CStr(m_bMainFuncIsVoid))
      .AddStrListAsNodeAry(m_lstIncFileNmList, "INC_LIST")
      .AddData("START_CODE", m_sStartCode)
      .AddStrListAsNodeAry(m_lstBuildCmd, "BUILD_CMD_LIST")
      .AddData("BUILD_DIR_PATH", m_sBuildDirPath)
      .AddStrListAsNodeAry(m_lstLoadCmd, "LOAD_CMD_LIST")
      .AddData("LOAD_DIR_PATH", m_sLoadDirPath)
      If m_iBuildDely > 0 Then
        .AddData("BUILD_DELAY", CStr(m_iBuildDely))
      End If
      .AddData("DOC_PATH", m_sDocPath)
      .AddData("GEN_DOC_FOR_FIX_PATH", CStr(m_bGenDocForFixPath))
      .AddData("OUTPUT_MEMO_OF_LOGIC", CStr(m_bOutputMemoOfLogic))
      .AddData("IS_SHARED_PRJ", CStr(m_bIsSharedPrj))
      .AddData("SHARED_PRJ_PATH", m_sSharedPrjPath)
      .AddData("LOCAL_EDITOR_NM", m_sLocalEditorNm)
      .AddData("UPDATE_TIME", m_sUpdateTime)
      ' GEN_MDL is read by LoadMdlAndGenMdl, whose CPrjGenMdl.LoadFromXml is unsupported, so the
      ' list it fills stays empty and is not written.
      .AddData("NO_PF", CStr(m_bNoPf))
    End With
    Dim ditc As New CXml
    ditc.RootNode = PrjDitcAcs
    ' The result of writing the XML file is the method's result.
    Return ditc.StoreDataAs(v_sPath)
  End Function
  ''' <summary>
  ''' The configuration is written first. If that fails, the model is not written and only one error
  ''' is shown.
  ''' </summary>
  Public Overridable Function StorePrjAndMdl() As Boolean
    If StoreConf(PrjFilePath) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CMainWordRes.Inst.PRJ_FILE, PrjFilePath, "")
      Return False
    ElseIf StoreMdl() = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CWordRes.Inst.MODEL_DATA, MdlDirPath, "")
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Copies the project to another folder: the configuration goes there under v_sFileNm and the
  ''' model into a subfolder named by m_sMdlDirNm. PRJ_DIR_PATH in the copy still names the current
  ''' folder, but LoadConf replaces it with the folder the file is read from.
  ''' </summary>
  Public Function StorePrjAndMdl(ByVal v_sDir As String, ByVal v_sFileNm As String) As Boolean
    If CFileIo.Inst.MakeDirIfNotExists(v_sDir) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_MAKE, CMainWordRes.Inst.PRJ_FOLDER(), v_sDir, "")
      Return False
    ElseIf StoreConf(v_sDir + "\" + v_sFileNm) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CMainWordRes.Inst.PRJ_FILE, v_sDir, "")
      Return False
    End If
    Dim sMdlDir As String = v_sDir + "\" + m_sMdlDirNm
    If StoreMdl(sMdlDir) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CWordRes.Inst.MODEL_DATA, v_sDir, "")
      Return False
    End If
    Return True
  End Function
  Public Sub LoadMdl()
    LoadMdl(MdlDirPath)
  End Sub
  ''' <summary>
  ''' Reads the project file a second time, only for GEN_MDL. If the file cannot be read or has no
  ''' GEN_MDL element, the method returns without touching m_lstGenMdl. Each child must be a
  ''' NodeGroup for the cast to work.
  ''' </summary>
  Public Sub LoadMdlAndGenMdl()
    LoadMdl()
    '実体化モデル読み込み
    Dim sPath As String = PrjFilePath
    Dim sfile As New IO.FileInfo(sPath)
    Dim ditc As NodeTree = (New CXml).LoadData(sPath)
    If IsNothing(ditc) = True Then
      Return
    End If
    Dim ditcRoot As NodeTree = ditc.GetChild("GEN_MDL")
    If IsNothing(ditcRoot) Then
      Return
    End If
    m_lstGenMdl.Clear()
    With ditcRoot.ChildNodes
      For i As Integer = 0 To .Count - 1
        Dim ditc2 As CXml.NodeGroup = CType(.Item(i), CXml.NodeGroup)
        Dim recGenInfo As New CPrjGenMdl
        recGenInfo.LoadFromXml(ditc2, m_oMdlCtrl)
        m_lstGenMdl.Add(recGenInfo)
      Next
    End With
  End Sub
  ''' <summary>
  ''' The model is cleared before loading, so elements of a previously loaded model are not merged
  ''' into the new one.
  ''' </summary>
  Public Sub LoadMdl(ByVal v_sMdlPath As String)
    m_oMdlCtrl.ClearMdl()
    m_oMdlCtrl.LoadModel(v_sMdlPath)
  End Sub
  Public Function StoreMdl() As Boolean
    Return StoreMdl(MdlDirPath)
  End Function
  ''' <summary>
  ''' An empty path means the project's own model folder. Update flags are cleared after the write,
  ''' so the controller treats the stored state as saved.
  ''' </summary>
  Public Function StoreMdl(ByVal v_sMdlPath As String) As Boolean
    Dim sMdlDirPath As String = v_sMdlPath
    If sMdlDirPath.Length = 0 Then
      sMdlDirPath = MdlDirPath
    End If
    CFileIo.Inst.MakeDirIfNotExists(sMdlDirPath)
    m_oMdlCtrl.StoreToXmlFile(sMdlDirPath)
    m_oMdlCtrl.ClearUpdateFlg()
    Return True
  End Function
  ''' <summary>
  ''' Picks the Japanese resource when the application language is JPN and the English variant
  ''' otherwise. It returns False only when the text cannot be parsed, and otherwise loads the value
  ''' groups into the behavior root's effector.
  ''' </summary>
  Public Function LoadDefMdl() As Boolean
    Dim sMdl As String = ""

    If CMainCtrl.AppLang = CComResBase.ELang.JPN Then
      sMdl = My.Resources.ResDefMdl.IoCnstDef
    Else
      sMdl = My.Resources.ResDefMdl.IoCnstDef_en
    End If

    Dim ditc As CXml.NodeTree = CXml.LoadFromString(sMdl)
    If ditc Is Nothing Then
      Return False
    Else
      Me.m_oMdlCtrl.BehaviorRoot.Effector.LoadValGrpList(ditc)
    End If
    Return True
  End Function
  Public Sub ReviewPfLinkForm()
  End Sub
  Public Sub ClosePfLinkForm()
  End Sub
  Public Sub InitSharedEditingFile()
  End Sub
  Public Sub BeginUpdateOprt()
  End Sub
  Public Function ChkRecCanBeModified(ByVal v_recTarget As CNode) As CNode.ESharedElmState
  End Function
  Public Function ChkRecCanBeModifiedWithRelated(ByVal v_recTarget As CNode, ByVal v_recModInfo As CNode) As Boolean
    Return True
  End Function
  Public Function ChkRecCanBeDeleted(ByVal v_recTarget As CNode) As Boolean
    Return True
  End Function
  Public Sub ElmUpdated(ByVal v_recData As CNode)
  End Sub
  Public Sub EndUpdateOprt()
  End Sub
  ''' <summary>
  ''' Returns True at the first field that differs. The other instance's private fields can be read
  ''' because it is the same class. Lists are compared item by item as strings.
  ''' </summary>
  Public Function ChkDiff(ByVal v_recPrjConf As CPrjInfo) As Boolean
    With v_recPrjConf
      If m_sPrjNm <> .m_sPrjNm Then
        Return True
      ElseIf m_sGenDirPath <> .m_sGenDirPath Then
        Return True
      ElseIf m_sGenFileNm <> .m_sGenFileNm Then
        Return True
      ElseIf m_eGenLang <> .m_eGenLang Then
        Return True
      ElseIf m_eGenTarget <> .m_eGenTarget Then
        Return True
      ElseIf m_bAddIdleTask <> .m_bAddIdleTask Then
        Return True
      ElseIf m_bGenTypeDef <> .m_bGenTypeDef Then
        Return True
      ElseIf m_bUseS8U8 <> .m_bUseS8U8 Then
        Return True
      ElseIf m_bUseDBL <> .m_bUseDBL Then
        Return True
      ElseIf m_bUseChar <> .m_bUseChar Then
        Return True
      ElseIf m_iEncodeId <> .m_iEncodeId Then
        Return True
      ElseIf m_bGenTaskPrcByMacro <> .m_bGenTaskPrcByMacro Then
        Return True
      ElseIf m_bMainFuncIsVoid <> .m_bMainFuncIsVoid Then
        Return True
      ElseIf m_lstIncFileNmList.ChkEqualAsStr(.m_lstIncFileNmList) = False Then
        Return True
      ElseIf m_sStartCode <> .m_sStartCode Then
        Return True
      ElseIf m_lstBuildCmd.ChkEqualAsStr(.m_lstBuildCmd) = False Then
        Return True
      ElseIf m_sBuildDirPath <> .m_sBuildDirPath Then
        Return True
      ElseIf m_lstLoadCmd.ChkEqualAsStr(.m_lstLoadCmd) = False Then
        Return True
      ElseIf m_sLoadDirPath <> .m_sLoadDirPath Then
        Return True
      ElseIf m_iBuildDely <> .m_iBuildDely Then
        Return True
      ElseIf m_bNoPf <> .m_bNoPf Then
        Return True
      Else
        Return False
      End If
    End With
  End Function
  ''' <summary>
  ''' Each project owns its own controller, and the back link lets the controller reach these
  ''' settings.
  ''' </summary>
  Public Sub New()
    m_oMdlCtrl = New CCtlr
    m_oMdlCtrl.MyPrj = Me
  End Sub
  ''' <summary>
  ''' A path is treated as absolute only when it contains a colon. "gen" becomes "C:\w\p1\gen",
  ''' while "D:\out" is returned unchanged.
  ''' </summary>
  Public Function MakeAbsPathIfPrjRelative(ByVal v_sPath As String) As String
    If v_sPath.IndexOf(":") < 0 Then
      Return m_sPrjDirPath + "\" + v_sPath
    End If
    Return v_sPath
  End Function
  ''' <summary>
  ''' On a rename, the file at the application's last project path is deleted before the
  ''' configuration is written under the current path. Listeners are notified after the write.
  ''' </summary>
  Public Sub UpdatePrj(ByVal v_bPrjRenamed As Boolean)
    If v_bPrjRenamed Then
      '旧名称のファイルをDELする
      CFileIo.Inst.DelFileWithChk(CMainCtrl.AppConfInfo.LastPrjPath)
    End If
    StoreConf()
    CMainCtrl.NotifyPrjConfUpdated(Me)
  End Sub
  ''' <summary>
  ''' Every command gets its tokens replaced and all of them run in v_sWorkingDir. Without a window,
  ''' any stderr line is shown and gives False even when the commands succeeded. Stdout is shown
  ''' only when execution failed. Otherwise a failure ends in a warning naming the failed command.
  ''' </summary>
  Private Function pExecCmd(ByVal v_lstCmdList As CList, ByVal v_bHasWin As Boolean, ByVal v_sWorkingDir As String) As Boolean
    CMainCtrl.ClearMdlInfoListForm()
    Dim lstCmd As New CList
    With v_lstCmdList
      For i As Integer = 0 To .Count - 1
        Dim sCmd As String = CStr(.Item(i))
        sCmd = Me.pExchangeCmd(sCmd)
        lstCmd.Add(sCmd)
      Next
    End With
    Dim cCmd As New CCmdOprt
    Dim bRes As Boolean = cCmd.ExecCmd(lstCmd, v_sWorkingDir, v_bHasWin)

    CMainCtrl.MainFrm.ShowFront()
    '失敗時、ログをメッセージに出力
    If v_bHasWin = False Then
      If cCmd.StdErrList.Count > 0 Then
        CMainCtrl.ViewMdlInfoListForm(cCmd.StdErrList, FComListView.EViewMode.MSG, "")
        Return False
      ElseIf cCmd.StdOutList.Count > 0 Then
        If bRes = False Then
          CMainCtrl.ViewMdlInfoListForm(cCmd.StdOutList, FComListView.EViewMode.MSG, "")
          Return False
        End If
      End If
    End If
    If bRes = False Then
      CMsgMgr.ViewWarn(CMainMsgRes.CMD_FAILED, cCmd.FailedCmd, "", "")
      Return False
    End If
    Return True
  End Function

  Private Function pExchangeCmd(ByVal v_sCommand As String) As String
    Dim sCmd As String = v_sCommand
    Dim sDirBase As String = GenDirPathAbs() + "\"
    ' The $src$ token becomes the absolute gen folder plus GenFileNm, with no extension added. For
    ' example, "C:\w\p1\gen" and "p1" give "C:\w\p1\gen\p1". Replace is case-sensitive and
    ' substitutes every occurrence. The command gets the separator of the system it runs on
    ' ("/w/p1/gen/p1" under Mono on Linux, where a backslash is no separator).
    If sCmd.IndexOf("$src$") >= 0 Then
      sCmd = sCmd.Replace("$src$", (sDirBase + GenFileNm).Replace("\"c, IO.Path.DirectorySeparatorChar))
    End If
    ' For example, with the project "p1", "make $prj$" becomes "make p1".
    If sCmd.IndexOf("$prj$") >= 0 Then
      sCmd = sCmd.Replace("$prj$", PrjNm)
    End If
    Return sCmd
  End Function
  ''' <summary>
  ''' Writes the given XML to the shared checkout file. On failure it shows an error and returns
  ''' False.
  ''' </summary>
  Private Function pStoreSharedCheckoutFile(ByVal xmlAcs As CXml) As Boolean
    If xmlAcs.StoreDataAs(SharedCheckOutFilePath) = False Then
      CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CMainWordRes.Inst.SHARED_PRJ_MGR_FILE, SharedCheckOutFilePath, "")
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Writes the changed parts of the model into v_sMdlPath and the whole model into its __tmp
  ''' subfolder, then compares the two. The temporary folder is deleted only when ChkStoredModelDiff
  ''' returns True; otherwise it stays and the next call writes into it again. The comparison result
  ''' is returned.
  ''' </summary>
  Private Function pChkStoreDiff(ByVal v_sMdlPath As String) As Boolean
    '-- 書き込み --
    Dim sMdlDirTemp As String = v_sMdlPath + "/__tmp"
    With CFileIo.Inst
      '一旦消すやり方だと削除がうまく行かない（OS的に消したというフラグが立つだけなのか？）ことが あり、
      '同じディレクトリに２度書き込むとすでに存在していることを理由に既存の方を上書きしようとする
      '(中に残っているファイルは上書かれないためMergeされてしまう)。それを避けるため。
      'とはいえ、一旦消して掃除する方がよいのであれば留意すべき問題。ただ、編集中に読み込み・書き
      'ともに時間をかけたくはない。
      If .DirExists(sMdlDirTemp) = False Then
        .MakeDir(sMdlDirTemp)
      End If
    End With
    m_oMdlCtrl.StoreUpdatedMdlToXmlFile(v_sMdlPath)
    m_oMdlCtrl.StoreToXmlFile(sMdlDirTemp)

    '-- チェック --
    If m_oMdlCtrl.ChkStoredModelDiff(v_sMdlPath, sMdlDirTemp) Then
      CFileIo.Inst.DelDir(sMdlDirTemp)

      Return True
    End If
    Return False
  End Function
#End Region
#Region "メッセージの表示"
  ''' <summary>
  ''' Shared by all projects. It must hold the extension before ChangePath or the PrjNm setter runs,
  ''' because both append it after a dot.
  ''' </summary>
  Public Shared PRJ_FILE_EXT As String = ""
#End Region
End Class
