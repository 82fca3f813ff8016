' Models a worker placed on a DFD field. A worker holds one assigned behavior (its logic), its
' parent field, its parent worker group, an invoke condition, an exit condition, a list of local
' data flows and the data it uses. Assigning logic goes through LogicAdd, which points the
' behavior's ParentPrc back at this worker, commits it and raises LogicChanged; releasing clears
' that back-link the same way. Persistence, copying and diffing each handle the same set of
' fields. The nested InvokeCond is disabled, event-based or code-based, and only its active branch
' is copied, compared and saved.
Imports Util.CLogMgr
Imports Util.CXml.NodeTree
Imports Models.Mdl.Worker.Dt
Imports Models.Mdl.Tmg.Tsk
Imports Models.Mdl.Pos
Imports Models.Mdl.Behavior
Imports Models.Mdl.Sb

Namespace Mdl.Worker
Public Class CWorker
  Inherits CNode

  Private m_oLogger As Logger =
    CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Prc.Acs.Prc")

  '<<<<<子Coneptプロパティ群>>>>>

  'ロジック
  Private m_recLogic As CBehavior
  '親DFD
  Private m_recParentDfd As CField
  '親タスク
  Private m_recParentTask As CWorkerGroup
  '<<<<<子Coneptプロパティここまで>>>>>

  '<<<<<情報プロパティ群>>>>>

  '呼出し条件情報
  Private m_recInvokeCond As CWorker.InvokeCond
  '終了条件情報
  Private m_recExitCond As CWorker.InvokeCond

  'ローカルデータ一覧
  Private m_acsLocalDtList As New CFlowList

  '使用データ情報
  Private m_oUseDtInfo As New CUsedDt

  ''' <summary>
  ''' このワーカが使用する（選択可能な）ビヘイビア一覧
  ''' </summary>
  ''' <remarks>
  ''' 保存時には空となる
  ''' </remarks>
  Private m_acsLogicList As New CBehaviorList
  '初期化時と外部設定時にLogicからセットされ、LogicによるList要素生成の時の参照に使われる
  Private m_sLogicKeyForConvert As String = ""

  ''' <summary>
  ''' These attributes hide the property from the property grid and from designer code
  ''' serialization, so the value is saved only through SetInfoToNode and GetInfoByNode.
  ''' </summary>
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Logic() As CBehavior
    Get
      Return m_recLogic
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property ParentDfd() As CField
    Get
      Return m_recParentDfd
    End Get
    Set(ByVal value As CField)
      m_recParentDfd = value
    End Set
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property ParentTask() As CWorkerGroup
    Get
      Return m_recParentTask
    End Get
    Set(ByVal value As CWorkerGroup)
      m_recParentTask = value
    End Set
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property DtInList() As CFlowList
    Get
      Return Nothing
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property DtOutList() As CFlowList
    Get
      Return Nothing
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property InvokeInfo() As CWorker.InvokeCond
    Get
      Return m_recInvokeCond
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property ExitInfo() As CWorker.InvokeCond
    Get
      Return m_recExitCond
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property LocalDtList() As CFlowList
    Get
      Return m_acsLocalDtList
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property UseDtInfo() As CUsedDt
    Get
      Return m_oUseDtInfo
    End Get
  End Property
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property LogicList() As CBehaviorList
    Get
      Return m_acsLogicList
    End Get
  End Property
  ''' <summary>
  ''' Members such as IsDfd, PrcLogicReleaseTmp and InvokeCond.MakeCondDscn check this first, so
  ''' they never dereference a missing Logic.
  ''' </summary>
  <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property HasLogic() As Boolean
    Get
      If IsNothing(Logic) Then
        Return False
      End If
      Return True
    End Get
  End Property

  ''' <summary>
  ''' LogicAdd runs before m_recLogic is set, so LogicChanged handlers raised there still see the
  ''' previous Logic. A DFD behavior then takes the worker out of its parent task, and
  ''' GetPosAreaOnDfd needs ParentDfd to be set. The worker is committed last.
  ''' </summary>
  Public Sub LogicAssign(ByVal v_recLogic As CBehavior)
    LogicAdd(v_recLogic)

    m_recLogic = v_recLogic
    If m_recLogic.IsDfd() Then
      ChangeToNestedDfd(GetPosAreaOnDfd())
    End If
    Commit()
  End Sub
  Public Function SetNewPrcLogic() As CBehavior
    Throw New Exception("未対応")
  End Function
  ''' <summary>
  ''' If the behavior already points back at this worker, nothing is committed and no event is
  ''' raised, so calling this twice with the same behavior has no further effect.
  ''' </summary>
  Public Sub LogicAdd(ByVal v_recLogic As CBehavior)
    With v_recLogic
      If Equals(.ParentPrc) Then
        Exit Sub
      End If

      v_recLogic.ParentPrc = Me
      v_recLogic.Commit()
      NotifyLogicChanged(v_recLogic)
    End With
  End Sub
  ''' <summary>
  ''' The field is cleared before LogicRelease raises LogicChanged, so handlers already see the
  ''' worker without logic. Every behavior left in the list is then released as well.
  ''' </summary>
  Public Sub LogicFullRelease()

    Dim oPrcLogic As CBehavior = m_recLogic

    m_recLogic = Nothing

    LogicRelease(oPrcLogic)

    ResetLogicList()

    Dim lstLogic As CBehaviorList = LogicList
    For idx As Integer = 0 To lstLogic.Count - 1
      Dim oLogic As CBehavior = lstLogic.GetElm(idx)
      LogicRelease(oLogic)
    Next

    Commit()
  End Sub
  ''' <summary>
  ''' Clears the back-link, commits the behavior and then this worker, and raises LogicChanged. It
  ''' does not change m_recLogic or LogicList, so callers that drop the assigned logic must clear it
  ''' themselves.
  ''' </summary>
  Public Sub LogicRelease(ByVal v_recLogic As CBehavior)
    v_recLogic.ParentPrc = Nothing
    v_recLogic.Commit()

    Commit()
    NotifyLogicChanged(v_recLogic)
  End Sub
  ''' <summary>
  ''' Releases each other behavior in the list for which v_recLogic.ChkNmOnCode returns True for
  ''' that behavior's Id. v_recLogic itself is released last, even when it is not in the list.
  ''' </summary>
  Public Sub LogicReleaseWihChildren(ByVal v_recLogic As CBehavior)
    ResetLogicList()

    Dim acsLogic As CBehaviorList = LogicList
    For idx As Integer = 0 To acsLogic.Count - 1
      Dim recLogic As CBehavior = acsLogic.GetElm(idx)
      If Not v_recLogic.Equals(recLogic) Then
        If v_recLogic.ChkNmOnCode(recLogic.Id) Then
          LogicRelease(recLogic)
        End If
      End If
    Next

    LogicRelease(v_recLogic)
  End Sub
  ''' <summary>
  ''' Detaches the logic only in memory: it leaves the list and the field, but its ParentPrc still
  ''' points here and nothing is committed, so PrcLogicAddTmp can restore it.
  ''' </summary>
  Public Sub PrcLogicReleaseTmp()
    If Not HasLogic Then
      Exit Sub
    End If

    Dim oLogicSaved As CBehavior = Logic
    LogicList.RemoveRec(Logic)
    m_recLogic = Nothing

    NotifyLogicChanged(oLogicSaved)
  End Sub
  ''' <summary>
  ''' When the behavior came from PrcLogicReleaseTmp, its back-link still points here, so LogicAdd
  ''' does nothing. The field is set directly, and no commit or event follows.
  ''' </summary>
  Public Sub PrcLogicAddTmp(ByVal v_recLogic As CBehavior)
    LogicList.AddRec(v_recLogic)
    m_recLogic = v_recLogic
    LogicAdd(v_recLogic)
  End Sub
  ''' <summary>
  ''' The behavior argument is not passed on; handlers receive only this worker.
  ''' </summary>
  Public Sub NotifyLogicChanged(ByVal v_recLogic As CBehavior)
    RaiseEvent LogicChanged(Me)
  End Sub
  ''' <summary>
  ''' The rebuilt list starts with the assigned logic, if there is one, at index 0.
  ''' </summary>
  Public Sub ResetLogicList()
    m_acsLogicList.ClearRec()

    If HasLogic Then
      m_acsLogicList.AddRec(Logic)
    End If

    Throw New Exception("未対応")
  End Sub
  Public Function IsDfd() As Boolean
    If IsNothing(Logic) Then
      Return False
    Else
      Return Logic.IsDfd()
    End If
  End Function
  Public Function AddLocalDt() As CDt
    Throw New Exception("未対応")
  End Function
  ''' <summary>
  ''' Order: the flow leaves the list, its data entity is deleted, the used-data info drops the
  ''' entity and is notified, and then LocalDtChanged is raised.
  ''' </summary>
  Public Sub RemoveLocalDt(ByVal v_recFlow As CFlow)
    LocalDtList.RemoveRec(v_recFlow)
    v_recFlow.DtEntity.DeleteOprt()
    UseDtInfo.RemoveLocalDt(v_recFlow.DtEntity)
    UseDtInfo.NotifyDtChanged()

    RaiseEvent LocalDtChanged(Me)
  End Sub
  ''' <summary>
  ''' The group returned by ChangeToGrp replaces the original entry in the used-data info.
  ''' LocalDtList itself is not changed here.
  ''' </summary>
  Public Function ChangeLocalDtToGrp(ByVal v_recDt As CDt) As CDt
    Dim recGrp As CDt = v_recDt.ChangeToGrp()

    UseDtInfo.RemoveLocalDt(v_recDt)
    UseDtInfo.AddLocalDt(recGrp)
    UseDtInfo.NotifyDtChanged()

    RaiseEvent LocalDtChanged(Me)

    Return recGrp
  End Function

  Public Overrides Sub InitOprt()
    MyBase.InitOprt()

    SetNewPrcLogic()

    InitTask()
  End Sub
  ''' <summary>
  ''' A worker always starts in the controller's resident task. CorrectImportInfo reapplies this
  ''' after an import.
  ''' </summary>
  Public Sub InitTask()
    ParentTask = MyCtrl.GetResidentTask()
  End Sub
  Public Sub ChangeTmg(ByVal v_eTmgKind As CWorkerGroup.ETmgKind)
  End Sub

  Public Event LogicChanged(ByVal v_recPrc As CWorker)
  Public Event LocalDtChanged(ByVal v_recPrc As CWorker)

  ''' <summary>
  ''' The copy gets its own duplicated logic through LogicAssign, which makes the copy that
  ''' duplicate's ParentPrc. If the duplicate is a DFD behavior, the copy also leaves its parent
  ''' task. Its local data list is cleared and refilled with a duplicate of each local element.
  ''' </summary>
  Public Overrides Function MakeCopyDataAndAdd() As CNode
    Dim recNewPrc As CWorker = MyBase.MakeCopyDataAndAdd()

    With recNewPrc
      If Not IsNothing(Logic) Then
        .LogicAssign(Logic.MakeCopyDataAndAdd)
      End If

      .LocalDtList.ClearRec()
      With LocalDtList
        For idx As Integer = 0 To .Count - 1
          Dim dtn As Models.Mdl.Worker.Dt.CDtBase = .GetElm(idx)
          recNewPrc.LocalDtList.AddRec(dtn.MakeCopyDataAndAdd)
        Next
      End With
    End With

    Return recNewPrc
  End Function

  ''' <summary>
  ''' Returns the sum of the replacement counts in the two condition codes, without calling the
  ''' base. For example, 2 in the exit code and 1 in the invoke code give 3. Event lists are not
  ''' searched.
  ''' </summary>
  Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, _
                                           ByVal v_sReplace As String) As Integer
    Return ExitInfo.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
           InvokeInfo.ReplaceMdlInfo(v_sSearch, v_sReplace)
  End Function
  ''' <summary>
  ''' While the parent field is open in an editor, the rectangle is taken from the editing form's
  ''' working CField, so moves not yet saved are included. Otherwise the stored position list is
  ''' used. ParentDfd must not be Nothing.
  ''' </summary>
  Public Function GetPosAreaOnDfd() As CRect
    If ParentDfd.IsEditing Then
      Return CType(ParentDfd.EditingForm.DataInfo, CField).PrcPosList.GetRecByLinkData(Me)
    End If
    Return ParentDfd.PrcPosList.GetRecByLinkData(Me)
  End Function
  Public Function MakeStdListWithStdElm() As CBaseList
    Dim recList As New CBaseList
    Throw New Exception("未対応")
  End Function
  Public Sub GetUsingLogicOnCode(ByVal v_sCode As String, _
                                 ByVal v_acsMdlList As CBaseList)
    Throw New Exception("未対応")
  End Sub

  ''' <summary>
  ''' The used-data info is cleared first. It is then rebuilt in this order: data classified by the
  ''' given area, this worker's local data, and finally the standard elements.
  ''' </summary>
  Public Sub ResetUseDtInfo(ByVal v_recArea As Models.Mdl.Pos.CRect)
    With m_oUseDtInfo
      .Clear()
      .ClassifyDt(v_recArea)

      .SetLocalDt(LocalDtList)
      ResetUseStdInfo()
    End With
  End Sub
  Public Sub ResetUseStdInfo()
    m_oUseDtInfo.StdElmList.ClearRec()
    m_oUseDtInfo.SetStd(MakeStdListWithStdElm)
  End Sub

  ''' <summary>
  ''' After import, the parent task is set again to the controller's resident task.
  ''' </summary>
  Friend Overrides Sub CorrectImportInfo()
    MyBase.CorrectImportInfo()
    InitTask()
  End Sub

  ''' <summary>
  ''' Linked records are written as keys under LOGIC, PARENT_DFD_ID and PARENT_TASK_ID. The
  ''' conditions become nested groups, and the local list is written as keys. The constructor
  ''' creates both conditions, so they are not Nothing here.
  ''' </summary>
  Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
    MyBase.SetInfoToNode(v_ndGroup)

    pSetInfoToXmlNodeAsKey(v_ndGroup, m_recLogic, "LOGIC")
    pSetInfoToXmlNodeAsKey(v_ndGroup, m_recParentDfd, "PARENT_DFD_ID")
    pSetInfoToXmlNodeAsKey(v_ndGroup, m_recParentTask, "PARENT_TASK_ID")

    With v_ndGroup
      m_recInvokeCond.SetInfoToNode(.AddGroup("INVOKE_INFO"))
      m_recExitCond.SetInfoToNode(.AddGroup("EXIT_INFO"))

      .AddChild(m_acsLocalDtList.SetMdlKeyToXmlNode("LOCAL_DT_LST"))
    End With
  End Sub

  ''' <summary>
  ''' A LOGIC key is read when present; otherwise an IN_PRC key is read. A TIMING key is also read,
  ''' although SetInfoToNode does not write one. A missing condition group keeps the constructor
  ''' defaults: disabled, event-based, AND.
  ''' </summary>
  Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
    MyBase.GetInfoByNode(v_ndGroup)

    With v_ndGroup
      If .ChildExists("LOGIC") Then
        pAddKeyFromXml(v_ndGroup, "LOGIC")
      Else
        pAddKeyFromXml(v_ndGroup, "IN_PRC")
      End If

      pAddKeyFromXml(v_ndGroup, "PARENT_DFD_ID")
      pAddKeyFromXml(v_ndGroup, "PARENT_TASK_ID")
      pAddKeyFromXml(v_ndGroup, "TIMING")

      If .ChildExists("INVOKE_INFO") Then
        m_recInvokeCond.GetInfoByNode(.GetChild("INVOKE_INFO"))
      End If
      If .ChildExists("EXIT_INFO") Then
        m_recExitCond.GetInfoByNode(.GetChild("EXIT_INFO"))
      End If
      If .ChildExists("LOCAL_DT_LST") Then
        m_acsLocalDtList.GetMdlKey(v_ndGroup, "LOCAL_DT_LST")
        Throw New Exception("未対応")
      End If
    End With
  End Sub
  Public Overrides Sub SetMdlLink()
    Dim oMdlCtrl As CCtlr = MyCtrl

    If pGetLinkKey("LOGIC").Length = 0 Then pGetLinkKey("IN_PRC")

    Throw New Exception("未対応")
  End Sub

  ''' <summary>
  ''' Resolves the logic key kept for conversion against the given list. An empty key leaves
  ''' m_recLogic unchanged.
  ''' </summary>
  Public Sub SetLogicLinkForConvert(ByVal v_acsLogicList As CBehaviorList)
    If m_sLogicKeyForConvert.Length > 0 Then
      m_recLogic = v_acsLogicList.GetRecByKey(m_sLogicKeyForConvert)
    End If
  End Sub

  Public Overrides Function SearchLink(ByVal v_sKey As String) As CBaseElm
    Throw New Exception("未対応")
  End Function
  ''' <summary>
  ''' After the base check, compares the parent task, both conditions and the local data list, and
  ''' returns True at the first difference. Logic and ParentDfd are not compared here.
  ''' </summary>
  Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
    If MyBase.HasDiff(v_mdlData) Then
      Return True
    End If

    With CType(v_mdlData, CWorker)
      If Not pMdlEqualChk(.m_recParentTask, m_recParentTask) Then
        Return True
      End If
      If m_recInvokeCond.HasDiff(.m_recInvokeCond) Then
        Return True
      End If
      If m_recExitCond.HasDiff(.m_recExitCond) Then
        Return True
      End If

      If m_acsLocalDtList.ChkDiff(.m_acsLocalDtList) Then
        Return True
      End If

    End With

    Return False
  End Function
  ''' <summary>
  ''' When the parent task changes, the old task and then the new one must each be modifiable, and
  ''' the first state other than MODIFY_OK is returned. A rename is decided by whether the logic can
  ''' be modified. Example: same task, new name, no logic gives MODIFY_OK.
  ''' </summary>
  Public Overrides Function ChkRelatedMdlCanBeUpdated(v_oPrj As CPrjInfo, v_recNew As CNode) As ESharedElmState
    Dim eState As ESharedElmState = ESharedElmState.MODIFY_OK
    With CType(v_recNew, CWorker)
      If Not Object.Equals(ParentTask, .ParentTask) Then
        If Not IsNothing(ParentTask) Then eState = v_oPrj.ChkRecCanBeModified(ParentTask)
        If eState <> ESharedElmState.MODIFY_OK Then
          Return eState
        End If

        If Not IsNothing(.ParentTask) Then eState = v_oPrj.ChkRecCanBeModified(.ParentTask)
        If eState <> ESharedElmState.MODIFY_OK Then
          Return eState
        End If

        Throw New Exception("未対応")
      End If

      If Nm <> .Nm Then
        If HasLogic Then
          eState = v_oPrj.ChkRecCanBeModified(Logic)
          Return eState
        End If
      End If
    End With
    Return eState
  End Function
  '<<<<<メンバリスト>>>>>

  Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
    ' Copies from this instance into v_mdlData, so the argument is the target. Logic, field and
    ' task are shared by reference, while the conditions are copied value by value through
    ' InvokeCond.Copy.
    MyBase.Copy(v_mdlData)

    With CType(v_mdlData, CWorker)
      .m_recLogic = m_recLogic

      .m_recParentDfd = m_recParentDfd

      .m_recParentTask = m_recParentTask

      m_recInvokeCond.Copy(.m_recInvokeCond)
      m_recExitCond.Copy(.m_recExitCond)

      m_acsLocalDtList.Clone(.m_acsLocalDtList)
    End With
  End Sub

  ''' <summary>
  ''' Private constructor; instances come from GetNewRec. Both conditions are created here, and
  ''' serialization, Copy and HasDiff dereference them without null checks.
  ''' </summary>
  Private Sub New()
    m_recInvokeCond = CWorker.InvokeCond.GetNewRec()
    m_recExitCond = CWorker.InvokeCond.GetNewRec()
    m_sMdlDscn = CWordRes.Inst.WORKER
  End Sub
  ''' <summary>
  ''' Does nothing while the controller is loading. LogicRelease leaves m_recLogic set, so Logic
  ''' still refers to the released behavior below. Its open editor is closed without the usual
  ''' check, and the behavior is deleted.
  ''' </summary>
  Public Overrides Sub DeleteOprt()
    If MyCtrl.Loding Then
      Exit Sub
    End If

    If Not IsNothing(Logic) Then
      LogicRelease(Logic)
      With Logic
        If .IsEditing Then
          .EditingForm.CloseWithoutChk()
        End If
        .DeleteOprt()
      End With
    End If
    Throw New Exception("未対応")
  End Sub
  ''' <summary>
  ''' When the incoming parent task differs, that task is told about this worker together with the
  ''' current task, before the base update runs. An incoming ParentTask of Nothing is not notified.
  ''' </summary>
  Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
    With CType(v_mdlUpdateInfo, CWorker).m_recParentTask
      If Not IsNothing(CType(v_mdlUpdateInfo, CWorker).m_recParentTask) AndAlso Not .Equals(m_recParentTask) Then
        .AddPrcAndDfdUpdate(Me, m_recParentTask)
      End If
    End With

    Return MyBase.UpdateOprt(v_mdlUpdateInfo)
  End Function

  ''' <summary>
  ''' Without a parent task this does nothing. Otherwise the task drops this worker, the link is
  ''' cleared and the worker is committed.
  ''' </summary>
  Public Sub ChangeToNestedDfd(ByVal v_recPosArea As CRect)
    If IsNothing(ParentTask) Then
      Exit Sub
    End If

    ParentTask.RemovePrcAndDfdUpdate(Me)
    ParentTask = Nothing
    Commit()
  End Sub
  ''' <summary>
  ''' A worker without logic adds an error that names its parent field and makes the result False.
  ''' Otherwise the base result is returned.
  ''' </summary>
  Public Overrides Function ChkForGen(ByVal v_oChkCtrl As Models.CodeGen.CChk) As Boolean
    Dim blnRet As Boolean = MyBase.ChkForGen(v_oChkCtrl)

    If IsNothing(Logic) Then
      v_oChkCtrl.AddErrMsg(Me, CCodeGenMsgRes.NO_LOGIC_IN_PROC, ParentDfd)
      blnRet = False
    End If

    Return blnRet
  End Function
  Public Overrides Function CreateEditForm() As FBaseEdit
    Return Nothing
  End Function
  Friend Shared Function GetNewRec() As CBaseElm
    Return New CWorker()
  End Function
  ''' <summary>
  ''' Adds the worker label row and a blank row before the base rows.
  ''' </summary>
  Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
    v_oRootNode.AddChild(CWordRes.Inst.WORKER, "")
    v_oRootNode.AddChild("", "")
    MyBase.pSetDscnTree(v_oRootNode)
  End Sub
  Protected Overrides Function pCreateClone() As CBaseElm
    Return GetNewRec()
  End Function
  Public Overrides Function DbgGetDumpData() As String
    Dim strRet As String = ""
    strRet &= "(ProcName) = [" & Nm & "]" & vbCrLf
    Return strRet
  End Function

#Region "『内部定義』"

#Region "[コード生成補助情報]"

  ''' <summary>
  ''' A condition is disabled, event-based (event list joined by AND or OR) or code-based
  ''' (CondCode). Defaults are disabled, event-based and AND.
  ''' </summary>
  Public Class InvokeCond
    Inherits CBaseElm

    Private m_bIsEnable As Boolean = False
    Private m_bIsEvent As Boolean = True

    '状態
    Private m_eEventCondKind As CComEnumValue.AndOr = CComEnumValue.AndOr.KindAnd
    Private m_lstEventList As New CDtList

    Private m_sCondCode As String = ""

    Public Property IsEnable() As Boolean
      Get
        Return m_bIsEnable
      End Get
      Set(ByVal v_bValue As Boolean)
        m_bIsEnable = v_bValue
      End Set
    End Property
    Public Property IsEvent() As Boolean
      Get
        Return m_bIsEvent
      End Get
      Set(ByVal v_bValue As Boolean)
        m_bIsEvent = v_bValue
      End Set
    End Property
    Public Property EventCondKind() As CComEnumValue.AndOr
      Get
        Return m_eEventCondKind
      End Get
      Set(ByVal value As CComEnumValue.AndOr)
        m_eEventCondKind = value
      End Set
    End Property
    Public ReadOnly Property EventList() As CDtList
      Get
        Return m_lstEventList
      End Get
    End Property
    Public Property CondCode() As String
      Get
        Return m_sCondCode
      End Get
      Set(ByVal value As String)
        m_sCondCode = value
      End Set
    End Property

    ''' <summary>
    ''' A disabled condition gives an empty string. An event condition joins the event names and
    ''' passes True for AND. Otherwise the raw CondCode is returned.
    ''' </summary>
    Public Function MakeCondCode() As String
      Dim strRet As String = ""

      If IsEnable Then
        If IsEvent Then
          strRet = EventList.MakeNmJoinedCode(EventCondKind = CComEnumValue.AndOr.KindAnd)
        Else
          strRet = CondCode
        End If
      End If

      Return strRet
    End Function
    ''' <summary>
    ''' Code mode needs the worker's logic to render the view text; without logic the result is
    ''' empty.
    ''' </summary>
    Public Function MakeCondDscn(ByVal v_recPrc As CWorker) As String
      Dim strRet As String = ""

      If IsEnable Then
        If IsEvent Then
          strRet = EventList.MakeTitleJoinedDscn(EventCondKind = CComEnumValue.AndOr.KindAnd)
        Else
          If v_recPrc.HasLogic Then
            strRet = v_recPrc.Logic.MakeViewCode(CondCode)
          End If
        End If
      End If

      Return strRet
    End Function

    ''' <summary>
    ''' Only CondCode is searched, and it is reassigned only when at least one replacement was made.
    ''' </summary>
    Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, _
                                             ByVal v_sReplace As String) As Integer
      Dim strRepRet As String = ""
      Dim intRepCount As Integer = pSearchStrRep(CondCode, v_sSearch, v_sReplace, strRepRet)
      If intRepCount > 0 Then
        CondCode = strRepRet
      End If

      Return intRepCount
    End Function

    ''' <summary>
    ''' The target's event list is always cleared, and then only the active branch is copied.
    ''' Example: an enabled code-mode source gives the target IsEvent False and its CondCode, but
    ''' leaves the target's EventCondKind unchanged and its list empty.
    ''' </summary>
    Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
      MyBase.Copy(v_mdlData)

      With CType(v_mdlData, CWorker.InvokeCond)
        .m_bIsEnable = m_bIsEnable

        .m_lstEventList.ClearRec()

        If .m_bIsEnable Then
          .m_bIsEvent = m_bIsEvent
          If .m_bIsEvent Then
            m_lstEventList.Clone(.m_lstEventList)
            .m_eEventCondKind = m_eEventCondKind
          Else
            .m_sCondCode = m_sCondCode
          End If
        End If
      End With
    End Sub
    ''' <summary>
    ''' Fields of the inactive branch are ignored, so two disabled conditions with different codes
    ''' compare as equal.
    ''' </summary>
    Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
      If MyBase.HasDiff(v_mdlData) Then
        Return True
      End If

      With CType(v_mdlData, CWorker.InvokeCond)
        If m_bIsEnable <> .m_bIsEnable Then
          Return True
        End If
        If m_bIsEvent <> .m_bIsEvent Then
          Return True
        End If

        If Not m_bIsEnable Then
          Return False
        End If

        If m_bIsEvent Then
          If m_lstEventList.ChkDiff(.m_lstEventList) Then
            Return True
          End If
          If m_eEventCondKind <> .m_eEventCondKind Then
            Return True
          End If
        Else
          If m_sCondCode <> .m_sCondCode Then
            Return True
          End If
        End If
      End With

      Return False
    End Function
    ''' <summary>
    ''' Writes only the fields of the active branch, in the same order GetInfoByNode reads them
    ''' back.
    ''' </summary>
    Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
      MyBase.SetInfoToNode(v_ndGroup)

      With v_ndGroup
        .AddData("IS_ENABLE", m_bIsEnable)
        If m_bIsEnable Then
          .AddData("IS_EVENT", m_bIsEvent)
          If m_bIsEvent Then
            .AddChild(m_lstEventList.SetMdlKeyToXmlNode("EVENT_LIST"))
            .AddData("EVENT_COND_KIND", m_eEventCondKind)
          Else
            .AddData("COND_CODE", m_sCondCode)
          End If
        End If
      End With
    End Sub
    ''' <summary>
    ''' IS_ENABLE must be present. Fields of the branch that was not saved keep their current
    ''' values.
    ''' </summary>
    Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
      MyBase.GetInfoByNode(v_ndGroup)

      With v_ndGroup
        m_bIsEnable = .GetChildVal("IS_ENABLE")
        If m_bIsEnable Then
          m_bIsEvent = .GetChildVal("IS_EVENT")
          If m_bIsEvent Then
            m_lstEventList.GetMdlKey(v_ndGroup, "EVENT_LIST")
            m_eEventCondKind = .GetChildVal("EVENT_COND_KIND")
          Else
            m_sCondCode = .GetChildVal("COND_CODE")
          End If
        End If
      End With
    End Sub
    Public Overrides Sub SetMdlLink()
    End Sub
    ''' <summary>
    ''' Links the loaded event keys only when the condition is enabled and event-based, matching
    ''' what GetInfoByNode loaded.
    ''' </summary>
    Public Sub SetEventListLink(ByVal v_acsEventList As CDtList)
      If m_bIsEnable AndAlso m_bIsEvent Then
        m_lstEventList.GetLinkMdl(v_acsEventList)
      End If
    End Sub

    Public Overrides Function CreateEditForm() As FBaseEdit
      Return Nothing
    End Function

    Friend Shared Function GetNewRec() As CBaseElm
      Return New CWorker.InvokeCond
    End Function
    Protected Overloads Overrides Function pCreateClone() As CBaseElm
      Return GetNewRec()
    End Function

    Private Sub New()
    End Sub
  End Class

#End Region

#End Region

End Class
End Namespace
