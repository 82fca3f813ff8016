' Holds the settings for one generation target: its ID, output path, flags that switch parts of
' generation on or off, and collections of model elements. The elements are chosen either directly
' by model (MODEL) or by feature unit (FEATURE). SelectKind decides which set of collections is
' active: StoreToXml writes only that set, and ExchangeInfo converts one set into the other,
' reading the old lists before it clears them. The nested CSubInfo gathers processes, data items
' sorted by data kind, and flows, and it builds CTaskCopyDt records that describe data copied
' between tasks. Clear, ClearByMdlList and ClearByFeatureList reset lists and flags in groups and
' leave the identity settings alone.
Option Strict On
Option Explicit On

Imports Models.Mdl
Imports Util
Imports Models.Mdl.Worker
Imports Models.Mdl.Tmg.Tsk
Imports Models.Mdl.Worker.Dt
Imports Models.Mdl.Behavior

''' <summary>
''' 生成対象情報
''' </summary>
''' <remarks>
''' </remarks>
Public Class CPrjGenMdl

    '===============================================================================
    '
    '   機　能： コンストラクタ
    '
    '===============================================================================
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Chooses which collections describe the target: MODEL uses the logic, task, module and PF
    ''' lists, and FEATURE uses FeatureList. StoreToXml writes the kind as its integer value.
    ''' </summary>
    Public Enum ESelectKind As Integer
        MODEL = 0
        ''' <summary>
        ''' Has no explicit value, so it is 1, one more than MODEL; StoreToXml therefore writes "1"
        ''' for this kind.
        ''' </summary>
        FEATURE
    End Enum

#Region "メンバフィールド"

    ''' <summary>ID</summary>
    Private m_sId As String = ""

    ''' <summary>生成先</summary>
    Private m_sGenFilePath As String = ""

    ''' <summary>生成対象とするかどうか[True:生成対象, False:生成対象外]</summary>
    Private m_bIsGen As Boolean = False

    ''' <summary>フルモデルか？[True:フルモデル, False:フルではない]</summary>
    Private m_bIsFull As Boolean = False

    ''' <summary>文字コード</summary>
    Private m_iEncodeId As Integer = 0

    ''' <summary>モデル登録方法</summary>
    Private m_eSelectKind As ESelectKind = ESelectKind.MODEL

    ''' <summary>挙動情報開始ノード</summary>
    Private m_elmBehaviorNode As CNode

    ''' <summary>生成時の基本相対パス</summary>
    Private m_sGenDirBasePath As String = ""

    ''' <summary>生成言語</summary>
    Private m_eGenLang As CComEnumValue.EGenLang

    ''' <summary>制御クラス</summary>
    Protected m_oMdlCtrl As CCtlr

    ''' <summary>機能振り分け</summary>
    Private m_acsLogic As New CBehaviorList

    ''' <summary>データ線・変数生成する</summary>
    Private m_bDtAndVal As Boolean = False

    ''' <summary>機能モジュール</summary>
    Private m_acsFeModule As New CNodeList

    ''' <summary>タスクメイン</summary>
    Private m_acsTask As New CWorkerGroupList

    ''' <summary>フレームワーク生成する</summary>
    Private m_bPfMain As Boolean = False

    ''' <summary>PF:I/Fポート</summary>
    Private m_acsPfPort As New CNodeList

    ''' <summary>PF:タイマ</summary>
    Private m_acsPfTmr As New CNodeList

    ''' <summary>PF:割込み</summary>
    Private m_acsPfInt As New CNodeList

    ''' <summary>PF:関連モジュール</summary>
    Private m_acsPfModule As New CNodeList

    '機能指定

    ''' <summary>機能単位</summary>
    Private m_acsFeature As New CFieldList

    ''' <summary>タスクを生成する</summary>
    Private m_bGenTask As Boolean = False

    ''' <summary>レイヤを生成する</summary>
    Private m_bGenPf As Boolean = False

    ''' <summary>Framework生成する</summary>
    Private m_bFramework As Boolean = False

    '#-----------------------------------------------------------------------
    '#   機能: サブ情報
    '#-----------------------------------------------------------------------
    Private m_oSubInfo As New CSubInfo

#End Region

#Region "プロパティ"


    '=========================================================
    '   機能：サブ情報
    '=========================================================
    Public ReadOnly Property SubInfo() As CSubInfo
        Get
            ' Returns the same CSubInfo instance for the object's whole life. Clear empties its
            ' contents through Init rather than replacing it, so references held by callers stay
            ' valid.
            SubInfo = m_oSubInfo
        End Get
    End Property

    '=========================================================
    '   機能：モデル登録方法
    '=========================================================
    Public Property SelectKind() As ESelectKind
        Get
            ' Reports the current kind, which also decides which lists StoreToXml writes.
            SelectKind = m_eSelectKind
        End Get
        Set(ByVal Value As ESelectKind)
            ' Storing a new kind converts nothing. ExchangeInfo is the method that moves data
            ' between the two sets of lists, and it compares its argument against this stored
            ' value.
            m_eSelectKind = Value
        End Set
    End Property

    '=========================================================
    '   機能：ID
    '=========================================================
    Public Property Id() As String
        Get
            ' Used by MakeFuncNm as a prefix for function names unless it is empty or "Default".
            Id = m_sId
        End Get
        Set(ByVal Value As String)
            m_sId = Value
        End Set
    End Property

    '=========================================================
    '   機能：生成物の作成先
    '=========================================================
    Public Property GenFilePath() As String
        Get
            ' Written to XML as GEN_PATH; SetAsDefault resets it to an empty string.
            GenFilePath = m_sGenFilePath
        End Get
        Set(ByVal Value As String)
            m_sGenFilePath = Value
        End Set
    End Property

    '=========================================================
    '   機能：生成時の基本相対パス
    '=========================================================
    Public Property GenDirBasePath() As String
        Get
            ' Not written by StoreToXml and not reset by any Clear method, so it keeps whatever a
            ' caller set.
            GenDirBasePath = m_sGenDirBasePath
        End Get
        Set(ByVal Value As String)
            m_sGenDirBasePath = Value
        End Set
    End Property

    '=========================================================
    '   機能：生成言語
    '=========================================================
    Public Property GenLang() As CComEnumValue.EGenLang
        Get
            ' Like GenDirBasePath, it is not part of StoreToXml's output and it survives Clear.
            GenLang = m_eGenLang
        End Get
        Set(ByVal Value As CComEnumValue.EGenLang)
            m_eGenLang = Value
        End Set
    End Property

    '=========================================================
    '   機能：文字コード
    '=========================================================
    Public Property EncodingId() As Integer
        Get
            ' Kept as a plain integer with no range check here. It starts at 0 and is not written
            ' by StoreToXml.
            EncodingId = m_iEncodeId
        End Get
        Set(ByVal Value As Integer)
            m_iEncodeId = Value
        End Set
    End Property

    '=========================================================
    '   機能：分割元となった制御クラス
    '=========================================================
    Public Property MdlCtrl() As CCtlr
        Get
            ' SetModelByMode reads BehaviorRoot from the controller it is given but does not store
            ' that controller here, so this value is only what a caller assigns.
            MdlCtrl = m_oMdlCtrl
        End Get
        Set(ByVal Value As CCtlr)
            m_oMdlCtrl = Value
        End Set
    End Property

    '=========================================================
    '   機能：生成対象情報
    '=========================================================
    Public Property IsGen() As Boolean
        Get
            ' Written as IS_GEN. SetAsDefault turns it on, and none of the Clear methods touch it.
            IsGen = m_bIsGen
        End Get
        Set(ByVal Value As Boolean)
            m_bIsGen = Value
        End Set
    End Property

    '=========================================================
    '   機能：フルモデルか
    '=========================================================
    Public Property IsFull() As Boolean
        Get
            ' When True, ExchangeInfo returns at once without converting or clearing any list.
            IsFull = m_bIsFull
        End Get
        Set(ByVal Value As Boolean)
            m_bIsFull = Value
        End Set
    End Property

    '=========================================================
    '   機能：データ線・変数生成する
    '=========================================================
    Public Property DtAndVal() As Boolean
        Get
            ' Belongs to the MODEL set: StoreToXml writes it only in MODEL mode, and
            ' ClearByMdlList resets it to False.
            DtAndVal = m_bDtAndVal
        End Get
        Set(ByVal Value As Boolean)
            m_bDtAndVal = Value
        End Set
    End Property

    '=========================================================
    '   機能：フレームワーク生成する
    '=========================================================
    Public Property PfMain() As Boolean
        Get
            ' Also part of the MODEL set. When True, pChkPf reports that PF generation is needed
            ' even if every PF list is empty.
            PfMain = m_bPfMain
        End Get
        Set(ByVal Value As Boolean)
            m_bPfMain = Value
        End Set
    End Property

    '=========================================================
    '   機能：挙動情報開始ノード
    '=========================================================
    Public ReadOnly Property BehaviorRoot() As CNode
        Get
            ' Read-only; it stays Nothing until SetModelByMode copies the controller's behavior
            ' root.
            BehaviorRoot = m_elmBehaviorNode
        End Get
    End Property

    '=========================================================
    '   機能：機能振り分け
    '=========================================================
    Public ReadOnly Property LogicList() As CBehaviorList
        Get
            ' Returns the live list, so callers fill it directly. pExchangeLogicToDfd walks it to
            ' find feature units, and ClearByMdlList empties it.
            LogicList = m_acsLogic
        End Get
    End Property

    '=========================================================
    '   機能：機能モジュール
    '=========================================================
    Public ReadOnly Property FeModuleList() As CNodeList
        Get
            ' Live list of the MODEL set, written as FE_MODULE and emptied by ClearByMdlList.
            FeModuleList = m_acsFeModule
        End Get
    End Property

    '=========================================================
    '   機能：タスクメイン
    '=========================================================
    Public ReadOnly Property TaskList() As CWorkerGroupList
        Get
            ' Its count decides GenTask when ExchangeInfo switches to FEATURE; pExchangeDfdToTask
            ' adds tasks to it.
            TaskList = m_acsTask
        End Get
    End Property

    '=========================================================
    '   機能：PF:I/Fポート
    '=========================================================
    Public ReadOnly Property PfPortList() As CNodeList
        Get
            ' Any entry here makes pChkPf return True.
            PfPortList = m_acsPfPort
        End Get
    End Property

    '=========================================================
    '   機能：PF:タイマ
    '=========================================================
    Public ReadOnly Property PfTmrList() As CNodeList
        Get
            ' Like the other PF lists, a non-empty timer list makes pChkPf return True.
            PfTmrList = m_acsPfTmr
        End Get
    End Property

    '=========================================================
    '   機能：PF:割込み
    '=========================================================
    Public ReadOnly Property PfIntList() As CNodeList
        Get
            ' A non-empty interrupt list also makes pChkPf return True.
            PfIntList = m_acsPfInt
        End Get
    End Property

    '=========================================================
    '   機能：PF:関連モジュール
    '=========================================================
    Public ReadOnly Property PfModuleList() As CNodeList
        Get
            ' Last list checked by pChkPf; ClearByMdlList empties it together with the other PF
            ' lists.
            PfModuleList = m_acsPfModule
        End Get
    End Property

    '=========================================================
    '   機能：機能単位
    '=========================================================
    Public ReadOnly Property FeatureList() As CFieldList
        Get
            ' The only list of the FEATURE set. pExchangeLogicToDfd fills it, and
            ' ClearByFeatureList empties it.
            FeatureList = m_acsFeature
        End Get
    End Property

    '=========================================================
    '   機能：タスク生成する
    '=========================================================
    Public Property GenTask() As Boolean
        Get
            ' Part of the FEATURE set: it is written only in FEATURE mode, set by ExchangeInfo
            ' from whether TaskList held any task, and reset by ClearByFeatureList.
            GenTask = m_bGenTask
        End Get
        Set(ByVal Value As Boolean)
            m_bGenTask = Value
        End Set
    End Property

    '=========================================================
    '   機能：レイヤ生成する
    '=========================================================
    Public Property GenPf() As Boolean
        Get
            ' Written in both modes. ClearByFeatureList and SetModelByMode set it to False, Clear
            ' sets it back to True, and ExchangeInfo derives it from pChkPf.
            GenPf = m_bGenPf
        End Get
        Set(ByVal Value As Boolean)
            m_bGenPf = Value
        End Set
    End Property

    '=========================================================
    '   機能：Framework生成する
    '=========================================================
    Public Property Framework() As Boolean
        Get
            ' Written in both modes; Clear and SetModelByMode reset it to False.
            Framework = m_bFramework
        End Get
        Set(ByVal Value As Boolean)
            m_bFramework = Value
        End Set
    End Property

#End Region

#Region "機能追加"

    '=========================================================
    '   機能：デフォルト値
    '=========================================================
    Public Sub SetAsDefault()
        ' "Default" is the one non-empty Id that MakeFuncNm treats like an empty one, so a default
        ' target adds no prefix to function names. Only identity and flags are set here; the lists
        ' keep their contents.
        Id = "Default"
        GenFilePath = ""
        SelectKind = ESelectKind.MODEL

        ' Turns on every generation flag of both the MODEL and FEATURE sets, so whichever kind is
        ' chosen later starts fully enabled.
        IsGen = True
        IsFull = True
        DtAndVal = True
        PfMain = True
        GenTask = True
        GenPf = True
        Framework = True
    End Sub

    '=========================================================
    '   機能：モデル情報、機能情報 をクリア
    '=========================================================
    Public Sub Clear()

        ' Both list groups are cleared first. ClearByFeatureList sets GenPf to False, so the
        ' assignment below must come after it to leave GenPf True.
        ClearByMdlList()
        ClearByFeatureList()

        GenPf = True

        ' Framework ends False, the opposite of GenPf, and SubInfo is emptied. Id, paths,
        ' SelectKind, IsGen and IsFull are not touched.
        m_bFramework = False
        SubInfo.Init()
    End Sub

    '=========================================================
    '   機能：モデル情報クリア
    '=========================================================
    Public Sub ClearByMdlList()
        ' Resets everything in the MODEL set: both of its flags become False and all seven of its
        ' lists are emptied through ClearRec. FeatureList, GenTask and GenPf are left alone.
        m_bDtAndVal = False

        m_acsLogic.ClearRec()
        m_acsTask.ClearRec()
        m_acsFeModule.ClearRec()


        m_bPfMain = False

        m_acsPfPort.ClearRec()
        m_acsPfTmr.ClearRec()
        m_acsPfInt.ClearRec()
        m_acsPfModule.ClearRec()
    End Sub

    '=========================================================
    '   機能：機能情報クリア
    '=========================================================
    Public Sub ClearByFeatureList()

        ' Empties the FEATURE set and turns off GenTask and GenPf. A caller such as Clear that
        ' wants GenPf on must set it afterwards.
        m_acsFeature.ClearRec()

        m_bGenTask = False
        m_bGenPf = False
    End Sub

    '=========================================================
    '   機能：関数名作成
    '=========================================================
    Public Function MakeFuncNm(ByVal v_sDefNm As String) As String

        ' Starts from the default name, so an empty or "Default" Id returns it unchanged.
        MakeFuncNm = v_sDefNm
        ' Example: Id "Motor" with "Init" gives "MotorInit", while Id "Default" or "" gives
        ' "Init". Id is read through Length, so it must not be Nothing.
        If Id.Length > 0 AndAlso Id <> "Default" Then
            MakeFuncNm = Id & v_sDefNm
        End If
    End Function

    '=========================================================
    '   機能：モデル情報取得
    '=========================================================
    Public Sub SetModelByMode(ByVal v_oMdlCtrl As CCtlr, ByVal v_eGenTarget As CPrjInfo.EGenTarget)

        ' Only the behavior root is taken from the controller; the target argument is not read in
        ' this body.
        m_elmBehaviorNode = v_oMdlCtrl.BehaviorRoot


        ' Taking model data turns off PF and framework generation; the other flags keep their
        ' values.
        m_bGenPf = False
        m_bFramework = False
    End Sub

    '=========================================================
    '   機能：選択方法情報交換
    '=========================================================
    Public Sub ExchangeInfo(ByVal v_eSelectKind As ESelectKind, ByVal v_oMdlCtrl As CCtlr)
        ' Nothing is done when the requested kind equals the stored one or when the target is a
        ' full model. This method does not change the stored SelectKind.
        If v_eSelectKind = m_eSelectKind OrElse m_bIsFull = True Then
            Exit Sub
        End If

        Select Case v_eSelectKind
            Case ESelectKind.MODEL
                '機能指定からモデル選択へ
                '　モデル選択機能をクリアする
                ClearByMdlList()

                '　機能指定のデータからモデル選択を行う
                pSetMdlInfoByFetureInfo(Me, v_oMdlCtrl)

                ' The feature data is cleared last, after it has been used to build the model
                ' lists.
                ClearByFeatureList()

            Case ESelectKind.FEATURE
                'モデル選択から機能指定へ
                '　機能指定機能をクリアする
                ClearByFeatureList()

                '　モデル選択のデータから機能指定を行う

                '　論理　-> [処理概要]
                pExchangeLogicToDfd()

                ' TaskList is part of the MODEL set, so its count must be read here, before
                ' ClearByMdlList empties it. For example, two tasks give GenTask True and none
                ' give False.
                If Me.TaskList.Count > 0 Then
                    m_bGenTask = True
                Else
                    m_bGenTask = False
                End If

                ' pChkPf reads PfMain and the PF lists, which the following ClearByMdlList resets,
                ' so this call has to come before the clear.
                m_bGenPf = pChkPf()

                '　モデル選択データをクリアする
                ClearByMdlList()

        End Select
    End Sub

    '=========================================================
    '   機能：XMLノードから情報ロード
    '=========================================================
    Public Sub LoadFromXml(ByVal v_ndNode As CXml.NodeGroup _
                         , ByVal v_oMdlCtrl As CCtlr)

        ' Reads the identity part under the element names StoreToXml writes: ID, GEN_PATH, IS_GEN
        ' and IS_FULL.
        With v_ndNode
            m_sId = .GetChildVal("ID")
            m_sGenFilePath = .GetChildVal("GEN_PATH")
            m_bIsGen = .GetChildValAsBool("IS_GEN")
            m_bIsFull = .GetChildValAsBool("IS_FULL")

            ' SELECT_KEND is optional; when it is absent, the kind already held stays in place.
            If .ChildExists("SELECT_KEND") Then
                ' The stored text is the enum's integer, so "0" converts to MODEL and "1" to
                ' FEATURE. Text that is not a number makes CType throw InvalidCastException.
                m_eSelectKind = CType(.GetChildVal("SELECT_KEND"), ESelectKind)
            End If
        End With

        Throw New Exception("未対応")
    End Sub

    '=========================================================
    '   機能：XMLノードに情報ストア
    '=========================================================
    Public Sub StoreToXml(ByVal v_ndNode As CXml.NodeGroup)

        ' The common identity values are written first, whatever the kind. Flags become the text
        ' that CStr gives a Boolean, "True" or "False".
        With v_ndNode
            .AddData("ID", m_sId)
            .AddData("GEN_PATH", m_sGenFilePath)
            .AddData("IS_GEN", CStr(m_bIsGen))
            .AddData("IS_FULL", CStr(m_bIsFull))
            ' The kind is written as its integer text, "0" or "1", which LoadFromXml turns back
            ' into the enum with CType.
            .AddData("SELECT_KEND", CStr(CInt(m_eSelectKind)))

            ' Only the collections of the active kind are written, so the inactive set is not
            ' saved. For example, a FEATURE target writes FEATURE and GEN_TASK but no LOGIC or PF
            ' lists.
            Select Case m_eSelectKind
                Case ESelectKind.MODEL
                    'モデル選択
                    .AddChild(m_acsLogic.SetMdlKeyToXmlNode("LOGIC"))
                    .AddData("DT_AND_VAL", CStr(m_bDtAndVal))
                    .AddChild(m_acsTask.SetMdlKeyToXmlNode("TASK"))

                    .AddChild(m_acsFeModule.SetMdlKeyToXmlNode("FE_MODULE"))
                    .AddData("PF_MAIN", CStr(m_bPfMain))
                    .AddChild(m_acsPfPort.SetMdlKeyToXmlNode("PF_PORT"))
                    .AddChild(m_acsPfTmr.SetMdlKeyToXmlNode("PF_TMR"))
                    .AddChild(m_acsPfInt.SetMdlKeyToXmlNode("PF_INT"))
                    .AddChild(m_acsPfModule.SetMdlKeyToXmlNode("PF_MODULE"))

                Case ESelectKind.FEATURE
                    '機能指定
                    .AddChild(m_acsFeature.SetMdlKeyToXmlNode("FEATURE"))
                    .AddData("GEN_TASK", CStr(m_bGenTask))
            End Select

            ' GEN_PF and FRAMEWORK belong to neither set and are written for both kinds.
            .AddData("GEN_PF", CStr(m_bGenPf))
            .AddData("FRAMEWORK", CStr(m_bFramework))

        End With
    End Sub

#End Region

#Region "内部関数"

    '=========================================================
    '   機能：関連付け情報取得
    '=========================================================
    Private Sub pGetLink(ByVal v_ndNode As CXml.NodeTree _
                       , ByVal v_acsGenList As CNodeList _
                       , ByVal v_acsOrigList As CNodeList)
        ' A missing node means there are no links; the method returns and leaves the list
        ' unchanged.
        If IsNothing(v_ndNode) = True Then
            Exit Sub
        End If

        With v_ndNode.ChildNodes
            ' Each child's value is looked up as a key in the original list, and values with no
            ' match are skipped. The result follows the child order but holds only the matched
            ' elements.
            For ix As Integer = 0 To .Count - 1
                With CType(.Item(ix), CXml.NodeData)
                    Dim elm As CNode = CType(v_acsOrigList.GetRecByKey(.Val), CNode)
                    If IsNothing(elm) = False Then
                        v_acsGenList.AddRec(elm)
                    End If
                End With
            Next
        End With

    End Sub

    '=========================================================
    '   機能：機能情報からモデル情報へ変換
    '=========================================================
    Private Sub pSetMdlInfoByFetureInfo(ByVal v_oFeatureInfo As CPrjGenMdl, ByVal v_oMdlCtrl As CCtlr)
        Throw New Exception("未対応")
    End Sub

    '=========================================================
    '   機能：論理から機能単位に情報変換
    '=========================================================
    Private Sub pExchangeLogicToDfd()
        ' 挙動　-> [機能単位]
        With LogicList
            ' Maps each behavior to the feature unit that owns its process, following behavior to
            ' ParentPrc to ParentDfd. Behaviors without a parent process add nothing. Several
            ' behaviors under one feature unit each pass that unit to AddRecWithKeychk.
            For ix As Integer = 0 To .Count - 1
                With CType(.GetElm(ix), CBehavior)
                    ' 挙動に紐づいている機能を取得する
                    If IsNothing(.ParentPrc) = False Then
                        FeatureList.AddRecWithKeychk(.ParentPrc.ParentDfd)
                    End If
                End With
            Next
        End With

    End Sub

    '=========================================================
    '   機能：機能単位 -> 挙動 変換処理
    '=========================================================
    Private Sub pExchangeDfdToLogic(ByVal v_oFeatureInfo As CPrjGenMdl _
                                , ByVal v_acsLogicList As CBehaviorList)

        ' Tests every behavior in the given list against every feature unit of v_oFeatureInfo. A
        ' behavior goes into this object's LogicList when a unit reports it through HasThisLogic.
        With v_acsLogicList
            'プロセスに割り当てられているすべての論理を追加
            For ix1 As Integer = 0 To .Count - 1
                Dim w_recLogic As CBehavior = CType(.GetElm(ix1), CBehavior)
                'すべての機能を調べる
                For ix2 As Integer = 0 To v_oFeatureInfo.FeatureList.Count - 1
                    'すべてのプロセスを調べる
                    With CType(v_oFeatureInfo.FeatureList.GetElm(ix2), CField)
                        ' AddRec is called for each matching unit rather than once per behavior.
                        If .HasThisLogic(w_recLogic) Then
                            Me.LogicList.AddRec(w_recLogic)
                        End If
                    End With
                Next

            Next
        End With
    End Sub

    '=========================================================
    '   機能：機能単位 -> タスク変換処理
    '=========================================================
    Private Sub pExchangeDfdToTask(ByVal v_oFeatureInfo As CPrjGenMdl)

        ' For every feature unit of v_oFeatureInfo, walks its area list and collects the task that
        ' owns each process area into this object's TaskList through AddRecWithKeychk.
        With v_oFeatureInfo.FeatureList
            'プロセスに割り当てられているすべての論理を追加
            For ix As Integer = 0 To .Count - 1
                '機能に紐づいているすべてのプロセスを追加する
                With CType(.GetElm(ix), CField)
                    'すべてのプロセスについて
                    For ix2 As Integer = 0 To .PrcPosList.Count - 1
                        ' Only areas of kind PROC are used. For them LinkData must be a
                        ' CWorker, otherwise the cast throws InvalidCastException.
                        With CType(.PrcPosList.GetElm(ix2), CField.CArea)
                            'プロセスブロックが作成ブロックの場合
                            If .BlockKind = CField.CArea.EBlockKind.PROC Then
                                '作成ブロックからプロセスを取得し
                                Dim w_objPrc As CWorker = CType(.LinkData, CWorker)
                                'モデル制御に追加
                                Me.TaskList.AddRecWithKeychk(w_objPrc.ParentTask)
                            End If
                        End With
                    Next
                End With
            Next
        End With
    End Sub

    '=========================================================
    '   機能：レイヤ作成するか？
    '=========================================================
    Private Function pChkPf() As Boolean
        ' Returns True as soon as PfMain asks for PF generation or any PF list holds an element.
        ' For example, PfMain False with one timer gives True, and all lists empty gives False.
        ' The order of the checks does not change the result.
        If PfMain = True Then
            Return True

        ElseIf PfPortList.Count > 0 Then
            Return True

        ElseIf PfTmrList.Count > 0 Then
            Return True

        ElseIf PfIntList.Count > 0 Then
            Return True

        ElseIf PfModuleList.Count > 0 Then
            Return True

        End If

        Return False
    End Function

#End Region

#Region "サブクラス"

    '#######################################################################
    '#
    '#  機能：サブ情報
    '#
    '#######################################################################
    Public Class CSubInfo

        '#-----------------------------------------------------------------------
        '#   機能: プロセス
        '#-----------------------------------------------------------------------
        Private m_acsPrc As New CWorkerList

        '#-----------------------------------------------------------------------
        '#   機能: データ
        '#-----------------------------------------------------------------------
        Private m_acsDtExt As New CNodeList 'データ：外部
        ''' <summary>
        ''' AddDt puts DT_INNTERPRC items here.
        ''' </summary>
        Private m_acsDtIntr As New CNodeList 'データ：内部
        ''' <summary>
        ''' AddDt puts EVNT items here.
        ''' </summary>
        Private m_acsDtEvent As New CNodeList 'データ：イベント
        ''' <summary>
        ''' Receives STORE items, including those found inside a group. AddFlowDt does not add flows
        ''' of store data to DtFlowList.
        ''' </summary>
        Private m_acsDtStore As New CNodeList 'データ：蓄積データ

        '#-----------------------------------------------------------------------
        '#   機能: フロー
        '#-----------------------------------------------------------------------
        Private m_acsDtPrcLocal As New CFlowList

        '#-----------------------------------------------------------------------
        '#   機能: 各タスク間のコピーデータ
        '#-----------------------------------------------------------------------
        Private m_lstTaskDt As New CList

        '#-----------------------------------------------------------------------
        '#   機能: フロー
        '#-----------------------------------------------------------------------
        Private m_acsDtFlow As New CFlowList

        '#-----------------------------------------------------------------------
        '#   機能: プロセスリスト
        '#-----------------------------------------------------------------------
        Public ReadOnly Property PrcList() As CWorkerList
            Get
                ' Process list, filled by callers and emptied by Init.
                PrcList = m_acsPrc
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: データリスト：外部
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtExtList() As CNodeList
            Get
                ' Receives DT_EXT items from AddDt, including those nested in groups.
                DtExtList = m_acsDtExt
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: データリスト：内部
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtIntrList() As CNodeList
            Get
                DtIntrList = m_acsDtIntr
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: データリスト：イベント
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtEventList() As CNodeList
            Get
                DtEventList = m_acsDtEvent
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: 蓄積データ
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtStoreList() As CNodeList
            Get
                DtStoreList = m_acsDtStore
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: フロー(Proces,DtLocal)
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtPrcLocalList() As CFlowList
            Get
                ' Flows between processes and local data; within this class, only Init touches it.
                DtPrcLocalList = m_acsDtPrcLocal
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: リスト(Task,Dt)
        '#-----------------------------------------------------------------------
        Public ReadOnly Property TaskDtList() As CList
            Get
                ' Holds CTaskCopyDt entries. pCutOffUnusedTaskDt removes entries from a list of
                ' this kind when their data is not in the used list.
                TaskDtList = m_lstTaskDt
            End Get
        End Property

        '#-----------------------------------------------------------------------
        '#   機能: フロー(データ流れ図)
        '#-----------------------------------------------------------------------
        Public ReadOnly Property DtFlowList() As CFlowList
            Get
                ' Filled by AddFlowDt with flows of external, inter-process and event data, and of
                ' groups whose child kind is not STORE.
                DtFlowList = m_acsDtFlow
            End Get
        End Property


        '=========================================================
        '   機能：初期化
        '=========================================================
        Public Sub Init()
            ' Empties all eight collections. The task copy list is a plain CList, so it is emptied
            ' with Clear instead of ClearRec.
            m_acsPrc.ClearRec()

            m_acsDtExt.ClearRec()
            m_acsDtIntr.ClearRec()
            m_acsDtEvent.ClearRec()
            m_acsDtStore.ClearRec()

            m_acsDtPrcLocal.ClearRec()

            m_lstTaskDt.Clear()

            m_acsDtFlow.ClearRec()
        End Sub

        '#=========================================================================
        '#    機能：機能情報設定：データ流れ設定
        '#=========================================================================
        Public Sub AddFlowDt(ByVal v_recFlow As CFlow)
            ' A flow is kept in DtFlowList only for external, inter-process or event data, or for
            ' a group whose children are not stores. STORE data and other kinds add no flow.
            With v_recFlow.DtEntity
                Select Case .ObjType
                    Case CDtBase.EObjType.DT_EXT _
                    , CDtBase.EObjType.DT_INNTERPRC _
                    , CDtBase.EObjType.EVNT
                        DtFlowList.AddRecWithKeychk(v_recFlow)

                    Case CDtBase.EObjType.GRP
                        ' The group entity is cast to CDt here, so a GRP entity must be a CDt. A
                        ' ChildKind of STORE excludes the flow.
                        If CType(v_recFlow.DtEntity, CDt).ChildKind <> CDtBase.EObjType.STORE Then
                            DtFlowList.AddRecWithKeychk(v_recFlow)
                        End If
                End Select

            End With

            ' Called after the kind check for every flow, so even the data of a store reaches
            ' DtStoreList.
            AddDt(v_recFlow.DtEntity)
        End Sub

        '=========================================================
        '   機能：データ情報設定
        '=========================================================
        Public Sub AddDt(ByVal v_recIo As CDtBase)
            ' Sorts data into one list per kind; any kind not listed here is ignored.
            Select Case v_recIo.ObjType
                Case CDtBase.EObjType.DT_EXT
                    DtExtList.AddRecWithKeychk(v_recIo)

                Case CDtBase.EObjType.DT_INNTERPRC
                    DtIntrList.AddRecWithKeychk(v_recIo)

                Case CDtBase.EObjType.EVNT
                    DtEventList.AddRecWithKeychk(v_recIo)

                Case CDtBase.EObjType.STORE
                    DtStoreList.AddRecWithKeychk(v_recIo)

                Case CDtBase.EObjType.GRP
                    ' Groups are not stored themselves. Each child is passed back to AddDt, so
                    ' nested groups are flattened. Example: a group holding external E1 and
                    ' another group with store S1 puts E1 in DtExtList and S1 in DtStoreList.
                    With CType(v_recIo, CDt)
                        ' 再帰呼び出し
                        For ix2 As Integer = 0 To .DtList.Count - 1
                            Dim w_recChild As CDtBase = CType(.DtList.GetElm(ix2), CDtBase)
                            AddDt(w_recChild)
                        Next
                    End With
            End Select
        End Sub

        '=========================================================
        '   機能：情報作成
        '=========================================================
        Public Sub MakeInfo(ByVal v_oGenInfo As CPrjGenMdl, ByVal v_oMdlCtrl As CCtlr)

            ' Starts by emptying all collections through Init.
            Init()

        End Sub


#Region "不要どうこう"

        '=========================================================
        '   機能：不要データタスク間コピーを削除する
        '=========================================================
        Private Sub pCutOffUnusedTaskDt(ByVal v_lstTaskDtList As CList _
                                      , ByVal v_acsUsedDtList As CNodeList)

            '不要なデータを切り捨てる
            With v_lstTaskDtList
                ' Uses an index loop instead of For because Remove shifts later entries down, so
                ' ix advances only when an entry is kept.
                Dim ix As Integer = 0
                While ix < .Count
                    Dim w_recWkInf As CTaskCopyDt = CType(.Item(ix), CTaskCopyDt)
                    ' Example: for entries a, b and c where only b's data is unused, ix 0 keeps a
                    ' and ix 1 removes b. Then c moves to index 1 and is checked next, and the
                    ' loop ends once ix reaches Count 2.
                    If v_acsUsedDtList.ElmExists(w_recWkInf.Dt) = False Then
                        v_lstTaskDtList.Remove(ix)
                    Else
                        ix = ix + 1
                    End If
                End While
            End With

        End Sub

        '#######################################################################
        '#
        '#  機能: タスク -> タスク間コピーリストへの変換処理
        '#
        '#######################################################################
        Private Function pPickupUsedCopyDtInfo(ByVal v_acsTaskDtList As CWorkerGroupDtList _
                                             , ByVal v_lstTaskDtList As CList) As Boolean
            ' One check list is shared across all tasks, so a from-copy of the same task and data
            ' is registered once for the whole call, not once per task.
            Dim w_lstFrTaskChk As New Util.CList
            'すべてのタスクについて対象データと一致するかを調べる
            With v_acsTaskDtList
                For ix0 As Integer = 0 To .Count - 1
                    'すべてのデータの数だけ実施
                    With CType(.GetElm(ix0), CWorkerGroupDt).TaskDtInfoList
                        ' Each GroupDt of each task yields zero, one or two CTaskCopyDt entries
                        ' through pMakeTaskCopyDtInfo.
                        For ix1 As Integer = 0 To .Count - 1
                            pMakeTaskCopyDtInfo(CType(.GetElm(ix1), CWorkerGroupDt.GroupDt), w_lstFrTaskChk, v_lstTaskDtList)
                        Next
                    End With
                Next
            End With
        End Function

        '=========================================================
        '   機能：情報構造体から情報コピー
        '=========================================================
        Private Sub pMakeTaskCopyDtInfo(ByVal v_recTaskDt As CWorkerGroupDt.GroupDt _
                                      , ByVal v_lstFrTaskChkList As CList _
                                      , ByVal v_lstTaskDtList As CList)

            Dim w_recCopyDt As CTaskCopyDt

            ' A GroupDt can both receive and send data, so the from and to checks are independent
            ' and both may add an entry.
            With v_recTaskDt
                '別タスクからのデータ流入があれば
                If .HasFrCopy = True Then
                    'すでに処理しているタスク出力を通っていないか？をチェック
                    '　文字列にして
                    Dim w_sTaskFrDt As String = .ParentInfo.TaskFr.Key & .Dt.Key
                    '　チェックする
                    If v_lstFrTaskChkList.Contains(w_sTaskFrDt) = False Then
                        'データコピー情報に登録する
                        w_recCopyDt = pMakeTaskCopyDtInfo(.Dt, .ParentInfo.TaskFr, .CopyInfFr.CopySymbol)
                        ' The check key is the source task key joined with the data key; for
                        ' example, "T1" and "D5" give "T1D5". A later GroupDt with the same pair
                        ' is skipped, so there is one incoming copy per source task and data item.
                        w_recCopyDt.IsFrom = True
                        ' IsFrom True marks the entry as incoming from TaskFr, carrying the
                        ' incoming copy's symbol.
                        w_recCopyDt.OrigTaskDt = v_recTaskDt
                        ' The entry is added with Nothing as its second argument; only the check
                        ' list below is given the combined string.
                        v_lstTaskDtList.Add(w_recCopyDt, Nothing)

                        'すでに処理したタスクの出力に追加
                        v_lstFrTaskChkList.Add(.ParentInfo, w_sTaskFrDt)
                    End If
                End If

                '別タスクへ流すデータであれば
                If .HasToCopy = True Then
                    'データコピー情報に登録する
                    w_recCopyDt = pMakeTaskCopyDtInfo(.Dt, .ParentInfo.TaskTo, .CopyInfTo.CopySymbol)
                    ' Outgoing copies have no duplicate check. Every GroupDt with HasToCopy adds
                    ' its own entry, naming the destination task TaskTo and its copy symbol.
                    w_recCopyDt.IsFrom = False
                    ' OrigTaskDt links the entry back to the GroupDt it came from, in both
                    ' directions.
                    w_recCopyDt.OrigTaskDt = v_recTaskDt
                    v_lstTaskDtList.Add(w_recCopyDt, Nothing)
                End If
            End With
        End Sub

        '=========================================================
        '   機能：情報コピー
        '=========================================================
        Private Function pMakeTaskCopyDtInfo(ByVal v_recIo As CDtBase _
                                           , ByVal v_recTask As CWorkerGroup _
                                           , ByVal v_sSymbolNm As String) As CTaskCopyDt
            ' Builds a fresh entry for one data item and task. The caller sets IsFrom and
            ' OrigTaskDt afterwards.
            Dim w_recWkInf As New CTaskCopyDt

            With w_recWkInf
                .Dt = v_recIo
                .Task = v_recTask

                'コピー名称の設定
                .CopyNm = v_recIo.MakeCopyNm(v_recTask)

                'シンボル（定数）情報の設定
                If .Dt.ObjType <> CDtBase.EObjType.EVNT Then
                    ' Event data gets no symbol, so its CopySymbol stays empty and IsUserSymbol
                    ' stays False. For other data, a non-empty given symbol takes priority.
                    ' v_sSymbolNm must not be Nothing because its Length is read.
                    If v_sSymbolNm.Length > 0 Then
                        .CopySymbol = v_sSymbolNm
                        .IsUserSymbol = True
                    Else
                        ' Without a user symbol, the name is generated from the data and task.
                        ' This requires the non-event data to be a CDt; any other type makes CType
                        ' throw InvalidCastException.
                        Dim w_recDt As CDt = CType(v_recIo, CDt)
                        .CopySymbol = w_recDt.MakeCopySymbolNm(v_recTask)

                        .IsUserSymbol = False
                    End If
                End If
            End With

            Return w_recWkInf
        End Function

#End Region
    End Class

    '#######################################################################
    '#  機能：タスク間コピー構造体
    '#######################################################################
    Public Class CTaskCopyDt

        '#-----------------------------------------------------------------------
        '#   機能: パブリックメンバ
        '#-----------------------------------------------------------------------

        '-------------------------------------------------------
        'データ
        Private m_recDt As CDtBase
        ''' <summary>
        ''' The data item that is copied between tasks.
        ''' </summary>
        Public Property Dt() As CDtBase
            Get
                Dt = m_recDt
            End Get
            Set(ByVal v_Val As CDtBase)
                m_recDt = v_Val
            End Set
        End Property

        '-------------------------------------------------------
        'コピー名称
        Private m_sCopyNm As String = ""
        ''' <summary>
        ''' Name made by CDtBase.MakeCopyNm from the data and Task; it is set for every entry,
        ''' events included.
        ''' </summary>
        Public Property CopyNm() As String
            Get
                CopyNm = m_sCopyNm
            End Get
            Set(ByVal v_Val As String)
                m_sCopyNm = v_Val
            End Set
        End Property

        'シンボル名称
        Private m_sCopySymbol As String = ""
        ''' <summary>
        ''' Empty for event data; otherwise it holds the caller's symbol or one made by
        ''' MakeCopySymbolNm.
        ''' </summary>
        Public Property CopySymbol() As String
            Get
                CopySymbol = m_sCopySymbol
            End Get
            Set(ByVal v_Val As String)
                m_sCopySymbol = v_Val
            End Set
        End Property

        '-------------------------------------------------------
        'ユーザ指定シンボル
        Private m_bIsUserSymbol As Boolean = False
        ''' <summary>
        ''' True only when CopySymbol came from the caller-supplied symbol rather than being
        ''' generated.
        ''' </summary>
        Public Property IsUserSymbol() As Boolean
            Get
                IsUserSymbol = m_bIsUserSymbol
            End Get
            Set(ByVal v_Val As Boolean)
                m_bIsUserSymbol = v_Val
            End Set
        End Property

        '-------------------------------------------------------
        'ＩＯか
        ' [ True ]   ： IO入力
        ' [ False ]  ： IO出力
        Private m_bIsFrom As Boolean = False
        ''' <summary>
        ''' pMakeTaskCopyDtInfo sets it True for an entry made from HasFrCopy and False for one made
        ''' from HasToCopy.
        ''' </summary>
        Public Property IsFrom() As Boolean
            Get
                IsFrom = m_bIsFrom
            End Get
            Set(ByVal Value As Boolean)
                m_bIsFrom = Value
            End Set
        End Property

        '-------------------------------------------------------
        '自分のタスク
        Private m_recTask As CWorkerGroup
        ''' <summary>
        ''' Holds TaskFr for incoming entries and TaskTo for outgoing ones, as pMakeTaskCopyDtInfo
        ''' chooses.
        ''' </summary>
        Public Property Task() As CWorkerGroup
            Get
                Task = m_recTask
            End Get
            Set(ByVal Value As CWorkerGroup)
                m_recTask = Value
            End Set
        End Property

        '-------------------------------------------------------
        'コピー元タスクデータ
        Private m_recOrigTaskDt As CWorkerGroupDt.GroupDt
        ''' <summary>
        ''' Back reference to the GroupDt that produced the entry. pCutOffUnusedTaskDt checks Dt
        ''' against the used data, not this reference.
        ''' </summary>
        Public Property OrigTaskDt() As CWorkerGroupDt.GroupDt
            Get
                OrigTaskDt = m_recOrigTaskDt
            End Get
            Set(ByVal Value As CWorkerGroupDt.GroupDt)
                m_recOrigTaskDt = Value
            End Set
        End Property

    End Class

#End Region


End Class
