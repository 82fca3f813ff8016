' Models data items, events, stores and groups, plus constant-value lists and a data list that
' looks items up by name. CDtBase keeps an object kind, an optional parent group, an array count
' and a linked flow diagram. A record with a parent group takes its title, full name, array count,
' flow and shown element from that group. A group answers most kind questions through its
' ChildKind. Saving writes the flow as a "FLOW" key plus "ARY_CNT"; loading only stores the key,
' and TmpConvertOprt300 must run afterwards to resolve it against a flow list. CEnum loads its
' values from a "CNST_DT" array node into CIoValInf records, and CDtList resolves dotted
' "group.child" names.
Imports Util

Namespace Mdl.Worker.Dt
''' <summary>
''' DataGroup,Data,Storeの基底クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class CDtBase
  Inherits CNode

  ''' <summary>
  ''' Kind of record. GRP marks a group whose members' kind is held in ChildKind, and most Is*
  ''' predicates below look through a group to that ChildKind.
  ''' </summary>
  Public Enum EObjType As Integer
    DT_EXT            '外部データ
    DT_INNTERPRC      'データプロセッサ内のデータ
    EVNT              'イベントデータ
    STORE             'ストア
    GRP               'データグループ
    DT_PRC_LOCAL      '   プロセッサ内
  End Enum

  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Flow.Rec")

  Private m_eObjType As EObjType
  Public Overloads Property ObjType() As EObjType
    Get
      Return m_eObjType
    End Get
    Set(ByVal Value As EObjType)
      m_eObjType = Value
    End Set
  End Property

  ''' <summary>
  ''' A group reports the kind of its members, so a group of stores gives STORE; any other record
  ''' gives its own ObjType.
  ''' </summary>
  Public ReadOnly Property ObjTypeAsGrp() As EObjType
    Get
      If IsGrp = True Then
        Return AsGrp.ChildKind
      Else
        Return ObjType
      End If

    End Get
  End Property

  ''' <summary>
  ''' A child record is prefixed with its group's title, so group title "Pos" and own title "X" give
  ''' "Pos.X"; DefTitle keeps the unprefixed form.
  ''' </summary>
  Public Overloads Overrides ReadOnly Property Title() As String
    Get
      If IsChildData = True Then
        Return Grp.Title & "." & MyBase.Title
      End If
      Return MyBase.Title
    End Get
  End Property

  Public Overrides ReadOnly Property DefTitle() As String
    Get
      Return MyBase.Title
    End Get
  End Property


  ''' <summary>
  ''' Same test as IsChildData: true exactly when a parent group is set.
  ''' </summary>
  Public Overloads Overrides ReadOnly Property IsGrpChild() As Boolean
    Get
      If IsChildData = True Then
        Return True
      End If
      Return False
    End Get
  End Property


  ''' <summary>
  ''' Gives "group.child" for child records, the dotted form that SearchChildDtByNm and
  ''' SearchGrpByChildNm split on ".".
  ''' </summary>
  Public Overloads Overrides ReadOnly Property FullNm() As String
    Get
      If IsChildData = True Then
        Return Grp.Nm & "." & Me.Nm
      Else
        Return Me.Nm
      End If
    End Get
  End Property

#Region "Data用メンバー"

  ''' <summary>
  ''' Flow diagram owned by a top-level record. Child records get none from InitOprt, and
  ''' GetFlowData reads the group's flow for them.
  ''' </summary>
  Private m_recFlow As CFlow
  Public Property Flow() As CFlow
    Get
      Return m_recFlow
    End Get
    Set(ByVal value As CFlow)
      m_recFlow = value
    End Set
  End Property

  ''' <summary>
  ''' Zero means not an array, and IsArray is true only for positive values. Saved and loaded as
  ''' "ARY_CNT".
  ''' </summary>
  Private m_iAryCnt As Integer = 0
  ''' <summary>
  ''' 配列数
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Property AryCnt() As Integer
    Get
      Return m_iAryCnt
    End Get
    Set(ByVal value As Integer)
      m_iAryCnt = value
    End Set
  End Property

  ''' <summary>
  ''' A child record reports its group's count: a child of a group with AryCnt 4 gives 4, whatever
  ''' its own value.
  ''' </summary>
  Public ReadOnly Property AryCntOrGrpAryCnt() As Integer
    Get
      If IsChildData = True Then
        Return m_recGrp.AryCnt
      End If
      Return Me.AryCnt
    End Get
  End Property

  ''' <summary>
  ''' Parent group. Any non-Nothing value makes this a child record, which changes Title, FullNm,
  ''' the array count used, flow lookup and GetElmInMdlMgrForm.
  ''' </summary>
  Private m_recGrp As CDt
  Public Property Grp() As CDt
    Get
      Return m_recGrp
    End Get
    Set(ByVal value As CDt)
      m_recGrp = value
    End Set
  End Property

  ''' <summary>
  ''' Gives Nothing for groups and for events; every other kind returns Me.
  ''' </summary>
  Public ReadOnly Property AsDt() As CDt
    Get
      If IsGrp = True Then
        Return Nothing
      ElseIf IsDtOrStore = True Then
        Return Me
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Non-Nothing only for a single external data record. IsInputDt and IsOutputDt use it to read
  ''' Io.
  ''' </summary>
  Public ReadOnly Property AsExtDt() As CDt
    Get
      If IsGrp = True Then
        Return Nothing
      ElseIf IsExtDt = True Then
        Return Me
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property AsGrp() As CDt
    Get
      If IsGrp = True Then
        Return Me
      Else
        Return Nothing
      End If
    End Get
  End Property

  Private m_sSimuVal As String = ""
  ''' <summary>データにセットするシミュレーション値。紐付くシナリオで使用される</summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property SimuVal() As String
    Get
      Return m_sSimuVal
    End Get
    Set(ByVal value As String)
      m_sSimuVal = value
    End Set
  End Property

  ''' <summary>
  ''' The only test for child status is whether m_recGrp is set.
  ''' </summary>
  Public ReadOnly Property IsChildData() As Boolean
    Get
      If IsNothing(Me.m_recGrp) = False Then
        Return True
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property IsGrp() As Boolean
    Get
      If Me.ObjType = EObjType.GRP Then
        Return True
      End If
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Zero and negative counts both mean not an array.
  ''' </summary>
  Public ReadOnly Property IsArray() As Boolean
    Get
      If Me.m_iAryCnt > 0 Then
        Return True
      End If
      Return False
    End Get
  End Property

  ''' <summary>
  ''' A child of an array group counts as an array even when its own count is 0.
  ''' </summary>
  Public ReadOnly Property IsArrayOrGrpAry() As Boolean
    Get
      If Me.IsArray = True Then
        Return True
      ElseIf Me.IsChildData = True AndAlso m_recGrp.IsArray = True Then
        Return True
      End If
      Return False
    End Get
  End Property

  ''' <summary>
  ''' True for the three data kinds, either directly or as a group's ChildKind. STORE, EVNT and
  ''' groups of those give False.
  ''' </summary>
  Public ReadOnly Property IsDt() As Boolean
    Get
      Select Case Me.ObjType
        Case EObjType.GRP
          Select Case AsGrp.ChildKind
            Case EObjType.DT_EXT, EObjType.DT_INNTERPRC, EObjType.DT_PRC_LOCAL
              Return True
          End Select
        Case EObjType.DT_EXT, EObjType.DT_INNTERPRC, EObjType.DT_PRC_LOCAL
          Return True
      End Select
      Return False
    End Get
  End Property

  Public ReadOnly Property IsStore() As Boolean
    Get
      Select Case Me.ObjType
        Case EObjType.STORE
          Return True
        Case EObjType.GRP
          Select Case AsGrp.ChildKind
            Case EObjType.STORE
              Return True
          End Select
      End Select
      Return False
    End Get
  End Property

  ''' <summary>
  ''' True for every kind except EVNT, including GRP itself. Unlike IsDt it does not look through a
  ''' group, so a group of events also gives True.
  ''' </summary>
  Public ReadOnly Property IsDtOrStore() As Boolean
    Get
      If Me.ObjType <> EObjType.EVNT Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property


  ''' <summary>
  ''' A group is judged by its ChildKind. The DirectCast throws InvalidCastException if a GRP record
  ''' is not a CDt instance.
  ''' </summary>
  Public ReadOnly Property IsExtDt() As Boolean
    Get
      Select Case Me.ObjType
        Case EObjType.DT_EXT
          Return True
        Case EObjType.GRP
          If DirectCast(Me, CDt).ChildKind = EObjType.DT_EXT Then
            Return True
          End If
      End Select
      Return False
    End Get
  End Property

  Public ReadOnly Property IsPIntrDt() As Boolean
    Get
      Select Case Me.ObjType
        Case EObjType.DT_INNTERPRC
          Return True
        Case EObjType.GRP
          If DirectCast(Me, CDt).ChildKind = EObjType.DT_INNTERPRC Then
            Return True
          End If
      End Select
      Return False
    End Get
  End Property

  Public ReadOnly Property IsEvent() As Boolean
    Get
      Select Case Me.ObjType
        Case EObjType.EVNT
          Return True
        Case EObjType.GRP
          If DirectCast(Me, CDt).ChildKind = EObjType.EVNT Then
            Return True
          End If
      End Select
      Return False
    End Get
  End Property

  ''' <summary>
  ''' 入力ﾃﾞｰﾀかどうか
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property IsInputDt() As Boolean
    Get

      ' A group uses the shared ChildIo of its members; a single record uses its own Io. Anything
      ' that is not external data is never input.
      If Me.IsExtDt = True Then
        If Me.IsGrp = True Then
          If Me.AsGrp.ChildIo() = CComEnumValue.IoKind.I Then
            Return True
          End If
        Else
          If Me.AsExtDt.Io = CComEnumValue.IoKind.I Then
            Return True
          End If
        End If

      End If
      Return False
    End Get
  End Property

  ''' <summary>
  ''' 出力ﾃﾞｰﾀかどうか
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property IsOutputDt() As Boolean
    Get
      ' Mirrors IsInputDt, testing for IoKind.O instead of IoKind.I.
      If Me.IsExtDt = True Then
        If Me.IsGrp = True Then
          If Me.AsGrp.ChildIo() = CComEnumValue.IoKind.O Then
            Return True
          End If
        Else
          If Me.AsExtDt.Io = CComEnumValue.IoKind.O Then
            Return True
          End If
        End If

      End If
      Return False
    End Get
  End Property

  Public Overridable Function IsOutputFunc() As Boolean
    '関数としての出力値かどうか
    Return False
  End Function

  ''' <summary>
  ''' -1 is returned as a marker for anything that is not external data. For DT_EXT it gives Io, and
  ''' for a group of DT_EXT it gives ChildIo.
  ''' </summary>
  Public ReadOnly Property OuterIo() As CComEnumValue.IoKind
    Get
      If Me.IsExtDt = False Then
        Return -1
      End If
      Select Case ObjType
        Case EObjType.DT_EXT
          Return DirectCast(Me, CDt).Io
        Case Else
          If IsGrp = True Then
            Dim recGrp As CDt = DirectCast(Me, CDt)
            If recGrp.ChildKind = EObjType.DT_EXT Then
              Return recGrp.ChildIo
            End If
          End If
      End Select

      Return -1
    End Get
  End Property


  ''' <summary>
  ''' Every kind except events may take part in group operations.
  ''' </summary>
  Public ReadOnly Property CanGrpOprt() As Boolean
    Get
      If ObjType <> EObjType.EVNT Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
#End Region


  ''' <summary>
  ''' Builds a blank record through GetNewRec and stamps it with the requested kind.
  ''' </summary>
  Public Shared Function CreateRecByType(ByVal v_eType As EObjType, _
                                       ByVal v_oMdlCtrl As CCtlr) As CDtBase
    Dim recNew As CDtBase = DirectCast(GetNewRec(), CDtBase)
    recNew.ObjType = v_eType
    Return recNew
  End Function


  ''' <summary>
  ''' A child record resolves to its group, so the group is the element returned for the model
  ''' manager form.
  ''' </summary>
  Public Overrides Function GetElmInMdlMgrForm() As CBaseElm
    If IsChildData = True Then
      Return Grp
    End If
    Return Me
  End Function

  ''' <summary>
  ''' 実際のシミュレーション値を返す
  ''' </summary>
  ''' <param name="v_sSimuVal"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function RealSimuVal(ByVal v_sSimuVal As String) As String
    Return v_sSimuVal
  End Function


  ''' <summary>
  ''' フロー図を取得
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetFlowData() As CFlow
    ' Children have no flow of their own (see InitOprt), so the group's flow is returned for them.
    If IsChildData = True Then
      Return Grp.Flow
    End If
    Return Flow
  End Function

  ''' <summary>
  ''' The base check runs first. With no flow attached, only the base rule decides.
  ''' </summary>
  Public Overrides Function CanDelete() As Boolean
    If MyBase.CanDelete() = False Then
      Return False
    ElseIf Information.IsNothing(Me.Flow) = False Then
      If Me.Flow.CanDelete() = False Then
        Return False
      End If
    End If

    Return True
  End Function

  ''' <summary>
  ''' グループに変換する
  ''' </summary>
  ''' <remarks></remarks>
  Public Function ChangeToGrp() As CDt
    ' Assumes a flow exists, as made by MakeFlow, because recFlow.DtEntity is set below. The flow
    ' is detached before wrapping so that it moves to the new group. The group takes this record's
    ' kind as ChildKind, and the flow's DtEntity is pointed back at the group.
    Dim recFlow As CFlow = Me.Flow
    Me.Flow = Nothing

    Dim recGrp As CDt = DirectCast(GetNewRec(), CDt)
    recGrp.ChildKind = Me.ObjType
    recGrp.AddChild(Me)
    recGrp.Flow = recFlow
    recFlow.DtEntity = recGrp
    Return recGrp
  End Function

  ''' <summary>
  ''' Code生成時に必要なチェック処理
  ''' </summary>
  ''' <param name="v_oChkCtrl"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ChkForGen(ByVal v_oChkCtrl As Models.CodeGen.CChk) As Boolean
    Return MyBase.ChkForGen(v_oChkCtrl)
  End Function
  ''' <summary>
  ''' タスクデータのCode生成時に必要なチェック処理
  ''' </summary>
  ''' <param name="v_oChkCtrl"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function ChkTaskDtForGen( _
                   ByVal v_bFrom As Boolean, _
                   ByVal v_recTaskDt As Models.Mdl.Tmg.Tsk.CWorkerGroupDt.GroupDt, _
                   ByVal v_oChkCtrl As Models.CodeGen.CChk) As Boolean
    Return True
  End Function


  ''' <summary>
  ''' 内部保持データをノードに設定する
  ''' </summary>
  ''' <param name="v_ndGroup"></param>
  ''' <remarks></remarks>
  Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
    MyBase.SetInfoToNode(v_ndGroup)

    With v_ndGroup
      ' The flow is saved as a key reference rather than inline. It is resolved again by
      ' TmpConvertOprt300.
      pSetInfoToXmlNodeAsKey(v_ndGroup, m_recFlow, "FLOW")

      .AddData("ARY_CNT", m_iAryCnt)
    End With

  End Sub

  ''' <summary>
  ''' ノードから内部保持データを取得する（各要素側で実装）
  ''' </summary>
  ''' <param name="v_ndGroup"></param>
  ''' <remarks></remarks>
  Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
    MyBase.GetInfoByNode(v_ndGroup)

    With v_ndGroup
      ' Only the FLOW key is recorded here; m_recFlow stays unset until TmpConvertOprt300 runs.
      pAddKeyFromXml(v_ndGroup, "FLOW")

      ' An absent or empty value keeps the default 0. Any other text is converted to Integer
      ' implicitly.
      If .GetChildVal("ARY_CNT").Length > 0 Then
        Me.m_iAryCnt = .GetChildVal("ARY_CNT")
      End If
    End With

  End Sub

  Public Overrides Sub SetMdlLink()

  End Sub

  Public Sub TmpConvertOprt300(ByVal v_acsFlowList As CFlowList)

    ' Resolves the key saved under "FLOW". An empty key leaves the flow untouched. A key with no
    ' match sets it to Nothing. A found flow gets DtEntity pointed back at this record.
    Dim sKey As String = pGetLinkKey("FLOW")
    If sKey.Length > 0 Then
      Me.m_recFlow = v_acsFlowList.GetRecByKey(sKey)
      If Information.IsNothing(Me.m_recFlow) = False Then
        Me.m_recFlow.DtEntity = Me
      End If
    End If

  End Sub
#Region "差分チェック"
  ''' <summary>
  ''' Adds the array count to the base comparison. v_mdlData must be a CDtBase or the cast throws.
  ''' </summary>
  Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean

    If MyBase.HasDiff(v_mdlData) = True Then
      Return True
    ElseIf DirectCast(v_mdlData, CDtBase).m_iAryCnt <> m_iAryCnt Then
      Return True
    End If

    Return False
  End Function
#End Region

#Region "コピー処理"
  Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
    MyBase.Copy(v_mdlData)
    Dim mdlSrc As CDtBase = DirectCast(v_mdlData, CDtBase)

    mdlSrc.m_iAryCnt = Me.m_iAryCnt

    mdlSrc.m_recGrp = Me.m_recGrp

  End Sub

  Public Overridable Function MakeCopyDtFromExtDt() As CBaseElm
    Return Nothing
  End Function

#End Region

#Region "操作関連"
  ''' <summary>
  ''' Only top-level records get a fresh flow. Children rely on their group's flow through
  ''' GetFlowData.
  ''' </summary>
  Public Overrides Sub InitOprt()
    MyBase.InitOprt()

    If Me.IsChildData = False Then
      MakeFlow()
    End If
  End Sub

  ''' <summary>
  ''' Replaces any flow already held. The DtEntity back-link lets the flow reach its owning record.
  ''' </summary>
  Public Sub MakeFlow()
    m_recFlow = DirectCast(CFlow.GetNewRec(), CFlow)
    m_recFlow.InitOprt()
    m_recFlow.DtEntity = Me
  End Sub

  ''' <summary>
  ''' Any rename throws. A record whose name is unchanged passes with nothing done.
  ''' </summary>
  Public Overrides Sub Refactoring(ByVal v_mdlBefData As CBaseElm)
    If Me.Nm <> v_mdlBefData.Nm Then
      Throw New System.Exception("未対応")
    End If
  End Sub

  ''' <summary>
  ''' An unchanged name is always allowed. After a rename, every behavior that uses this data is
  ''' checked in turn, and the first state other than MODIFY_OK is returned.
  ''' </summary>
  Public Overrides Function ChkRelatedMdlCanBeUpdated( _
          ByVal v_oPrj As CPrjInfo, _
          ByVal v_recNew As CNode) As ESharedElmState

    If Me.Nm = v_recNew.Nm Then
      Return ESharedElmState.MODIFY_OK
    End If

    Dim acsLogic As New CNodeList
    v_oPrj.MdlCtrl.GetDtUsedLogic(Me, acsLogic)

    For ic As Integer = 0 To acsLogic.Count - 1
      Dim recLogic As Behavior.CBehavior = DirectCast(acsLogic.GetElm(ic), Behavior.CBehavior)
      Dim eCanBeModify As ESharedElmState = v_oPrj.ChkRecCanBeModified(recLogic)
      If eCanBeModify <> ESharedElmState.MODIFY_OK Then
        Return eCanBeModify
      End If
    Next

    Return ESharedElmState.MODIFY_OK
  End Function

  ''' <summary>
  ''' 指定されたタスク用にデータ名をつくる
  ''' </summary>
  ''' <param name="v_recTask"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function MakeCopyNm(ByVal v_recTask As Models.Mdl.Tmg.Tsk.CWorkerGroup) As String
    ' Data "Speed" with task "Main" gives "SPEED_MAIN".
    Return (Me.Nm & "_" & v_recTask.Nm).ToUpper
  End Function

  ''' <summary>
  ''' Deletion is passed on to the owned flow. DeleteOprtSub separately drops the reference.
  ''' </summary>
  Public Overrides Sub DeleteOprt()
    If Information.IsNothing(m_recFlow) = False Then
      m_recFlow.DeleteOprt()
    End If

  End Sub

  Public Overridable Sub DeleteOprtSub()
    m_recFlow = Nothing
  End Sub

  Public Overrides Function CreateEditForm() As FBaseEdit
    Return Nothing

  End Function
#End Region

  ''' <summary>
  ''' The flow is committed before the base commit runs.
  ''' </summary>
  Public Overrides Sub Commit()
    If Information.IsNothing(Flow) = False Then
      Flow.CommitFromDt()
    End If

    MyBase.Commit()
  End Sub

  ''' <summary>
  ''' Empty by default. ElmNmShort falls back to this value unless overridden.
  ''' </summary>
  Public Overridable ReadOnly Property ElmNm() As String
    Get
      Return ""
    End Get
  End Property

  Public Overridable ReadOnly Property ElmNmShort() As String
    Get
      Return ElmNm
    End Get
  End Property

  Protected Sub New()

  End Sub
End Class

''' <summary>
''' Enum一覧データ用コレクション
''' </summary>
''' <remarks></remarks>
Public Class CEnumList
  Inherits CEnumBaseList
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.CnstGrp.Acs")

#Region "実装-幕品"

  ''' <summary>
  ''' Table name plus the ID and name prefixes used for this list's records.
  ''' </summary>
  Sub New()
    m_sTblNm = "IO_CNST_GRP"
    m_sIdPrefix = "CNS"
    m_sNmPrefix = "C"

  End Sub

  ''' <summary>
  ''' New list records are CEnum instances.
  ''' </summary>
  Protected Overrides Function pGetNewRec() As CBaseElm
    Return CEnum.GetNewRec()
  End Function

#End Region
  Public Overrides Function CreateEditForm() As FBaseList
    Return Nothing
  End Function

  Public Overrides Function CreateSearchForm() As FBaseListSearch
    Return Nothing
  End Function

End Class

''' <summary>
''' 定数一覧データ
''' </summary>
''' <remarks></remarks>
Public Class CEnum
  Inherits CEnumBase
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.CnstGrp.Rec")

  ''' <summary>
  ''' Keeps only the text before the first "_" and appends the data name. "C_OLD" with "SPEED" gives
  ''' "C_SPEED", and "C_A_B" also gives "C_SPEED". A name with no "_", or one starting with "_", is
  ''' kept whole: "C1" gives "C1SPEED". For an enum the type becomes the new name itself.
  ''' </summary>
  Public Sub SetDefaultByDt(ByVal v_sDtNm As String, ByVal v_sDtType As String, ByVal v_bIsEnum As Boolean)

    If Me.Nm.IndexOf("_") > 0 Then
      Dim recSpltNm() As String = Me.Nm.Split("_"c)
      Me.Nm = recSpltNm(0) & "_"
    End If

    Me.Nm &= v_sDtNm
    Me.IsEnum = v_bIsEnum
    If Me.IsEnum = True Then
      Me.DataType = Me.Nm
    Else
      Me.DataType = v_sDtType

    End If
  End Sub

  ''' <summary>
  ''' Pairs old and new values by Key and maps every full name that changed, old to new. Values with
  ''' no matching key in the new list are not mapped. The map is then applied to the code of
  ''' behaviors that use the old group.
  ''' </summary>
  Public Overrides Sub Refactoring(ByVal v_mdlBefData As CBaseElm)
    Dim mdlBef As CEnum = DirectCast(v_mdlBefData, CEnum)
    If Me.Nm <> mdlBef.Nm OrElse Me.ValList.ChkDiff(mdlBef.ValList) = True Then
      Dim oRepList As New Util.CValSelection
      For ic As Integer = 0 To mdlBef.ValList.Count - 1
        Dim oVal As ValInf = DirectCast(mdlBef.ValList.GetElm(ic), ValInf)
        Dim oNewVal As ValInf = DirectCast(Me.ValList.GetRecByKey(oVal.Key), ValInf)
        If IsNothing(oNewVal) = False AndAlso oVal.FullNm <> oNewVal.FullNm Then
          oRepList.AddItem(oVal.FullNm, oNewVal.FullNm)
        End If
      Next

      Dim acsUsedLogic As New Models.Mdl.Behavior.CBehaviorList
      Me.MyCtrl.GetValGrpUsedLogic(mdlBef, acsUsedLogic)
      acsUsedLogic.ReplaceNmsOnCode(oRepList)
    End If
  End Sub

  ''' <summary>
  ''' Returns the index of the first value with that full name rather than a Boolean, and -1 when
  ''' none matches.
  ''' </summary>
  Public Function HasVal(ByVal v_sFullNm As String) As Integer
    For ic As Integer = 0 To Me.ValList.Count - 1
      Dim recVal As ValInf = DirectCast(Me.ValList.GetElm(ic), ValInf)
      If v_sFullNm = recVal.FullNm Then
        Return ic
      End If
    Next

    Return -1
  End Function

  ''' <summary>
  ''' A group with the same name and no value differences is always allowed. Otherwise every
  ''' behavior using the group is checked, and the first state other than MODIFY_OK is returned.
  ''' </summary>
  Public Overrides Function ChkRelatedMdlCanBeUpdated( _
      ByVal v_oPrj As CPrjInfo, _
      ByVal v_recNew As CNode) As ESharedElmState

    If Me.Nm = v_recNew.Nm Then
      Dim recNewEnum As CEnum = DirectCast(v_recNew, CEnum)
      If Me.ValList.ChkDiff(recNewEnum.ValList) = False Then
        Return ESharedElmState.MODIFY_OK
      End If
    End If

    Dim acsLogic As New CNodeList
    v_oPrj.MdlCtrl.GetValGrpUsedLogic(Me, acsLogic)

    For ic As Integer = 0 To acsLogic.Count - 1
      Dim recLogic As Behavior.CBehavior = DirectCast(acsLogic.GetElm(ic), Behavior.CBehavior)
      Dim eCanBeModify As ESharedElmState = v_oPrj.ChkRecCanBeModified(recLogic)
      If eCanBeModify <> ESharedElmState.MODIFY_OK Then
        Return eCanBeModify
      End If
    Next

    Return ESharedElmState.MODIFY_OK
  End Function

#Region "データ更新処理関連-Acs"

  Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)

    MyBase.SetInfoToNode(v_ndGroup)

  End Sub

  ''' <summary>
  ''' Requires a "CNST_DT" child that is an array node, or the cast fails. Each group node under it
  ''' becomes a CIoValInf appended to ValList in file order.
  ''' </summary>
  Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)

    MyBase.GetInfoByNode(v_ndGroup)

    Dim ndChild As CXml.NodeArray = DirectCast(v_ndGroup.GetChild("CNST_DT"), CXml.NodeArray)
    For Each ndChild2 As CXml.NodeGroup In ndChild.ChildNodes
      Dim recCnst As CIoValInf = DirectCast(CIoValInf.GetNewRec(), CIoValInf)
      recCnst.GetInfoByNode(ndChild2)
      Me.ValList.AddRec(recCnst)
    Next

  End Sub
#End Region

#Region "差分チェック"
  Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
    If MyBase.HasDiff(v_mdlData) Then Return True
    Dim mdlSrc As CEnum = DirectCast(v_mdlData, CEnum)

    Return False
  End Function

  Public Overrides Sub SetMdlLink()

  End Sub
#End Region

#Region "コピー処理"
  Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
    Dim mdlSrc As CEnum = DirectCast(v_mdlData, CEnum)

    MyBase.Copy(mdlSrc)

  End Sub
#End Region

#Region "操作関連"
  Public Overrides Function CanDelete() As Boolean
    If MyBase.CanDelete() = False Then
      Return False
    Else
      Throw New System.Exception("未対応")
    End If
  End Function

  ''' <summary>
  ''' Returns -1 when values are not auto-numbered or the list is empty. Values 0, 3 and 1 give 3;
  ''' because the start is -1, all-negative values also give -1.
  ''' </summary>
  Public Function GetMaxCnstVal() As Integer
    If Me.IsAutoNum = False Then
      Return -1
    End If

    Dim iMax As Integer = -1
    For ic As Integer = 0 To Me.ValList.Count - 1
      Dim iCnst As Integer = DirectCast(Me.ValList.GetElm(ic), ValInf).Value
      iMax = Math.Max(iMax, iCnst)
    Next

    Return iMax

  End Function

  Public Overrides Function CreateEditForm() As FBaseEdit
    Return Nothing
  End Function
#End Region

  Friend Shared Function GetNewRec() As CBaseElm
    Return New CEnum
  End Function

  Protected Overrides Function pCreateClone() As CBaseElm
    Return GetNewRec()
  End Function

  ''' <summary>
  ''' Using CIoValAcs as the value list means new values are created as CIoValInf.
  ''' </summary>
  Private Sub New()
    Me.ValList = New CIoValAcs
    m_sMdlDscn = CWordRes.Inst.ELM_NM_VALUE_GRP
  End Sub

#Region "実装-子データ"
  ''' <summary>
  ''' 子データ用クラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CIoValAcs
    Inherits CEnumBase.ValAcs
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.CnstGrp.CnstDt.Acs")

#Region "実装-幕品"
    Protected Overrides Function pGetNewRec() As CBaseElm
      Return CIoValInf.GetNewRec()
    End Function
#End Region

    ''' <summary>
    ''' Prefix for generated value names.
    ''' </summary>
    Public Sub New()
      m_sNmPrefix = "VALUE"
    End Sub

  End Class

  ''' <summary>
  ''' 子データ用クラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CIoValInf
    Inherits CEnumBase.ValInf
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.CnstGrp.CnstDt.Rec.")

    Public Overrides Sub SetMdlLink()

    End Sub

#Region "差分チェック"
    Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
      Dim mdlSrc As CIoValInf = DirectCast(v_mdlData, CIoValInf)

      Return MyBase.HasDiff(mdlSrc)
    End Function
#End Region

#Region "コピー処理"
    Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
      Dim mdlSrc As CIoValInf = DirectCast(v_mdlData, CIoValInf)

      MyBase.Copy(mdlSrc)

    End Sub

#End Region
#Region "操作関連"
    ''' <summary>
    ''' 編集画面作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CreateEditForm() As FBaseEdit
      ' A value has no form of its own. It uses its parent group's form, and gives Nothing when it
      ' has no parent.
      If IsNothing(ParentRec) = True Then
        Return Nothing
      End If

      Return ParentRec.CreateEditForm
    End Function

    ''' <summary>
    ''' Passes this value to the parent in place of v_oTag.
    ''' </summary>
    Public Overrides Function ViewEditForm(ByVal v_oTag As Object) As FBaseEdit
      If IsNothing(ParentRec) = True Then
        Return Nothing
      End If

      Return ParentRec.ViewEditForm(Me)
    End Function
#End Region

    Friend Shared Function GetNewRec() As CBaseElm
      Return New CIoValInf
    End Function

    Protected Overrides Function pCreateClone() As CBaseElm
      Return GetNewRec()
    End Function

    Private Sub New()
      m_sMdlDscn = CWordRes.Inst.ELM_NM_VALUE_GRP
    End Sub

  End Class
#End Region

End Class

''' <summary>
''' データ一覧のコレクション
''' </summary>
''' <remarks></remarks>
Public Class CDtList
  Inherits CDtBaseList
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Dt.Acs")

#Region "実装-幕品"
  Sub New()
  End Sub

  Protected Overrides Function pGetNewRec() As CBaseElm
    Return Nothing
  End Function

#End Region

  ''' <summary>
  ''' 指定された定数が使われているかを判断
  ''' </summary>
  ''' <param name="v_recCnstGrp"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function UseCnst(ByVal v_recCnstGrp As CEnumBase) As Boolean
    For i1 As Integer = 0 To Me.Count - 1
      Dim recDt As CDt = DirectCast(Me.GetElm(i1), CDt)
      If v_recCnstGrp.Equals(recDt.ValGrp) = True Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' "G.X" finds group G, then X in G's DtList; only the first two parts are used. An undotted name
  ''' is searched in each element's DtList in list order and the first match wins. Top-level
  ''' elements themselves are never returned.
  ''' </summary>
  Public Function SearchChildDtByNm(ByVal v_sNm As String) As CDtBase

    If v_sNm.IndexOf(".") > -1 Then
      Dim sNm() As String = v_sNm.Split("."c)

      Dim oStr As CDt = DirectCast(Me.GetElmByNm(sNm(0)), CDt)
      If IsNothing(oStr) = False Then
        Return DirectCast(oStr.DtList.GetElmByNm(sNm(1)), CDtBase)
      End If
      Return Nothing
    End If

    For ic As Integer = 0 To Me.Count - 1
      Dim oStr As CDt = DirectCast(Me.GetElm(ic), CDt)

      Dim oDt As CDtBase = DirectCast(oStr.DtList.GetElmByNm(v_sNm), CDtBase)
      If IsNothing(oDt) = False Then
        Return oDt
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' With a dotted name the group is found by its first part alone, without checking that the child
  ''' exists. An undotted name returns the first element whose DtList holds it.
  ''' </summary>
  Public Function SearchGrpByChildNm(ByVal v_sNm As String) As CDt
    If v_sNm.IndexOf(".") > -1 Then
      Dim sNm() As String = v_sNm.Split("."c)

      Return DirectCast(Me.GetElmByNm(sNm(0)), CDt)
    End If

    For ic As Integer = 0 To Me.Count - 1
      Dim oStr As CDt = DirectCast(Me.GetElm(ic), CDt)

      If IsNothing(DirectCast(oStr.DtList.GetElmByNm(v_sNm), CDtBase)) = False Then
        Return oStr
      End If
    Next
    Return Nothing
  End Function


End Class

End Namespace
