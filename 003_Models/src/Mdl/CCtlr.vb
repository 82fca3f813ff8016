' Holds one model as two folder-node trees, behavior and field, both owned by this controller, and
' drives their loading, storing, linking, searching and change notification. Construction builds
' both roots and the icon list. Loading raises the loading flag, fills the trees from a folder or
' an XML tree, and then links the elements through SetDataLink before lowering the flag. Elements
' report changes back through ElmUpdated and MdlAcsUpdated, which mark the model as changed and
' raise MdlUpdated, and ElmUpdated stays silent while notification is suppressed. A separate keyed
' list of CNodeList entries serves the bulk operations: time stamping, key reset, checkout info
' and debug dumps.
Imports System.Windows.Forms
Imports Util
Imports Models.Mdl.Behavior
Imports Models.Mdl.Tmg
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Dt

Imports CodeStruct
Namespace Mdl
    ''' <summary>モデル操作クラス</summary>
    ''' <remarks></remarks>
    Public Class CCtlr

#Region "Types"
        Public Enum EMdlCategory
            CTX
            FEATURE_OPRT
            FEATURE_DT
            TIMING
            PF
        End Enum

        Public Enum EMdlKind
            CTX
            HW_HWELM
            RD_REQ
            RD_RSTRCT
            RD_TMG
            IO_FLOW
            IO_DT_EXT
            IO_DT_INTPRC
            IO_EVNT
            IO_DT_STORE
            IO_DT_GRP
            IO_DT_PRC_LOCAL
            IO_CNST_GRP
            FE_DFD
            FE_PRC
            FE_LOGIC
            FE_MODULE
            TMG_TASK
            TMG_TASK_DT
            TMG_TASK_DFD
            PF_REG_MAIN
            PF_REG_PORT
            PF_REG_TMR
            PF_REG_INT
            PF_REG_MODULE
            PF_CONF_MAIN
            PF_CONF_PORT
            PF_CONF_TMR
            PF_CONF_INT
            PF_CONF_MODULE
            EXT_MODULE
            IoCnstAll
            IoDt
            IoEvntChk
            PfPortDataPinNo
        End Enum

        ''' <summary>要素カテゴリー</summary>
        Public Enum EElmCategory
            BEHAVIOR
            FIELD
        End Enum

        ''' <summary>
        ''' MdlImgKey turns a member into a key by its name, so renaming a member changes the image
        ''' key it produces.
        ''' </summary>
        Public Enum EImgKeyKind
            PRJ
            PF_IF
            PF_REG
            LOGIC_SEQ
            LOGIC_STD
            LOGIC_TTBL
            LOGIC_CTBL
            LOGIC_CODE
        End Enum

#End Region

#Region "Field"
        ''' <summary>ロガーオブジェクト</summary>
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("Mdl.Ctrl")

        ''' <summary>Behaviorルート</summary>
        Private m_elmBehaviorRoot As CNode

        ''' <summary>フィールドルート</summary>
        Private m_elmFieldRoot As CNode

        ''' <summary>管理対象モデルリスト</summary>
        Private m_lstMdlAcsList As Util.CList = New Util.CList()

        ''' <summary>要素イメージリスト</summary>
        Private m_lstImageList As New System.Windows.Forms.ImageList()

        ''' <summary>ロード中フラグ</summary>
        Private m_bLoading As Boolean = False

        ''' <summary>自プロジェクト情報</summary>
        Private m_oMyPrj As CPrjInfo

        ''' <summary>モデル更新中</summary>
        Private m_bIsMdlChanged As Boolean = False

        ''' <summary>
        ''' データ変更通知抑止フラグ
        ''' </summary>
        Private m_bDoNotNotify As Boolean = False

        ''' <summary>見直しデータリスト</summary>
        Private m_acsReviewRecList As New CBaseList()

        ''' <summary>Behaviorフォルダ名</summary>
        Public Const BEHAVIOR_PATH_NAME As String = "behavior"

        ''' <summary>フィールドフォルダ名</summary>
        Public Const FIELD_PATH_NAME As String = "field"

        ''' <summary>
        ''' グルーピング通知イベントハンドラ
        ''' </summary>
        ''' <param name="v_recFlow"></param>
        ''' <remarks></remarks>
        Public Event DtGrouping(v_recFlow As CFlow)

        ''' <summary>モデル更新通知イベント</summary>
        Public Event MdlUpdated(v_oMdlCtrl As CCtlr)

        ''' <summary>レコード数変更通知イベント</summary>
        Public Event RecCntChanged(v_oMdlCtrl As CCtlr, v_acsMdlList As CNodeList)

        ''' <summary>
        ''' pInitMdlCtrl replaces this node, so a caller that keeps a reference from before InitOprt
        ''' still holds the old behavior tree.
        ''' </summary>
        Public ReadOnly Property BehaviorRoot As CNode
            Get
                Return m_elmBehaviorRoot
            End Get
        End Property

        ''' <summary>
        ''' Like BehaviorRoot, this node is replaced each time pInitMdlCtrl runs.
        ''' </summary>
        Public ReadOnly Property FieldRoot As CNode
            Get
                Return m_elmFieldRoot
            End Get
        End Property
#End Region

#Region "Method(Public)"

        ''' <summary>
        ''' モデルルート設定
        ''' </summary>
        ''' <remarks>アプリケーション初期化時のモデルルート設定</remarks>
        Public Function InitOprt() As Boolean
            ' This runs pInitMdlCtrl a second time after the constructor, so both roots are
            ' rebuilt as empty folders and any tree loaded before is no longer reachable from this
            ' controller.
            pInitMdlCtrl()
            Return True
        End Function

        ''' <summary>
        ''' モデル変更中フラグリセット
        ''' </summary>
        Public Sub ResetMdlChanged()
            ' This is the only place that sets the flag back to False; ElmUpdated and
            ' MdlAcsUpdated set it to True.
            m_bIsMdlChanged = False
        End Sub

        ''' <summary>
        ''' モデル変更中判定
        ''' </summary>
        ''' <returns>判定結果</returns>
        ''' <remarks>モデル変更中フラグ呼び出し</remarks>
        Public Function IsMdlChanged() As Boolean
            IsMdlChanged = m_bIsMdlChanged
        End Function

        ''' <summary>
        ''' The key is the enum member's name, for example LOGIC_SEQ gives "LOGIC_SEQ", so the
        ''' images must be stored under exactly those names.
        ''' </summary>
        Public Function MdlImgKey(v_eKeyKind As EImgKeyKind) As String
            Return v_eKeyKind.ToString()
        End Function

        ''' <summary>
        ''' 自プロジェクト情報
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MyPrj As CPrjInfo
            Get
                Return m_oMyPrj
            End Get
            Set(value As CPrjInfo)
                m_oMyPrj = value
            End Set
        End Property

        ''' <summary>
        ''' 要素イメージリスト取得
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property MdlImageList() As ImageList
            Get
                Return m_lstImageList
            End Get
        End Property

        ''' <summary>
        ''' ロード中フラグ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Loding() As Boolean
            Get
                Return m_bLoading
            End Get
            Set(ByVal bLoding As Boolean)
                ' LoadModel, LoadFromXmlNode and pMdlClear write the same field directly, so a
                ' value set here can be overwritten by them.
                m_bLoading = bLoding
            End Set
        End Property

        Public Function GetBoolCnst() As CEnumBase
            ' This expects the first entry of the behavior root's Effector value-group list to be
            ' the Boolean enum. The cast or the lookup fails if that list is empty or if its first
            ' item is another type.
            Return CType(m_elmBehaviorRoot.Effector.ValGrpList.GetElm(0), CEnumBase)
        End Function

        ''' <summary>
        ''' TRUEの値表示文字列を取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBoolValDscn(v_bTrue As Boolean) As String
            ' Entry 0 of the enum's value list gives the text for True and entry 1 gives the text
            ' for False. Both entries are fetched before the branch, so the list needs at least
            ' two entries even though only one is returned.
            Dim refValDataList As CEnumBase.ValAcs
            refValDataList = CType(GetBoolCnst(), Models.Mdl.Worker.Dt.CEnum).ValList

            Dim recIoValInf1 As Models.Mdl.Worker.Dt.CEnum.CIoValInf
            recIoValInf1 = CType(refValDataList.GetElm(0), Models.Mdl.Worker.Dt.CEnum.CIoValInf)
            Dim recIoValInf2 As Models.Mdl.Worker.Dt.CEnum.CIoValInf
            recIoValInf2 = CType(refValDataList.GetElm(1), Models.Mdl.Worker.Dt.CEnum.CIoValInf)
            If v_bTrue Then
                Return recIoValInf1.FullNm
            Else
                Return recIoValInf2.FullNm
            End If
        End Function

        ''' <summary>
        ''' データ変更通知判定
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DoNotNotify As Boolean
            Get
                ' While the application is closing, the getter reports True whatever the field
                ' holds, so ElmUpdated and ClearMdl treat notification as suppressed during
                ' shutdown.
                If CMainCtrl.ApClosing Then
                    ' 終了中は通知しない
                    Return True
                Else
                    Return m_bDoNotNotify
                End If
            End Get
            Set(value As Boolean)
                m_bDoNotNotify = value
            End Set
        End Property

        ''' <summary>
        ''' モデル見直しデータリスト取得
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ReviewRecList() As CBaseList
            Get
                Return m_acsReviewRecList
            End Get
        End Property

        ''' <summary>
        ''' グルーピング通知
        ''' </summary>
        ''' <param name="v_recFlow"></param>
        ''' <remarks></remarks>
        Public Sub NotifyDtGrouping(v_recFlow As CFlow)
            ' This checks the field rather than the property, so the event is still raised while
            ' the application is closing. It is not blocked by the loading flag either; only an
            ' explicit DoNotNotify value stops it.
            If Not Me.m_bDoNotNotify Then
                RaiseEvent DtGrouping(v_recFlow)
            End If
        End Sub

        ''' <summary>
        ''' 拡張データの追加・削除通知
        ''' </summary>
        ''' <param name="v_recDt"></param>
        ''' <param name="v_bRemoved"></param>
        ''' <remarks></remarks>
        Public Sub NotifyExtDtAddRemove(v_recDt As CDtBase, v_bRemoved As Boolean)
            If (Me.m_bDoNotNotify Or Me.m_bLoading) Then
                Exit Sub
            End If
            If v_recDt.IsChildData Then
                Exit Sub
            End If
            Dim recFlow = v_recDt.Flow
            If Not v_recDt.IsExtDt Then
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' 更新時間の変更
        ''' </summary>
        ''' <param name="v_sUpdateTime"></param>
        ''' <remarks>コンバート直後に作成日時のフィールドをセット</remarks>
        Public Sub ResetUpdateTime(ByVal v_sUpdateTime As String)
            ' The same timestamp string goes to every registered CNodeList in list order; when the
            ' list is empty nothing happens.
            Dim lstMdlAcs As Util.CList = Me.m_lstMdlAcsList
            For iIdx As Integer = 0 To lstMdlAcs.Count - 1
                CType(lstMdlAcs(iIdx), CNodeList).SetUpdateTime(v_sUpdateTime)
            Next
        End Sub

        ''' <summary>
        ''' チェックアウトしたデータの更新日時を変更
        ''' </summary>
        ''' <param name="v_sUpdateTime"></param>
        ''' <remarks></remarks>
        Public Sub SetUpdateTimeToCheckedOutData(ByVal v_sUpdateTime As String)
            ' Each registered list applies the time only to its own checked-out data, in list
            ' order.
            Dim lstMdlAcs As Util.CList = Me.m_lstMdlAcsList
            For iIdx As Integer = 0 To lstMdlAcs.Count - 1
                CType(lstMdlAcs(iIdx), CNodeList).SetUpdateTimeToCheckedOutData(v_sUpdateTime)
            Next
        End Sub

        ''' <summary>
        ''' モデルのインポート
        ''' </summary>
        ''' <param name="v_ndNode">インポート元モデルのノード(ルートノード)</param>
        ''' <returns>インポート成功：true/失敗：false</returns>
        ''' <remarks>作成中</remarks>
        Public Function ImportMdl(ByVal v_ndNode As CXml.NodeGroup) As Boolean

            Dim oCtlr As New CCtlr()
            oCtlr.DoNotNotify = True
            oCtlr.LoadFromXmlNode(v_ndNode)
            Throw New Exception("未対応：ClsMdlCtrl:ImportMdl")

        End Function

        ''' <summary>
        ''' モデルのエクスポート
        ''' </summary>
        ''' <param name="v_infIMdl">モデル情報</param>
        ''' <param name="v_sExportPath">エクスポート先パス</param>
        ''' <returns>エクスポート成功：true/失敗：false</returns>
        ''' <remarks>作成中</remarks>
        Public Function ExportMdl(v_infIMdl As IRecAcsCom, v_sExportPath As String) As Boolean

            Dim oXml As New CXml()
            oXml.RootNode = New CXml.NodeGroup("Exported")
            oXml.RootNode.AddAttr("Date", Now.ToString)
            oXml.RootNode.AddAttr("MdlVersion", "040001")
            oXml.RootNode.AddGroup("Main")
            Throw New Exception("未対応：ClsMdlCtrl:ExportMdl")

        End Function

        Public Function ExchangePfMdl(ByVal v_ndNode As CXml.NodeGroup, ByVal v_bNoReset As Boolean, ByVal v_bWithMsg As Boolean) As Boolean

            Throw New Exception("未対応：ClsMdlCtrl:ExchangePfMdl")

        End Function

        ''' <summary>
        ''' 表示コードの作成
        ''' </summary>
        ''' <param name="v_sCode">実体コード</param>
        ''' <returns>表示コード</returns>
        ''' <remarks></remarks>
        Public Function MakeViewCode(ByVal v_sCode As String) As String

            ' Empty code is returned unchanged, with no element lookup.
            If v_sCode.Length = 0 Then
                Return v_sCode
            End If

            ' 実体コードに使用されているモデルを取得
            Dim lstMdl As CBaseList = New CBaseList
            ' Elements found in the code are replaced by their titles first. The behavior root's
            ' global value groups are then replaced in the text that has already been converted,
            ' so constant titles are never matched inside the raw code.
            Me.GetUsingElmOnCode(v_sCode, lstMdl)
            ' モデル要素表示コードに変換
            Dim sViewCode As String = lstMdl.ReplaceTitleOnCode(v_sCode)
            ' グローバル定数を表示コードに置き換え
            sViewCode = m_elmBehaviorRoot.Effector.ValGrpList.ReplaceTitleOnCode(sViewCode)
            Return sViewCode
        End Function

        ''' <summary>
        ''' 実体コードに使用されているモデル要素を取得
        ''' </summary>
        ''' <param name="v_sCode">実体コード</param>
        ''' <param name="v_acsMdlList">モデル要素リスト</param>
        ''' <remarks>作成中</remarks>
        Public Sub GetUsingElmOnCode(ByVal v_sCode As String, _
                                          ByVal v_acsMdlList As CBaseList)

            If v_sCode.Length = 0 Then
                Exit Sub
            End If
            Throw New Exception("未対応：ClsMdlCtrl:GetUsingElmOnCode")
        End Sub

        ''' <summary>
        ''' データテーブルから管理対象モデルを取得
        ''' </summary>
        ''' <param name="v_sClsKey">データテーブルクラスキー</param>
        ''' <returns>取得したモデル管理データ</returns>
        ''' <remarks>処理記述</remarks>
        Public Function GetDataAcs(ByVal v_sClsKey As String) As CNodeList
            ' The lookup is by class key, and an unknown key yields Nothing instead of an error,
            ' so callers must check the result.
            If (Me.m_lstMdlAcsList.Contains(v_sClsKey)) Then
                Return CType(Me.m_lstMdlAcsList(v_sClsKey), CNodeList)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' データ更新
        ''' </summary>
        ''' <remarks>全てのモデルデータ要素を更新する</remarks>
        Public Sub SetDataLink()

            ' The behavior tree is linked before the field tree, so links in the field tree are
            ' resolved after the behavior side is in place.
            Me.m_elmBehaviorRoot.SetMdlLink()
            Me.m_elmFieldRoot.SetMdlLink()

        End Sub

        ''' <summary>
        ''' 管理対象モデルリスト初期化処理
        ''' </summary>
        ''' <remarks>処理記述</remarks>
        Public Sub ClearMdl()
            ' The saved value comes from the property, so it is True during shutdown. For example,
            ' with the field False and ApClosing True, the restore writes True into the field.
            Dim bDoNotNotify As Boolean = Me.DoNotNotify()
            Me.DoNotNotify = True
            pMdlClear()
            Me.DoNotNotify = bDoNotNotify
        End Sub

        ''' <summary>
        ''' 管理対象モデルリスト初期化処理
        ''' </summary>
        ''' <remarks>DoNotNotifyにかかわらず処理を行う</remarks>
        Public Sub ClearMdlForce()
            ' Unlike ClearMdl, this does not restore the previous value: notifications are
            ' switched on afterwards whatever they were before. It also uses DeleteRec, whereas
            ' ClearMdl uses ClearRec.
            Me.DoNotNotify = True
            Me.m_elmBehaviorRoot.ChildNodes.DeleteRec()
            Me.m_elmFieldRoot.ChildNodes.DeleteRec()
            Me.DoNotNotify = False
        End Sub

        ''' <summary>
        ''' モデルデータのロード
        ''' </summary>
        ''' <param name="v_sMdlDir">モデルディレクトリパス</param>
        ''' <remarks></remarks>
        Public Sub LoadModel(ByVal v_sMdlDir As String)
            ' ロード開始
            Me.m_bLoading = True
            ' モデルのロード
            LoadModelWithoutLink(v_sMdlDir)
            ' データリンクセット
            SetDataLink()
            ' ロード終了
            Me.m_bLoading = False
        End Sub

        ''' <summary>
        ''' モデルデータのロード
        ''' </summary>
        ''' <param name="v_sMdlDir">モデルディレクトリパス</param>
        ''' <remarks></remarks>
        Public Sub LoadModelWithoutLink(ByVal v_sMdlDir As String)
            ' Behavior以下ロード
            m_elmBehaviorRoot.LoadXmlFrom(v_sMdlDir & "/" & BEHAVIOR_PATH_NAME)
        End Sub

        ''' <summary>
        ''' モデルの作成
        ''' </summary>
        ''' <param name="v_eCategory">要素カテゴリー</param>
        ''' <returns>作成したモデル</returns>
        ''' <remarks>作成中</remarks>
        Public Function CreateElm(ByVal v_eCategory As EElmCategory, ByVal v_sName As String) As CNode

            ' A category value outside the two handled cases returns Nothing.
            Dim oNewElm As CNode = Nothing
            Select Case (v_eCategory)
            Case EElmCategory.BEHAVIOR
                oNewElm = CType(CBehavior.GetNewRec(), CNode)
            Case EElmCategory.FIELD
                oNewElm = CType(CField.GetNewRec(), CNode)
            End Select
            Return oNewElm
        End Function

        ''' <summary>
        ''' モデルの種類取得
        ''' </summary>
        ''' <param name="v_eCategory"></param>
        ''' <param name="v_elmNode">対象モデル</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetElmKind(ByVal v_eCategory As EElmCategory, ByVal v_elmNode As CNode) As String
            ' The result depends only on the category and ignores the node, for example FIELD
            ' gives "FIELD"; any other value gives "".
            Dim sMdlKind As String = ""
            Select Case (v_eCategory)
            Case EElmCategory.BEHAVIOR
                sMdlKind = EElmCategory.BEHAVIOR.ToString()
            Case EElmCategory.FIELD
                sMdlKind = EElmCategory.FIELD.ToString()
            End Select
            Return sMdlKind
        End Function

        ''' <summary>
        ''' モデルのロード(XMLNode)
        ''' </summary>
        ''' <param name="v_ndXmlTree">ロードするルートノード</param>
        ''' <remarks></remarks>
        Public Sub LoadFromXmlNode(ByVal v_ndXmlTree As CXml.NodeTree)
            ' モデル初期化
            ClearMdl()
            ' ロード開始
            Me.m_bLoading = True
            ' Behavior以下ロード
            m_elmBehaviorRoot.GetInfoByNode(
                CType(v_ndXmlTree.GetChild("BEHAVIOR"), CXml.NodeTree))
            ' Field以下ロード
            m_elmFieldRoot.GetInfoByNode(
                CType(v_ndXmlTree.GetChild("FIELD"), CXml.NodeTree))
            ' データリンクセット
            SetDataLink()
            ' ロード終了
            Me.m_bLoading = False
        End Sub

        ''' <summary>
        ''' モデルのストア(XMLFile)
        ''' </summary>
        ''' <param name="v_sMdlDir">モデルディレクトリパス</param>
        ''' <remarks></remarks>
        Public Sub StoreToXmlFile(ByVal v_sMdlDir As String)

            ' The behavior subtree is written under <dir>/behavior. The folder is created first,
            ' and the root's child content paths are reset to that folder before the children
            ' write their XML files.
            Dim sDir As String = v_sMdlDir & "/" & BEHAVIOR_PATH_NAME
            CFileIo.Inst.MakeDirIfNotExists(sDir)
            Dim elmRoot As CNode = m_elmBehaviorRoot
            elmRoot.ResetContsPathToChild(sDir)
            elmRoot.StoreChildToXmlFile()
        End Sub

        ''' <summary>チェックアウトデータの更新フラグ更新済クリア</summary>
        Public Sub ClearUpdateFlg()
            ' Both trees are cleared, behavior first.
            m_elmBehaviorRoot.ClearUpdateFlg()
            m_elmFieldRoot.ClearUpdateFlg()
        End Sub

        ''' <summary>
        ''' 更新モデルのストア(XMLFile)
        ''' </summary>
        ''' <param name="v_sMdlDir">モデルディレクトリパス</param>
        ''' <remarks></remarks>
        Public Sub StoreUpdatedMdlToXmlFile(ByVal v_sMdlDir As String)

            Throw New Exception("未対応：ClsMdlCtrl:StoreUpdatedMdlToXmlFile")

        End Sub

        ''' <summary>
        ''' チェックアウト情報データをXml化する
        ''' </summary>
        ''' <param name="v_sTitle">Xmlタグタイトル</param>
        ''' <returns>Xmlノード</returns>
        ''' <remarks>チェックアウト</remarks>
        Public Function MakeXmlNodeForCheckoutInfo(ByVal v_sTitle As String) As CXml.NodeTree
            ' The result is a group titled v_sTitle with one data entry per registered list: each
            ' entry holds the list's table name, and lists with an empty XmlFileNm are skipped.
            ' For example, three lists where one has no file name give two entries.
            Dim oNode As New CXml.NodeGroup(v_sTitle)
            Dim lstMdlAcs As Util.CList = Me.m_lstMdlAcsList
            Dim oMdl As CNodeList
            For iIdx As Integer = 0 To lstMdlAcs.Count - 1
                oMdl = CType(lstMdlAcs(iIdx), CNodeList)
                If (oMdl.XmlFileNm.Length = 0) Then
                    Continue For
                End If

                oNode.AddDataArray(oMdl.TblNm)
            Next
            Return oNode
        End Function

        ''' <summary>
        ''' 指定フォルダにモデルが保存済みか
        ''' </summary>
        ''' <param name="v_sMdlDir">確認するモデルフォルダ</param>
        ''' <returns>保存済みならTRUE</returns>
        ''' <remarks></remarks>
        Public Function MdlIsStored(ByVal v_sMdlDir As String) As Boolean

            Throw New Exception("未対応：ClsMdlCtrl:MdlIsStored")

        End Function

        ''' <summary>
        ''' モデルフォルダの内容に現在のモデルとの差があるかを判定する
        ''' </summary>
        ''' <param name="v_sMdlDir">モデルフォルダパス</param>
        ''' <param name="v_sChkMdlDir">比較するモデルフォルダパス(未使用)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ChkStoredModelDiff(ByVal v_sMdlDir As String, ByVal v_sChkMdlDir As String) As Boolean

            Throw New Exception("未対応：ClsMdlCtrl:ChkStoredModelDiff")

        End Function

        ''' <summary>
        ''' 対象のモデル要素の元データをチェックアウトする
        ''' </summary>
        ''' <param name="v_sTblNm">対象データテーブル名</param>
        ''' <returns>対応するモデルデータ一覧(戻り値取得データ判別用)</returns>
        ''' <remarks>作成中</remarks>
        Public Function SearchAcs(ByVal v_sTblNm As String) As CNodeList
            Throw New Exception("未対応：ClsMdlCtrl:SearchAcs")
        End Function

        ''' <summary>
        ''' モデル要素更新時の親要素検索
        ''' </summary>
        ''' <param name="v_recData">更新モデルデータ</param>
        ''' <remarks></remarks>
        Public Sub ElmUpdated(ByVal v_recData As CNode)

            ' This checks the property, so during shutdown the model is not marked as changed and
            ' no event is raised.
            If (Me.DoNotNotify() = True) Then
                Exit Sub
            End If

            ' The flag is set before the project is told and the event is raised, so handlers
            ' already see IsMdlChanged as True. MyPrj must be assigned, or the project call fails.
            Me.m_bIsMdlChanged = True
            Me.MyPrj().ElmUpdated(v_recData)
            RaiseEvent MdlUpdated(Me)

        End Sub

        ''' <summary>
        ''' データソースの追加/削除
        ''' </summary>
        ''' <param name="v_acsMdlList">更新モデルデータ一覧</param>
        ''' <remarks></remarks>
        Public Sub MdlAcsUpdated(ByVal v_acsMdlList As CNodeList)

            ' There is no DoNotNotify check here: the model is always marked as changed, and
            ' MdlUpdated is raised before RecCntChanged.
            Me.m_bIsMdlChanged = True
            RaiseEvent MdlUpdated(Me)
            RaiseEvent RecCntChanged(Me, v_acsMdlList)

        End Sub

        ''' <summary>
        ''' レコードキー再設定
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetKey()

            ' Each registered list renumbers its own records independently.
            Dim lstMdlAcs As Util.CList = Me.m_lstMdlAcsList
            For iIdx As Integer = 0 To lstMdlAcs.Count - 1
                CType(lstMdlAcs(iIdx), CNodeList).ResetKey()
            Next

        End Sub

        ''' <summary>
        ''' 言語間比較
        ''' </summary>
        ''' <param name="v_sSearch">検索文字列</param>
        ''' <param name="v_lstInfoList">一覧リスト</param>
        ''' <returns>表示件数</returns>
        ''' <remarks></remarks>
        Public Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
            ' Behavior matches are added to the shared list before field matches, and the result
            ' is the sum of both counts.
            Dim iCnt As Integer = 0
            iCnt += m_elmBehaviorRoot.MakeSearchInfoList(v_sSearch, v_lstInfoList)
            iCnt += m_elmFieldRoot.MakeSearchInfoList(v_sSearch, v_lstInfoList)
            Return iCnt
        End Function

        ''' <summary>
        ''' 一括置き換え
        ''' </summary>
        ''' <param name="v_sSearch">検索文字列</param>
        ''' <param name="v_sReplace">置き換え文字列</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String, ByVal v_acsReplacedList As CNodeList) As Integer
            ' Replacements in both trees are gathered into v_acsReplacedList, and the result is
            ' the sum of both counts.
            Dim iCnt As Integer = 0
            iCnt += m_elmBehaviorRoot.ReplaceAndGetMdl(v_sSearch, v_sReplace, v_acsReplacedList)
            iCnt += m_elmFieldRoot.ReplaceAndGetMdl(v_sSearch, v_sReplace, v_acsReplacedList)
            Return iCnt
        End Function

        ''' <summary>
        ''' モデル同期
        ''' </summary>
        ''' <param name="v_oTargetCtrl">同期対象コントローラ</param>
        ''' <remarks></remarks>
        Public Sub SynchronusModel(ByVal v_oTargetCtrl As CCtlr)

            ' Each root is paired with the root of the same kind in the target. Reading the
            ' target's private fields is allowed because it is the same class.
            With v_oTargetCtrl
                m_elmBehaviorRoot.SynchronusModel(.m_elmBehaviorRoot)
                m_elmFieldRoot.SynchronusModel(.m_elmFieldRoot)
            End With

        End Sub

        ''' <summary>
        ''' モデル差分チェック
        ''' </summary>
        ''' <param name="v_oTargetCtrl">同期対象コントローラ</param>
        ''' <returns>差分要素数</returns>
        ''' <remarks></remarks>
        Public Function ChkModelDiffForMultiLang(ByVal v_oTargetCtrl As CCtlr, ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
            ' Nothing is passed as the third argument at this level; CSubElmList passes its parent
            ' record in that place.
            Dim iCnt As Integer = 0
            With v_oTargetCtrl
                iCnt += m_elmBehaviorRoot.ChkModelDiffForMultiLang(.m_elmBehaviorRoot, v_lstInfoList, Nothing)
                iCnt += m_elmFieldRoot.ChkModelDiffForMultiLang(.m_elmFieldRoot, v_lstInfoList, Nothing)
            End With
            Return iCnt
        End Function

        ''' <summary>
        ''' モデルの検索
        ''' </summary>
        ''' <param name="v_sCode">コード文字列</param>
        ''' <param name="v_bIsDscn">種類文字列判定</param>
        ''' <returns>検索でヒットしたモデル要素</returns>
        ''' <remarks></remarks>
        Public Function SearchMdlByCode(ByVal v_sCode As String, v_bIsDscn As Boolean) As CBaseElm
            Dim sSearch As String = v_sCode
            ' When v_bIsDscn is False, a code with no underscore returns Nothing at once. Only the
            ' text before the first dot is searched, for example "Motor_1.Speed" searches
            ' "Motor_1". Only the behavior root's ChildNodes are searched, never the field tree.
            If (Not v_bIsDscn) AndAlso (v_sCode.IndexOf("_") < 0) Then
                Return Nothing
            End If
            If sSearch.IndexOf(".") >= 0 Then
                sSearch = sSearch.Split(New String() {"."}, StringSplitOptions.None)(0)
            End If
            Dim elmFind As CBaseElm = Nothing

            elmFind = Me.BehaviorRoot.ChildNodes.GetElmByNmDscn(sSearch, v_bIsDscn)
            If Not IsNothing(elmFind) Then
                Return elmFind
            End If

            Return Nothing
        End Function

        Public Function SearchPfTiming(ByVal v_sKey As Object) As CBaseElm
            Throw New Exception("未対応")
        End Function

        Public Sub GetDtUsedLogic(ByVal v_recDt As CDtBase, ByVal v_acsLogicList As CBehaviorList)
            Throw New Exception("未対応")
        End Sub

        Public Sub GetDtUsedProc(ByVal v_recDt As CDtBase, ByVal v_acsProcList As CWorkerList, ByVal v_bHasLogic As Boolean)
            Throw New Exception("未対応")
        End Sub

        Public Sub GetValGrpUsedLogic(ByVal v_recCnstGrp As Models.Mdl.Worker.Dt.CEnum, ByVal v_acsLogicList As CBehaviorList)
            Throw New Exception("未対応")
        End Sub

        Public Function GetResidentTask() As Models.Mdl.Tmg.Tsk.CWorkerGroup
            Throw New Exception("未対応")
        End Function

        Public Sub UpdateTaskDfd()
            Throw New Exception("未対応")
        End Sub

        Public Sub ResetPfConf()
            Throw New Exception("未対応")
        End Sub

        Public Sub ResetPfAddedConf()
            Throw New Exception("未対応")
        End Sub
#End Region

#Region "Method(Private)"
        Private Sub pInitMdlCtrl()
            ' Both roots are new folder nodes whose MyCtrl points back at this controller.
            m_elmBehaviorRoot = CType(CNode.GetNewRec(), CNode)
            m_elmBehaviorRoot.MyCtrl = Me
            m_elmBehaviorRoot.IsFolderNode = True

            m_elmFieldRoot = CType(CNode.GetNewRec(), CNode)
            m_elmFieldRoot.MyCtrl = Me
            m_elmFieldRoot.IsFolderNode = True

            ' Icons are stored under fixed keys. The behavior icon uses BEHAVIOR_PATH_NAME, so its
            ' key equals the folder name "behavior". These are added again each time InitOprt
            ' runs.
            With m_lstImageList.Images
                .Add("project", My.Resources.ResMdlIcon.project)
                .Add("node", My.Resources.ResMdlIcon.node)
                .Add("element", My.Resources.ResMdlIcon.element)
                .Add(BEHAVIOR_PATH_NAME, My.Resources.ResMdlIcon.behavior)
            End With
        End Sub

        ''' <summary>
        ''' リストに登録されているモデル情報の文字列を返す
        ''' </summary>
        ''' <returns>基本データの内容を文字列データで返す</returns>
        Public Function DbgGetMdlDataStr() As String
            ' The dumps of the registered lists are joined in list order; an empty list gives "".
            Dim oDataStr As String = ""
            With Me.m_lstMdlAcsList
                For iIdx As Integer = 0 To .Count - 1
                    oDataStr = oDataStr & CType(.Item(iIdx), CNodeList).DbgGetDumpData()
                Next
            End With

            Return oDataStr
        End Function

        ''' <summary>
        ''' 管理対象モデルリスト初期化処理
        ''' </summary>
        ''' <remarks>処理記述</remarks>
        Private Sub pMdlClear()
            ' The flag ends False even if a load had set it; LoadFromXmlNode sets it to True again
            ' after clearing.
            Me.m_bLoading = True
            Me.m_elmBehaviorRoot.ChildNodes.ClearRec()
            Me.m_elmFieldRoot.ChildNodes.ClearRec()
            Me.m_bLoading = False
        End Sub
#End Region

        Public Sub New()
            ' A new controller already has empty roots and icons, so InitOprt is not needed to
            ' make it usable.
            pInitMdlCtrl()
        End Sub


    End Class


End Namespace
