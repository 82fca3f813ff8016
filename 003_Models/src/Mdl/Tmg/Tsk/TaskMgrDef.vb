' Manages the task records (CWorkerGroup) that group workers and define when they run.
' CWorkerGroupList creates tasks whose defaults depend on whether a resident FULL_TIME task
' already exists. It also finds or adds tasks by timing kind or by fixed special names, and
' answers whether any polling-style task exists. Each CWorkerGroup owns its timing kind, execution
' mode, priority text, interval and offset settings, and a list of position records that link its
' workers. Its timing node is stored as a key in XML and resolved later by SetMdlLink, and moving
' a worker between tasks goes through AddPrcAndDfdUpdate, which commits both tasks.
Imports Util
Imports Util.CXml
Imports Util.CLogMgr
Imports Util.CLogMgr.ETraceIO

Namespace Mdl.Tmg.Tsk
    Public Class CWorkerGroupList
        Inherits CNodeList
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Ex.Task.Acs")
        Private m_recPollingTask As CWorkerGroup = Nothing

        ''' <summary>
        ''' Sets the table name and the id and name prefixes that the base list works with.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_sTblNm = "EX_TASK"
            m_sIdPrefix = "TSK"
            m_sNmPrefix = "T"
        End Sub

        '新規タスク作成
        Public Function CreateNewTask() As CBaseElm
            Dim oPrj As CPrjInfo = MyCtrl.MyPrj
            Dim recNewTask As CWorkerGroup = DirectCast(CWorkerGroup.GetNewRec(), CWorkerGroup)
            With recNewTask
                .InitOprt()
                ' The first task of a list becomes the resident FULL_TIME task at the Lowest
                ' level. Once a resident task exists, new tasks are INTERVAL tasks with an
                ' interval of 10 in Msec and priority IntLowest. The record is only created here,
                ' not added to the list or committed.
                If Not IsNothing(GetResidentTask()) Then
                    .TmgKind = CWorkerGroup.ETmgKind.INTERVAL
                    .Priority = oPrj.IntLvlRng.IntLowest
                    ' The number 10 is assigned to a String property, so it is stored as the text
                    ' "10".
                    .IntervalInfo.Time = 10
                    .IntervalInfo.Unit = CComEnumValue.TimeUnit.Msec
                Else
                    .TmgKind = CWorkerGroup.ETmgKind.FULL_TIME
                    .Priority = oPrj.IntLvlRng.Lowest
                    .Nm = NmPrefix & "_Resident"
                    .Dscn = CWordRes.Inst.RESIDENT_TASK
                End If
            End With

            Return recNewTask
        End Function

        ''' <summary>
        ''' Works by name: a task named NmPrefix_v_sNm is returned as found, otherwise a new TRIGGER
        ''' task flagged special is added and committed. If no resident task exists yet,
        ''' CreateNewTask took its resident branch, so the new task keeps priority Lowest while its
        ''' name and description are replaced.
        ''' </summary>
        Public Function AddSpecialTask(ByVal v_sNm As String, _
                                    ByVal v_sDscn As String) As CWorkerGroup
            Dim sNm As String = NmPrefix & "_" & v_sNm
            Dim recOwnTask As CWorkerGroup = GetElmByNm(sNm)
            If Not IsNothing(recOwnTask) Then Return recOwnTask


            recOwnTask = CreateNewTask()
            With recOwnTask
                .Nm = sNm
                .Dscn = v_sDscn
                .IsSpecialTask = True
                .TmgKind = CWorkerGroup.ETmgKind.TRIGGER
            End With
            Me.AddRec(recOwnTask)
            recOwnTask.Commit()
            Return recOwnTask
        End Function

        ''' <summary>
        ''' Returns the first FULL_TIME task in list order, or Nothing.
        ''' </summary>
        Public Function GetResidentTask() As CWorkerGroup
            For I As Integer = 0 To Me.Count - 1
                Dim recTsk As CWorkerGroup = Me.GetElm(I)
                If recTsk.IsResidentTask Then Return recTsk
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the first task of the given kind, or else creates one, adds it to the list
        ''' without Commit, and returns it. For INTERVAL the empty branch keeps the interval from
        ''' CreateNewTask; other kinds get empty text and unit -1. When no resident task existed,
        ''' the created record still carries the resident name and description set by CreateNewTask.
        ''' </summary>
        Public Function GetTaskByTmgKind(ByVal v_eKind As CWorkerGroup.ETmgKind) As CWorkerGroup
            Dim recTskChk As CWorkerGroup = Nothing

            For I As Integer = 0 To Me.Count - 1
                recTskChk = Me.GetElm(I)
                If recTskChk.TmgKind = v_eKind Then Return recTskChk
            Next

            recTskChk = CreateNewTask()
            With recTskChk
                .TmgKind = v_eKind
                If v_eKind = CWorkerGroup.ETmgKind.INTERVAL Then
                Else
                    .IntervalInfo.Time = ""
                    .IntervalInfo.Unit = CType(-1, CComEnumValue.TimeUnit)
                End If
            End With
            Me.AddRec(recTskChk)
            Return recTskChk
        End Function

        ''' <summary>
        ''' True if a resident task has at least one worker, or any other task has TaskExecMode
        ''' value 0. Resident tasks without workers are skipped rather than ending the search.
        ''' </summary>
        Public Function HasPollingTask() As Boolean
            For I As Integer = 0 To Me.Count - 1
                Dim recTask As CWorkerGroup = Me.GetElm(I)
                If recTask.IsResidentTask Then
                    If recTask.PrcList.Count = 0 Then
                        Continue For
                    Else
                        Return True
                    End If
                ElseIf (recTask.TaskExecMode = 0) Then
                    Return True
                End If
            Next

            Return False
        End Function

        Public Sub ChkEmpTaskAndDel()
            Throw New Exception("未対応")
        End Sub

        ''' <summary>
        ''' Clears every task's Timing reference. Afterwards ChkForGen reports a missing timing for
        ''' each non-special task unless that check is switched off.
        ''' </summary>
        Public Sub ResetTaskTiming()
            For I As Integer = 0 To Me.Count - 1
                With CType(Me.GetElm(I), CWorkerGroup)
                    .Timing = Nothing
                End With
            Next
        End Sub

        ''' <summary>
        ''' Looks up the name that AddSpecialTask builds for "MouseEvent", and GetKeyEventTask does
        ''' the same for "KeyEvent".
        ''' </summary>
        Public Function GetMouseEventTask() As CWorkerGroup
            Return GetElmByNm(NmPrefix & "_MouseEvent")
        End Function

        Public Function GetKeyEventTask() As CWorkerGroup
            Return GetElmByNm(NmPrefix & "_KeyEvent")
        End Function


        ''' <summary>
        ''' Repeat calls return the same record, because AddSpecialTask checks the name first.
        ''' </summary>
        Public Function AddMouseEventTask() As CWorkerGroup
            Dim oWordRes As CWordRes = CWordRes.Inst
            Return AddSpecialTask("MouseEvent", oWordRes.TASK_MOUSE)
        End Function

        Public Function AddKeyEventTask() As CWorkerGroup
            Dim oWordRes As CWordRes = CWordRes.Inst
            Return AddSpecialTask("KeyEvent", oWordRes.TASK_KEY)
        End Function

        ''' <summary>
        ''' Factory the base list uses for new records; CWorkerGroup's constructor is private, so
        ''' records come from GetNewRec.
        ''' </summary>
        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CWorkerGroup.GetNewRec()
        End Function
    End Class

    Public Class CWorkerGroup
        Inherits CNode
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Ex.Task.Rec")
        Public Enum ETmgKind
            FULL_TIME
            INTERVAL
            TRIGGER
        End Enum

        ''' <summary>
        ''' With this default, a fresh record counts as resident and special until TmgKind is
        ''' changed.
        ''' </summary>
        Private m_eTmgKind As ETmgKind = ETmgKind.FULL_TIME
        Private m_eTaskExecMode As CComEnumValue.TaskExecMode =
                    CComEnumValue.TaskExecMode.Interrupt

        Private m_recInterval As New CSubTimeUnit
        ''' <summary>
        ''' Priority is kept as text. Here it is only shown by MakeViewPriDscn; CompPriority does
        ''' not read it.
        ''' </summary>
        Private m_sPriority As String = "0"
        ''' <summary>
        ''' Position records, each linking one worker through LinkData. AddPrc and
        ''' RemovePrcAndDfdUpdate maintain this list.
        ''' </summary>
        Private m_acsPrcPosList As New Mdl.Pos.CRectList
        Private m_bIsEvntAutoClear As Boolean = True '毎スキャン時の処理開始前に イベントをクリアする
        ''' <summary>
        ''' Timing node resolved from a stored key in SetMdlLink. ChkForGen requires it for tasks
        ''' that are not special.
        ''' </summary>
        Private m_recTiming As CNode
        Private m_recTimingOffset As New CSubTimingOffset
        Private m_bIsSpecialTask As Boolean = False 'MouseEvent, KeyEvent

        Private Sub New()
            MyBase.New()
            m_sMdlDscn = CWordRes.Inst.ELM_NM_TASK
        End Sub

        Public Property TmgKind() As ETmgKind
            Get
                Return m_eTmgKind
            End Get
            Set(ByVal Value As ETmgKind)
                m_eTmgKind = Value
            End Set
        End Property

        Public Property TaskExecMode() As CComEnumValue.TaskExecMode
            Get
                Return m_eTaskExecMode
            End Get
            Set(ByVal Value As CComEnumValue.TaskExecMode)
                m_eTaskExecMode = Value
            End Set
        End Property

        Public ReadOnly Property IntervalInfo() As CSubTimeUnit
            Get
                Return m_recInterval
            End Get
        End Property

        Public Property Priority() As String
            Get
                Return m_sPriority
            End Get
            Set(ByVal Value As String)
                m_sPriority = Value
            End Set
        End Property

        Public Property Timing() As CNode
            Get
                Return m_recTiming
            End Get
            Set(ByVal Value As CNode)
                m_recTiming = Value
            End Set
        End Property

        Public ReadOnly Property TimingOffset() As CSubTimingOffset
            Get
                Return m_recTimingOffset
            End Get
        End Property

        Public ReadOnly Property PrcList() As Mdl.Pos.CRectList
            Get
                Return Me.m_acsPrcPosList
            End Get
        End Property

        Public Property IsEvntAutoClear() As Boolean '毎スキャン時の処理開始前に イベントをクリアする
            Get
                Return m_bIsEvntAutoClear
            End Get
            Set(ByVal Value As Boolean)
                m_bIsEvntAutoClear = Value
            End Set
        End Property
        Public ReadOnly Property IsResidentTask() As Boolean
            Get
                If TmgKind = ETmgKind.FULL_TIME Then Return True
                Return False
            End Get
        End Property

        ''' <summary>
        ''' A FULL_TIME task counts as special whatever the stored flag holds, so the resident task
        ''' is exempt from the timing check in ChkForGen. The setter only changes the stored flag,
        ''' and that flag is what SetInfoToNode persists.
        ''' </summary>
        Public Property IsSpecialTask() As Boolean
            Get
                If TmgKind = ETmgKind.FULL_TIME Then Return True
                Return m_bIsSpecialTask
            End Get
            Set(ByVal value As Boolean)
                m_bIsSpecialTask = value
            End Set
        End Property

        Public ReadOnly Property TmgKindDscn() As String
            Get
                Return TmgKindDscn(m_eTmgKind)
            End Get
        End Property

        ''' <summary>
        ''' Matches on the enum name text; a value outside the three members gives "".
        ''' </summary>
        Public ReadOnly Property TmgKindDscn(ByVal v_eKind As ETmgKind) As String
            Get
                Dim sRet As String = ""
                With v_eKind
                    Select Case .ToString
                        Case ETmgKind.FULL_TIME.ToString
                            sRet = CComWordRes.Inst.RESIDENT()
                        Case ETmgKind.INTERVAL.ToString
                            sRet = CWordRes.Inst.INTERVAL
                        Case ETmgKind.TRIGGER.ToString
                            sRet = CWordRes.Inst.TASK_ATTR_TRIGGER_DRIVEN
                    End Select
                End With

                Return sRet
            End Get
        End Property

        ''' <summary>
        ''' A negative execution mode shows as empty text instead of looking up a description.
        ''' </summary>
        Public ReadOnly Property NotifyModeDscn() As String
            Get
                Return If(Me.m_eTaskExecMode < 0, "", _
                    CMainCtrl.GetEnumDscn(CComEnumValue.EEnumKind.TASK_EXEC_MODE, CInt(Me.m_eTaskExecMode)))
            End Get
        End Property

        ''' <summary>
        ''' INTERVAL shows the interval text, a CRLF, then the priority; with priority "3" the last
        ''' part is "(P:3)". TRIGGER gives "Interrupt (P:3)", and any other kind gives "FullTime".
        ''' </summary>
        Public Function MakeViewDscn() As String
            If Me.TmgKind = ETmgKind.INTERVAL Then
                Return Me.IntervalInfo.ViewDscn(True) + vbCrLf + _
                       Me.MakeViewPriDscn
            ElseIf Me.TmgKind = ETmgKind.TRIGGER Then
                Return "Interrupt " & Me.MakeViewPriDscn
            Else
                Return "FullTime"
            End If
        End Function

        Public Function MakeViewPriDscn() As String
            Return "(P:" & Me.Priority & ")"
        End Function

        Private m_recLinkPosTmp As Mdl.Pos.CFigure
        Public Property LinkPosTmp() As Mdl.Pos.CFigure
            Get
                Return m_recLinkPosTmp
            End Get
            Set(ByVal value As Mdl.Pos.CFigure)
                m_recLinkPosTmp = value
            End Set
        End Property
        Public Function GetPosOnDfd() As Mdl.Pos.CFigure
            Throw New Exception("未対応")
        End Function

        ''' <summary>
        ''' Creates an initialised position record linked to the worker and appends it. It neither
        ''' commits nor sets the worker's ParentTask.
        ''' </summary>
        Public Sub AddPrc(ByVal v_recPrc As Mdl.Worker.CWorker)
            Dim recAddPos As Pos.CRect = CType(Me.PrcList.GetNewRecAndInit(), Pos.CRect)
            recAddPos.LinkData = v_recPrc
            PrcList.AddRec(recAddPos)
        End Sub

        ''' <summary>
        ''' Removes the worker from the old task and commits that task, then adds it here and
        ''' commits, and only then points the worker at this task. v_recOldTask must not be Nothing.
        ''' </summary>
        Public Sub AddPrcAndDfdUpdate(ByVal v_recPrc As Mdl.Worker.CWorker, ByVal v_recOldTask As CWorkerGroup)
            v_recOldTask.PrcList.RemoveByLinkData(v_recPrc)
            v_recOldTask.Commit()
            AddPrc(v_recPrc)
            Commit()
            v_recPrc.ParentTask = Me
        End Sub

        ''' <summary>
        ''' Removes the worker's linked position and commits. The worker's ParentTask is left
        ''' unchanged.
        ''' </summary>
        Public Sub RemovePrcAndDfdUpdate(ByVal v_recPrc As Worker.CWorker)
            PrcList.RemoveByLinkData(v_recPrc)
            Commit()
        End Sub

        Public Overrides Sub DeleteOprt()
            MyBase.DeleteOprt()
            Throw New Exception("未対応")
        End Sub

        ''' <summary>
        ''' Collects all errors rather than stopping at the first. It flags a missing Timing unless
        ''' the check is off or the task is special. For full generation it also flags each linked
        ''' worker without logic, reported against that worker's ParentDfd. It returns False if the
        ''' base check or any of these fails.
        ''' </summary>
        Public Overrides Function ChkForGen(ByVal v_oChkCtrl As CodeGen.CChk) _
                                                 As Boolean
            Dim bRes As Boolean = MyBase.ChkForGen(v_oChkCtrl)

            With v_oChkCtrl
                If Not .NoTaskTimingChk AndAlso Not Me.IsSpecialTask AndAlso IsNothing(Me.Timing) Then
                    .AddErrMsg(Me, CCodeGenMsgRes.NO_TIMING_TASK)
                    bRes = False
                End If

                If .GenInfo.IsFull Then
                    With PrcList
                        For I As Integer = 0 To .Count - 1
                            Dim recPrc As Worker.CWorker = CType(.GetLinkRec(I), Worker.CWorker)
                            If Not recPrc.HasLogic Then
                                v_oChkCtrl.AddErrMsg(recPrc.ParentDfd, CCodeGenMsgRes.NO_LOGIC_IN_PROC)
                                bRes = False
                            End If
                        Next
                    End With
                End If

            End With

            Return bRes
        End Function

        ''' <summary>
        ''' Timing is saved as a key, not as the node itself. The special flag is written only when
        ''' set, so its absence reads back as False.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                .AddData("TMG_KIND", CInt(m_eTmgKind))
                .AddData("NOTIFY_MODE", CInt(Me.m_eTaskExecMode))
                m_recInterval.SetInfoToNode(.AddGroup("INTERVAL"))
                .AddData("PRIORITY", m_sPriority)
                pSetInfoToXmlNodeAsKey(v_ndGroup, m_recTiming, "TIMING")

                m_recTimingOffset.SetInfoToNode(.AddGroup("TIMING_OFFSET"))

                Dim n As CXml.NodeTree
                n = m_acsPrcPosList.MakeXmlNode("PRC_LIST")
                v_ndGroup.AddChild(n)
                .AddData("IS_EVNT_AUTO_CLEAR", m_bIsEvntAutoClear)
                If m_bIsSpecialTask Then .AddData("IS_SPECIAL_TASK", m_bIsSpecialTask)

            End With
        End Sub

        ''' <summary>
        ''' TMG_KIND, NOTIFY_MODE, INTERVAL and IS_SPECIAL_TASK are optional and keep their defaults
        ''' when missing; the other children are read unconditionally. The timing key is only
        ''' recorded here and becomes a node in SetMdlLink.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With v_ndGroup
                If .ChildExists("TMG_KIND") Then m_eTmgKind = CInt(.GetChildVal("TMG_KIND"))
                If .ChildExists("NOTIFY_MODE") Then m_eTaskExecMode = CInt(.GetChildVal("NOTIFY_MODE"))
                If .ChildExists("INTERVAL") _
                    Then m_recInterval.GetInfoByNode(.GetChild("INTERVAL"))

                m_sPriority = .GetChildVal("PRIORITY")
                pAddKeyFromXml(v_ndGroup, "TIMING")

                m_recTimingOffset.GetInfoByNode(.GetChild("TIMING_OFFSET"))


                m_acsPrcPosList.GetInfoByNode(.GetChild("PRC_LIST"))
                m_bIsEvntAutoClear = CBool(.GetChildVal("IS_EVNT_AUTO_CLEAR"))
                If .ChildExists("IS_SPECIAL_TASK") Then m_bIsSpecialTask = CBool(.GetChildVal("IS_SPECIAL_TASK"))
            End With

            Dim bPollingTask As Boolean = IsResidentTask
        End Sub

        Public Overrides Sub SetMdlLink()
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            With MyCtrl
                Dim sKey As String = pGetLinkKey("TIMING")
                If sKey.Length > 0 _
                    Then m_recTiming = .SearchPfTiming(sKey)
                m_acsPrcPosList.SetMdlLink()
            End With
            Throw New Exception("未対応")
        End Sub

        ''' <summary>
        ''' Compares every stored field, using pMdlEqualChk for Timing and ChkDiff for the worker
        ''' positions.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True
            With DirectCast(v_mdlData, CWorkerGroup)
                If .m_eTmgKind <> m_eTmgKind Then Return True
                If .m_eTaskExecMode <> m_eTaskExecMode Then Return True
                If .m_recInterval.HasDiff(Me.m_recInterval) Then Return True
                If .m_sPriority <> m_sPriority Then Return True
                If Not pMdlEqualChk(.m_recTiming, m_recTiming) Then Return True
                If .m_recTimingOffset.HasDiff(m_recTimingOffset) Then Return True
                If .m_acsPrcPosList.ChkDiff(m_acsPrcPosList) Then Return True
                If .m_bIsEvntAutoClear <> m_bIsEvntAutoClear Then Return True
                If .m_bIsSpecialTask <> m_bIsSpecialTask Then Return True

            End With

            Return False
        End Function

        ''' <summary>
        ''' Copies this task into v_mdlData. The interval and offset are copied into the target's
        ''' own records, while Timing is assigned by reference, so both tasks point at the same
        ''' timing node.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CWorkerGroup)
                .m_eTmgKind = m_eTmgKind
                .m_eTaskExecMode = Me.m_eTaskExecMode
                m_recInterval.Copy(.m_recInterval)
                .m_sPriority = m_sPriority
                .m_recTiming = m_recTiming
                m_recTimingOffset.Copy(.m_recTimingOffset)
                m_acsPrcPosList.Copy(.m_acsPrcPosList, Me.ReverseCopyFlg)
                .m_bIsEvntAutoClear = m_bIsEvntAutoClear
                .m_bIsSpecialTask = m_bIsSpecialTask

            End With

            Me.m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' If the worker lists do not differ, this returns -1 at once. Otherwise it asks the
        ''' project about each item removed (present here, absent in v_recNew) and then each item
        ''' added, returning the first non-zero result. If all pass it returns -1 rather than
        ''' eChkRes.
        ''' </summary>
        Public Overrides Function ChkRelatedMdlCanBeUpdated(ByVal v_oPrj As CPrjInfo, _
                                                ByVal v_recNew As CNode) As CNode.ESharedElmState

            '変更済みチェック。変更されていない場合は処理をしない。
            Dim eChkRes As CNode.ESharedElmState = CNode.ESharedElmState.MODIFY_OK

            Dim recNewTask As CWorkerGroup = DirectCast(v_recNew, CWorkerGroup)

            If Not Me.PrcList.ChkDiff(recNewTask.PrcList) _
                Then Return CType(-1, CNode.ESharedElmState)

            'Prc
            With PrcList
                For I As Integer = 0 To .Count - 1
                    Dim recPrc As CNode = CType(.GetElm(I), CNode)
                    If Not recNewTask.PrcList.ElmExists(recPrc) Then
                        eChkRes = v_oPrj.ChkRecCanBeModified(recPrc)
                        If eChkRes <> 0 Then Return eChkRes
                    End If

                Next
            End With

            With recNewTask.PrcList
                For I As Integer = 0 To .Count - 1
                    Dim recPrc As CNode = CType(.GetElm(I), CNode)
                    If Not Me.PrcList.ElmExists(recPrc) Then
                        eChkRes = v_oPrj.ChkRecCanBeModified(recPrc)
                        If eChkRes <> 0 Then Return eChkRes
                    End If
                Next
            End With

            Return CType(-1, CNode.ESharedElmState)
        End Function

        Public Sub SetTaskDt()
            Throw New Exception("未対応")
        End Sub

        Public Sub SetDefTiming()
            If IsNothing(Timing) AndAlso Me.TmgKind <> ETmgKind.FULL_TIME _
                Then Throw New Exception("未対応")
        End Sub

        Public Enum EPriorityComp
            SAME
            HIGH
            LOW
            NO_COMP 'IsNothingのとき
        End Enum

        ''' <summary>
        ''' Ranking depends only on whether each task has a Timing. Both or neither give SAME, only
        ''' this task gives HIGH, only the other gives LOW, and a Nothing argument gives NO_COMP.
        ''' The Priority text is not read.
        ''' </summary>
        Public Function CompPriority(ByVal v_recTaskChk As CWorkerGroup) As EPriorityComp
            If IsNothing(v_recTaskChk) Then Return EPriorityComp.NO_COMP

            Dim iPriorityChk As CSubIntLvlRng = CMainCtrl.CurPrj.IntLvlRng
            Dim iDiffPriority As Integer = 0

            If Not IsNothing(Timing) And Not IsNothing(v_recTaskChk.Timing) Then
                iDiffPriority = 0
            ElseIf Not IsNothing(v_recTaskChk.Timing) Then
                Return EPriorityComp.LOW
            ElseIf Not IsNothing(Timing) Then
                Return EPriorityComp.HIGH
            Else
                Return EPriorityComp.SAME
            End If

            If iDiffPriority = 0 Then
                Return EPriorityComp.SAME
            ElseIf iPriorityChk.IsUpHigh Then
                If iDiffPriority > 0 Then
                    Return EPriorityComp.HIGH
                Else
                    Return EPriorityComp.LOW
                End If
            Else
                If iDiffPriority > 0 Then
                    Return EPriorityComp.LOW '軽い
                Else
                    Return EPriorityComp.HIGH '重い
                End If
            End If
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        ''' <summary>
        ''' Resets the keys of the worker position list along with the base keys.
        ''' </summary>
        Friend Overrides Sub ResetChildKey()
            MyBase.ResetChildKey()
            Me.m_acsPrcPosList.ResetKey()
        End Sub
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CWorkerGroup
        End Function

        ''' <summary>
        ''' Adds the task label and an empty entry ahead of the base description nodes.
        ''' </summary>
        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
            v_oRootNode.AddChild(CWordRes.Inst.ELM_NM_TASK, "")
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' For task T1 with workers A and B the output is "(TaskName) = [T1]", CRLF, a tab, "(Prc)
        ''' = [A],[B]", then CRLF.
        ''' </summary>
        Public Overrides Function DbgGetDumpData() As String
            Dim sRes As String = ""
            sRes &= "(TaskName) = [" & Me.Nm & "]" & vbCrLf
            With Me.PrcList
                sRes &= vbTab & "(Prc) = "
                For I As Integer = 0 To .Count - 1
                    Dim recElm As CBaseElm = .GetLinkRec(I)
                    If I > 0 Then sRes &= ","
                    sRes &= "[" & recElm.Nm & "]"
                Next
            End With
            sRes &= vbCrLf

            Return sRes
        End Function

    End Class
End Namespace
