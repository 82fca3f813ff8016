' Models the data handed from one worker group (TaskFr) to another (TaskTo) as a node that owns a
' list of GroupDt records, each binding one data item to a from-side and a to-side CopyInf. AddDt
' and UpdateByGrpDtMod feed data through pAddDtSub, which expands groups into their members, adds
' a record only when none exists for that data, and marks it valid. ClearValidChk, then re-adding
' the current data, then DelInvalidDt act as a mark-and-sweep that drops records no longer in use.
' Each level writes its fields and nested groups to XML nodes, reads them back, and offers Copy
' and HasDiff for comparing edited copies.
Option Explicit On 
Option Strict On

Imports Util
Imports Models.Mdl.Worker

Namespace Mdl.Tmg.Tsk

    Public Class CWorkerGroupDt
        Inherits CNode

        ''' <summary>
        ''' Element list of GroupDt records; new elements come from GroupDt.GetNewRec because the
        ''' GroupDt constructor is private.
        ''' </summary>
        Public Class GroupDtList
            Inherits CSubElmList

            Private m_oLogger As CLogMgr.Logger

            Public Sub New()
                MyBase.New()
                m_oLogger = CMainCtrl.GetLogger("MdlAcs.Tmg.TaskDt.Acs")
            End Sub

            Public Overrides Sub RemoveRec(v_acsData As CBaseList)
                MyBase.RemoveRec(v_acsData)
            End Sub

            Protected Overrides Function pGetNewRec() As CBaseElm
                Return GroupDt.GetNewRec()
            End Function
        End Class

        Public Class GroupDt
            Inherits CSubElm

            ''' <summary>
            ''' Copy settings for one side of a transfer: whether a copy is used, whether its symbol
            ''' is user-defined, and the symbol text; a new instance starts with UseCopy True,
            ''' SymbolDefByUsr False and an empty symbol.
            ''' </summary>
            Public Class CopyInf
                Inherits CBaseElm

                Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Tmg.TaskDt.Inf.CopyInf")
                Private m_bUseCopy As Boolean = True
                Private m_bSymbolDefByUsr As Boolean = False
                Private m_sCopySymbol As String = ""

                Public Property UseCopy() As Boolean
                    Get
                        Return m_bUseCopy
                    End Get
                    Set(value As Boolean)
                        m_bUseCopy = value
                    End Set
                End Property
                Public Property SymbolDefByUsr() As Boolean
                    Get
                        Return m_bSymbolDefByUsr
                    End Get
                    Set(value As Boolean)
                        m_bSymbolDefByUsr = value
                    End Set
                End Property
                Public Property CopySymbol() As String
                    Get
                        Return m_sCopySymbol
                    End Get
                    Set(value As String)
                        m_sCopySymbol = value
                    End Set
                End Property

                ''' <summary>
                ''' Fails only when all three conditions meet: for example UseCopy True,
                ''' SymbolDefByUsr True and CopySymbol "" adds NO_SYMBOL_TASK and returns False,
                ''' while the same empty symbol with SymbolDefByUsr False passes.
                ''' </summary>
                Public Function ChkForGen(v_oChkCtrl As Models.CodeGen.CChk) As Boolean
                    Dim bRet As Boolean = True
                    If Me.UseCopy And Me.SymbolDefByUsr AndAlso Me.CopySymbol.Length = 0 Then
                        v_oChkCtrl.AddErrMsg(Me, CCodeGenMsgRes.NO_SYMBOL_TASK)
                        bRet = False
                    End If
                    Return bRet
                End Function
                ''' <summary>
                ''' Booleans are written through CStr and read back through CBool in GetInfoByNode,
                ''' so the three child names here must match the ones read there.
                ''' </summary>
                Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                    MyBase.SetInfoToNode(v_ndGroup)
                    CType(v_ndGroup, CXml.NodeTree).AddData("USE_COPY", CStr(m_bUseCopy))
                    CType(v_ndGroup, CXml.NodeTree).AddData("SYMBOL_DEF_BY_USR", CStr(m_bSymbolDefByUsr))
                    CType(v_ndGroup, CXml.NodeTree).AddData("COPY_SYMBOL", m_sCopySymbol)
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                End Sub
                ''' <summary>
                ''' Reads the three values written by SetInfoToNode; CBool parses the stored Boolean
                ''' text back into the flags.
                ''' </summary>
                Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                    MyBase.GetInfoByNode(v_ndGroup)
                    m_bUseCopy = CBool(v_ndGroup.GetChildVal("USE_COPY"))
                    m_bSymbolDefByUsr = CBool(v_ndGroup.GetChildVal("SYMBOL_DEF_BY_USR"))
                    m_sCopySymbol = v_ndGroup.GetChildVal("COPY_SYMBOL")
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                End Sub
                Public Overrides Sub SetMdlLink()
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                End Sub
                ''' <summary>
                ''' Reports a difference when the base comparison does, or when any one of the three
                ''' settings differs; the argument must be a CopyInf or the cast throws.
                ''' </summary>
                Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
                    If MyBase.HasDiff(v_mdlData) Then
                        Return True
                    End If
                    With CType(v_mdlData, CopyInf)
                        If .m_bUseCopy <> m_bUseCopy Then
                            Return True
                        End If
                        If .m_bSymbolDefByUsr <> m_bSymbolDefByUsr Then
                            Return True
                        End If
                        If .m_sCopySymbol <> m_sCopySymbol Then
                            Return True
                        End If
                    End With
                    Return False
                End Function
                ''' <summary>
                ''' Writes this record's settings into the given destination after the base copy, so
                ''' the caller keeps its own instance and only its values change.
                ''' </summary>
                Public Overrides Sub Copy(v_mdlData As CBaseElm)
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                    Dim recDest As CopyInf = CType(v_mdlData, CopyInf)
                    MyBase.Copy(recDest)
                    recDest.m_bUseCopy = m_bUseCopy
                    recDest.m_bSymbolDefByUsr = m_bSymbolDefByUsr
                    recDest.m_sCopySymbol = m_sCopySymbol
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                End Sub
                Public Overrides Function CreateEditForm() As FBaseEdit
                    Return Nothing
                End Function
                ''' <summary>
                ''' Returns a new instance with default settings rather than one holding this
                ''' record's values.
                ''' </summary>
                Protected Overrides Function pCreateClone() As CBaseElm
                    Return New CopyInf
                End Function
                Public Sub New()
                    MyBase.New()
                End Sub
            End Class

            Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Tmg.TaskDt.Inf")

            ''' <summary>
            ''' The data item this record describes; Nothing until set, and SetInfoToNode needs it
            ''' set because it reads its key and flow data.
            ''' </summary>
            Private m_recDt As Mdl.Worker.Dt.CDtBase
            ''' <summary>
            ''' Both copy-info objects are created with the record and exposed read-only; Copy and
            ''' GetInfoByNode fill them in place instead of replacing them.
            ''' </summary>
            Private m_recCopyInfFr As New CopyInf
            Private m_recCopyInfTo As New CopyInf
            ''' <summary>
            ''' Mark flag for the mark-and-sweep done by ClearValidChk, pAddDtSub and DelInvalidDt
            ''' on the owning node.
            ''' </summary>
            Private m_bIsValid As Boolean = True

            Public Property Dt As Mdl.Worker.Dt.CDtBase
                Get
                    Return m_recDt
                End Get
                Set(value As Mdl.Worker.Dt.CDtBase)
                    m_recDt = value
                End Set
            End Property
            Public ReadOnly Property CopyInfFr() As CopyInf
                Get
                    Return m_recCopyInfFr
                End Get
            End Property
            Public ReadOnly Property CopyInfTo() As CopyInf
                Get
                    Return m_recCopyInfTo
                End Get
            End Property
            ''' <summary>
            ''' False whenever the parent node has no source group, whatever the from-side UseCopy
            ''' flag says.
            ''' </summary>
            Public ReadOnly Property HasFrCopy() As Boolean
                Get
                    If IsNothing(Me.ParentInfo.TaskFr) Then
                        Return False
                    Else
                        Return Me.CopyInfFr.UseCopy
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Same rule as HasFrCopy, checked against the parent's destination group and the
            ''' to-side settings.
            ''' </summary>
            Public ReadOnly Property HasToCopy() As Boolean
                Get
                    If IsNothing(Me.ParentInfo.TaskTo) Then
                        Return False
                    Else
                        Return Me.CopyInfTo.UseCopy
                    End If
                End Get
            End Property
            Public Property IsValid() As Boolean
                Get
                    Return m_bIsValid
                End Get
                Set(value As Boolean)
                    m_bIsValid = value
                End Set
            End Property

            ''' <summary>
            ''' Casts ParentRec, which pAddDtSub sets right after adding the record, so this is only
            ''' usable once the record is attached to a CWorkerGroupDt.
            ''' </summary>
            Public ReadOnly Property ParentInfo() As CWorkerGroupDt
                Get
                    Return CType(ParentRec, CWorkerGroupDt)
                End Get
            End Property
            ''' <summary>
            ''' Always stores all three values, but notifies the list holding the parent node and
            ''' its siblings through UpdateFrTaskCopyInf only when at least one value actually
            ''' changed, so repeated identical calls do not trigger that update.
            ''' </summary>
            Public Sub UpdateFrInfo(v_bUseCopy As Boolean, v_bSymbolUsrDef As Boolean, v_sCopySymbol As String)
                Dim bUpdated As Boolean = False
                With Me.CopyInfFr
                    If Not v_bUseCopy = .UseCopy Or Not v_bSymbolUsrDef = .SymbolDefByUsr Or v_sCopySymbol <> .CopySymbol Then
                        bUpdated = True
                    End If
                    .UseCopy = v_bUseCopy
                    .SymbolDefByUsr = v_bSymbolUsrDef
                    .CopySymbol = v_sCopySymbol
                End With
                If bUpdated Then
                    CType(CType(ParentRec, CWorkerGroupDt).ParentNode.ChildNodes, CWorkerGroupDtList).UpdateFrTaskCopyInf(Me)
                End If
            End Sub
            ''' <summary>
            ''' Stores the data and its flow data as keys rather than as full content, then nests
            ''' each side's copy settings under its own group.
            ''' </summary>
            Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                MyBase.SetInfoToNode(v_ndGroup)
                pSetInfoToXmlNodeAsKey(v_ndGroup, m_recDt, "DT_KEY")
                pSetInfoToXmlNodeAsKey(v_ndGroup, m_recDt.GetFlowData(), "FLW_KEY")
                m_recCopyInfFr.SetInfoToNode(CType(v_ndGroup, CXml.NodeTree).AddGroup("COPY_INF_FR"))
                m_recCopyInfTo.SetInfoToNode(CType(v_ndGroup, CXml.NodeTree).AddGroup("COPY_INF_TO"))
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            End Sub
            ''' <summary>
            ''' Restores the keys and both copy-info groups; m_recDt itself is not assigned here, so
            ''' Dt stays as it was after loading.
            ''' </summary>
            Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                MyBase.GetInfoByNode(v_ndGroup)
                pAddKeyFromXml(v_ndGroup, "DT_KEY")
                pAddKeyFromXml(v_ndGroup, "FLW_KEY")
                m_recCopyInfFr.GetInfoByNode(CType(v_ndGroup.GetChild("COPY_INF_FR"), CXml.NodeTree))
                m_recCopyInfTo.GetInfoByNode(CType(v_ndGroup.GetChild("COPY_INF_TO"), CXml.NodeTree))
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            End Sub
            Public Overrides Sub SetMdlLink()
            End Sub
            Public Overrides Sub SetDataLinkByCtrl(v_oMdlCtrl As CCtlr)
                Throw New Exception("–¢‘Î‰ž")
            End Sub
            ''' <summary>
            ''' Compares the base data and both copy-info records; the Dt reference itself is not
            ''' part of this comparison.
            ''' </summary>
            Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
                If MyBase.HasDiff(v_mdlData) Then
                    Return True
                End If
                With CType(v_mdlData, GroupDt)
                    If .m_recCopyInfFr.HasDiff(m_recCopyInfFr) Then
                        Return True
                    End If
                    If .m_recCopyInfTo.HasDiff(m_recCopyInfTo) Then
                        Return True
                    End If
                End With
                Return False
            End Function
            ''' <summary>
            ''' The destination receives the same Dt reference, while both copy-info records are
            ''' copied value by value into the destination's own instances.
            ''' </summary>
            Public Overrides Sub Copy(v_mdlData As CBaseElm)
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
                MyBase.Copy(v_mdlData)
                With CType(v_mdlData, GroupDt)
                    .m_recDt = m_recDt
                    m_recCopyInfFr.Copy(.m_recCopyInfFr)
                    m_recCopyInfTo.Copy(.m_recCopyInfTo)
                End With
                m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            End Sub
            Public Overrides Function CreateEditForm() As FBaseEdit

                Return Nothing
            End Function
            ''' <summary>
            ''' Only way to create a record, since the constructor is private; used by the list and
            ''' by cloning.
            ''' </summary>
            Friend Shared Function GetNewRec() As CBaseElm
                Return New GroupDt
            End Function
            Protected Overrides Function pCreateClone() As CBaseElm
                Return GroupDt.GetNewRec()
            End Function
            Private Sub New()
                MyBase.New()
                m_recDt = Nothing
            End Sub
        End Class

        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Ex.TaskDt.Rec")

        ''' <summary>
        ''' Either group may be Nothing; pAddDtSub, HasFrCopy, HasToCopy and the debug dump all
        ''' treat Nothing as a missing side.
        ''' </summary>
        Private m_recTaskFr As CWorkerGroup = Nothing
        Private m_recTaskTo As CWorkerGroup = Nothing
        ''' <summary>
        ''' Owned list of GroupDt records, one per data item; pAddDtSub keeps it free of duplicate
        ''' data.
        ''' </summary>
        Private m_acsTaskDtList As New GroupDtList

        Public Property TaskFr() As CWorkerGroup
            Get
                Return m_recTaskFr
            End Get
            Set(value As CWorkerGroup)
                m_recTaskFr = value
            End Set
        End Property
        Public Property TaskTo() As CWorkerGroup
            Get
                Return m_recTaskTo
            End Get
            Set(value As CWorkerGroup)
                m_recTaskTo = value
            End Set
        End Property
        Public ReadOnly Property TaskDtInfoList() As GroupDtList
            Get
                Return m_acsTaskDtList
            End Get
        End Property
        ''' <summary>
        ''' Always True for this node type.
        ''' </summary>
        Public Overrides ReadOnly Property TitleIsInvalid() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' A group entity is not stored itself: each member of its DtList is added separately and
        ''' the method returns early; any other entity is added directly.
        ''' </summary>
        Public Sub AddDt(v_recIoFlow As Mdl.Worker.Dt.CFlow)
            Dim iX As Integer

            If v_recIoFlow.DtEntity.ObjType = Mdl.Worker.Dt.CDtBase.EObjType.GRP Then
                With CType(v_recIoFlow.DtEntity, Mdl.Worker.Dt.CDt).DtList
                    For iX = 0 To .Count - 1
                        pAddDtSub(CType(.GetElm(iX), Mdl.Worker.Dt.CDtBase))
                    Next
                End With
                Return
            End If
            pAddDtSub(v_recIoFlow.DtEntity)
        End Sub
        ''' <summary>
        ''' Linear search that removes only the first record whose data equals the argument and
        ''' returns True; returns False if nothing matched.
        ''' </summary>
        Public Function RemoveDt(v_recIoDt As Mdl.Worker.Dt.CDtBase) As Boolean
            Dim iX As Integer

            With Me.TaskDtInfoList
                For iX = 0 To .Count - 1
                    Dim recInfo As GroupDt = CType(.GetElm(iX), GroupDt)
                    If recInfo.Dt.Equals(v_recIoDt) Then
                        .RemoveRec(recInfo)
                        Return True
                    End If
                Next
            End With
            Return False
        End Function
        Public Function RemoveDt(v_recIoFlw As Mdl.Worker.Dt.CFlow) As Boolean
            Dim iX As Integer
            Dim bRet As Boolean = False

            ' Each member of a group is removed on its own, and True is returned if any
            ' removal succeeded.
            If v_recIoFlw.DtEntity.IsGrp Then
                With CType(v_recIoFlw.DtEntity, Mdl.Worker.Dt.CDt).DtList
                    For iX = 0 To .Count - 1
                        Dim recDt As Mdl.Worker.Dt.CDtBase = CType(.GetElm(iX), Mdl.Worker.Dt.CDtBase)
                        If RemoveDt(recDt) Then
                            bRet = True
                        End If
                    Next
                End With
            Else
                bRet = RemoveDt(v_recIoFlw.DtEntity)
            End If
            Return bRet
        End Function
        ''' <summary>
        ''' True as soon as any record's data equals the argument; the argument must not be Nothing
        ''' because Equals is called on it.
        ''' </summary>
        Public Function HasThisData(v_recData As Mdl.Worker.Dt.CDtBase) As Boolean
            Dim iX As Integer

            With Me.TaskDtInfoList
                For iX = 0 To .Count - 1
                    Dim recInfo As GroupDt = CType(.GetElm(iX), GroupDt)
                    If v_recData.Equals(recInfo.Dt) Then
                        Return True
                    End If
                Next
            End With
            Return False
        End Function
        ''' <summary>
        ''' True when any record holds child data whose owning group equals the argument, so a group
        ''' counts as present through its members.
        ''' </summary>
        Public Function HasThisGrp(v_recGrp As Mdl.Worker.Dt.CDt) As Boolean
            Dim iX As Integer

            With Me.TaskDtInfoList
                For iX = 0 To .Count - 1
                    Dim recInfo As GroupDt = CType(.GetElm(iX), GroupDt)
                    If recInfo.Dt.IsChildData AndAlso v_recGrp.Equals(recInfo.Dt.Grp) Then
                        Return True
                    End If
                Next
            End With
            Return False
        End Function
        ''' <summary>
        ''' Adds each group member that has no record yet and calls Commit once, only if something
        ''' was added; members already present are left alone and nothing is removed. Example: group
        ''' members A, B, C with only A recorded adds B and C, then commits once.
        ''' </summary>
        Public Sub UpdateByGrpDtMod(v_recGrp As Mdl.Worker.Dt.CDt)
            Dim iX As Integer
            Dim bUpdated As Boolean = False

            With v_recGrp.DtList
                For iX = 0 To .Count - 1
                    Dim recDt As Mdl.Worker.Dt.CDtBase = CType(.GetElm(iX), Mdl.Worker.Dt.CDtBase)
                    If Not HasThisData(recDt) Then
                        pAddDtSub(recDt)
                        bUpdated = True
                    End If
                Next
            End With
            If bUpdated Then
                Commit()
            End If
        End Sub
        ''' <summary>
        ''' Reuses the existing record for this data when there is one, so adding the same data
        ''' twice never creates a second record.
        ''' </summary>
        Private Sub pAddDtSub(v_recIoDt As Mdl.Worker.Dt.CDtBase)
            Dim recInfo As GroupDt = GetDtInfo(v_recIoDt)

            If IsNothing(recInfo) Then
                recInfo = CType(Me.TaskDtInfoList.GetNewRec(), GroupDt)
                recInfo.Dt = v_recIoDt
                Me.TaskDtInfoList.AddRec(recInfo)
                ' The parent link is set after AddRec; ParentInfo, HasFrCopy, HasToCopy and
                ' UpdateFrInfo all depend on it.
                recInfo.ParentRec = Me
                ' If either the source or the destination group is missing, both sides' copy flags
                ' are turned off for a new record; existing records keep their settings.
                If IsNothing(Me.TaskFr) Then
                    recInfo.CopyInfFr.UseCopy = False
                    recInfo.CopyInfTo.UseCopy = False
                End If
                If IsNothing(Me.TaskTo) Then
                    recInfo.CopyInfFr.UseCopy = False
                    recInfo.CopyInfTo.UseCopy = False
                End If
            End If
            ' Set for new and existing records alike, which is what keeps a record alive through
            ' the next DelInvalidDt after ClearValidChk.
            recInfo.IsValid = True
        End Sub
        ''' <summary>
        ''' Returns the first record whose data equals the argument, or Nothing when none does;
        ''' pAddDtSub relies on Nothing meaning the data is not yet recorded.
        ''' </summary>
        Public Function GetDtInfo(v_recDt As Mdl.Worker.Dt.CDtBase) As GroupDt
            Dim iX As Integer

            With m_acsTaskDtList
                For iX = 0 To .Count - 1
                    Dim recInfo As GroupDt = CType(.GetElm(iX), GroupDt)
                    If recInfo.Dt.Equals(v_recDt) Then
                        Return recInfo
                    End If
                Next
            End With
            Return Nothing
        End Function
        ''' <summary>
        ''' First step of the sweep: marks every record invalid so that only data re-added through
        ''' pAddDtSub survives DelInvalidDt.
        ''' </summary>
        Public Sub ClearValidChk()
            Dim iX As Integer

            With m_acsTaskDtList
                For iX = 0 To .Count - 1
                    CType(.GetElm(iX), GroupDt).IsValid = False
                Next
            End With
        End Sub
        ''' <summary>
        ''' Removes every record still marked invalid. Example: records A, B, C with only B valid
        ''' removes A at index 0, then C, which has shifted to index 1, leaving only B.
        ''' </summary>
        Public Sub DelInvalidDt()
            With m_acsTaskDtList
                Dim iX As Integer = 0
                Do While iX < .Count
                    Dim recInfo As GroupDt = CType(.GetElm(iX), GroupDt)
                    If Not recInfo.IsValid Then
                        .RemoveRec(recInfo)
                    Else
                        ' The index advances only when a record is kept, because a removal brings
                        ' the next record into the current slot.
                        iX += 1
                    End If
                Loop
            End With
        End Sub
        ''' <summary>
        ''' The two task groups are stored as keys, and the record list is written as a child node
        ''' named DT_LIST.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
            Me.m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.SetInfoToNode(v_ndGroup)
            pSetInfoToXmlNodeAsKey(v_ndGroup, m_recTaskFr, "TASK_FR")
            pSetInfoToXmlNodeAsKey(v_ndGroup, m_recTaskTo, "TASK_TO")
            v_ndGroup.AddChild(m_acsTaskDtList.MakeXmlNode("DT_LIST"))
            Me.m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        ''' <summary>
        ''' Reads back what SetInfoToNode wrote: the two task keys and the DT_LIST child, which the
        ''' list reads into its records.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
            Me.m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.GetInfoByNode(v_ndGroup)
            pAddKeyFromXml(v_ndGroup, "TASK_FR")
            pAddKeyFromXml(v_ndGroup, "TASK_TO")
            m_acsTaskDtList.GetInfoByNode(CType(v_ndGroup.GetChild("DT_LIST"), CXml.NodeTree))
            Me.m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        Public Overrides Sub SetMdlLink()
            Me.m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            Throw New Exception("–¢‘Î‰ž")
        End Sub

        ''' <summary>
        ''' Task group references are assigned as is, while the record list is copied element by
        ''' element with the base ReverseCopyFlg.
        ''' </summary>
        Public Overrides Sub Copy(v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With CType(v_mdlData, CWorkerGroupDt)
                .m_recTaskFr = m_recTaskFr
                .m_recTaskTo = m_recTaskTo
                m_acsTaskDtList.Copy(.m_acsTaskDtList, ReverseCopyFlg)
            End With
        End Sub
        ''' <summary>
        ''' Only the base data and the record list are compared; a change to TaskFr or TaskTo alone
        ''' does not count as a difference here.
        ''' </summary>
        Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            With CType(v_mdlData, CWorkerGroupDt)
                If m_acsTaskDtList.ChkDiff(.m_acsTaskDtList) Then
                    Return True
                End If
                Return False
            End With
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit

            Return Nothing
        End Function
        ''' <summary>
        ''' Adds a row labelled with the task-data element name and an empty row to the description
        ''' tree.
        ''' </summary>
        Protected Overrides Sub pSetDscnTree(v_oRootNode As CTreeNode)
            v_oRootNode.AddChild(CWordRes.Inst.ELM_NM_TASK_DT, "")
            v_oRootNode.AddChild("", "")
        End Sub
        ''' <summary>
        ''' Builds a text dump: for key K, source X, no destination and data a and b it yields
        ''' "(TaskDt) = [K]", then a tab and "(From) = [X] (To) = [nothing]", then a tab and "(Dt) =
        ''' [a],[b]", each line ending in vbCrLf.
        ''' </summary>
        Public Overrides Function DbgGetDumpData() As String
            Dim iX As Integer

            DbgGetDumpData = ""
            DbgGetDumpData &= "(TaskDt) = [" & Me.Key & "]" & vbCrLf
            DbgGetDumpData &= vbTab & "(From) = "
            If IsNothing(Me.TaskFr) Then
                DbgGetDumpData &= "[nothing]"
            Else
                DbgGetDumpData &= "[" & Me.TaskFr.Nm & "]"
            End If
            DbgGetDumpData &= " (To) = "
            If IsNothing(Me.TaskTo) Then
                DbgGetDumpData &= "[nothing]"
            Else
                DbgGetDumpData &= "[" & Me.TaskTo.Nm & "]"
            End If
            DbgGetDumpData &= vbCrLf
            With Me.TaskDtInfoList
                DbgGetDumpData &= vbTab & "(Dt) = "
                For iX = 0 To .Count - 1
                    With CType(.GetElm(iX), GroupDt)
                        If iX > 0 Then
                            DbgGetDumpData &= ","
                        End If
                        DbgGetDumpData &= "[" & .Dt.Nm & "]"
                    End With
                Next
            End With
            DbgGetDumpData &= vbCrLf
        End Function
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CWorkerGroupDt
        End Function
        ''' <summary>
        ''' Resets keys of the record list after the base reset, so child records get fresh keys
        ''' along with the node.
        ''' </summary>
        Friend Overrides Sub ResetChildKey()
            MyBase.ResetChildKey()
            m_acsTaskDtList.ResetKey()
        End Sub
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function
        ''' <summary>
        ''' Private, so instances come only from GetNewRec; sets the model description to the
        ''' task-data element name.
        ''' </summary>
        Private Sub New()
            MyBase.New()

            m_sMdlDscn = CWordRes.Inst.ELM_NM_TASK_DT
        End Sub
    End Class
End Namespace
