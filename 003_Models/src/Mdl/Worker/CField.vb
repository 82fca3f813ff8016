' Models one diagram as two position lists: process and store boxes (CArea, held in PrcPosList)
' and arrows (CDir, held in DtPosList). A PROC box links to a CWorker, a STORE box links to a
' Dt.CFlow, and a DT arrow links to a Dt.CFlow. Queries walk these lists to find which processes,
' stores and data flows the diagram uses. Edits add, relink or delete arrows, commit, and then
' refresh any open editing form. Copying and syncing go through pLinkPosCopyTo, which copies both
' lists and then re-links the copied boxes to the copied arrows. Persistence writes and reads the
' PRC_LIST and DT_LIST child nodes.
Option Strict On
Option Explicit On
Imports System.Drawing
Namespace Mdl.Worker
Public Class CField
    Inherits CNode

    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Dfd.Rec")

    ''' <summary>
    ''' Shared by every CField instance and created on the first ItemCreator read; pMakeViewItem
    ''' passes this one creator to both position lists.
    ''' </summary>
    Private Shared ms_ItemViewMgr As CFieldViewItem

    Public ReadOnly Property ItemCreator() As CComBoxviewMakeItem
        Get
            If IsNothing(ms_ItemViewMgr) Then
                ms_ItemViewMgr = New CFieldViewItem
            End If

            Return ms_ItemViewMgr
        End Get
    End Property
#Region "プロパティ"
    ''' <summary>
    ''' Each entry is a CArea whose BlockKind decides how LinkData is cast elsewhere in this class:
    ''' CWorker for PROC, Dt.CFlow for STORE.
    ''' </summary>
    Public ReadOnly Property PrcPosList() As CAreaAcs
        Get
            Return m_acsPrcPosList
        End Get
    End Property
    Private m_acsPrcPosList As New CAreaAcs
    ''' <summary>
    ''' Each entry is a CDir; DT arrows carry a Dt.CFlow in LinkData, and STORE_LINK arrows only
    ''' join two boxes, so code reading flows checks ArwKind or guards against Nothing first.
    ''' </summary>
    Public ReadOnly Property DtPosList() As CDirAcs
        Get
            Return m_acsDtPosList
        End Get
    End Property
    Private m_acsDtPosList As New CDirAcs

    ''' <summary>
    ''' Rebuilt from scratch by ResetUseDtInfo, which clears it and reclassifies from a given
    ''' rectangle.
    ''' </summary>
    Public ReadOnly Property UseDtInfo() As Models.Mdl.Sb.CUsedDt
        Get
            Return (m_oUseDtInfo)
        End Get
    End Property
    Private m_oUseDtInfo As New Models.Mdl.Sb.CUsedDt

    Public ReadOnly Property IsTopDfd() As Boolean
        Get

        End Get
    End Property
#End Region
#Region "親デコ名を返す"
    ''' <summary>
    ''' True only when the diagram holds exactly one box, that box is PROC, and its worker has
    ''' logic; a single STORE box, or two PROC boxes that both have logic, gives False.
    ''' </summary>
    Public Function IsOnePrcDfd() As Boolean
        If PrcPosList.Count <> 1 Then
            Return False
        End If

        Dim oArea As CArea = CType(PrcPosList.GetElm(0), CArea)
        If oArea.BlockKind = CArea.EBlockKind.PROC Then
            Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
            If oPrc.HasLogic Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike IsOnePrcDfd, this does not require a single box: it returns the first PROC worker
    ''' with logic in list order, or Nothing when none qualifies.
    ''' </summary>
    Public Function GetOnePrc() As CWorker
        For lngNo As Integer = 0 To PrcPosList.Count - 1
            Dim oArea As CArea = CType(PrcPosList.GetElm(lngNo), CArea)
            If oArea.BlockKind = CArea.EBlockKind.PROC Then
                Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
                If oPrc.HasLogic Then
                    Return oPrc
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Function GetPosArea() As Mdl.Pos.CRect

    End Function
#End Region
#Region "フロー関連"
    ''' <summary>
    ''' For every arrow linked to v_recFlow, adds one cloned arrow per flow in v_lstAddFlowList,
    ''' relinked to that flow, and returns the new arrows without committing. Because a VB For loop
    ''' reads .Count once at the start, clones appended during the loop are not revisited. For
    ''' example, 2 matching arrows and 3 flows give 6 new arrows, and the 2 originals are left as
    ''' they were.
    ''' </summary>
    Public Function SearchDtAndAddFromFlows(ByVal v_recFlow As Dt.CFlow, _
                                            ByVal v_lstAddFlowList As Util.CList) As Util.CList
        Dim oAddPosList As New Util.CList
        With DtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oEntity As Pos.CLine = CType(.GetElm(lngNo), Pos.CLine)
                If v_recFlow.Equals(oEntity.LinkData) Then
                    pAddDtFromFlows(oEntity, v_lstAddFlowList, oAddPosList)
                End If
            Next
        End With
        Return oAddPosList
    End Function

    ''' <summary>
    ''' Commits and refreshes the open editing form only when at least one arrow was added, so a
    ''' flow with no matching arrow leaves the model uncommitted.
    ''' </summary>
    Public Sub SearchDtAndAddFromFlowsWithCommit(ByVal v_recFlow As Dt.CFlow, _
                                                 ByVal v_lstAddFlowList As Util.CList)
        Dim oAddPosList As Util.CList = SearchDtAndAddFromFlows(v_recFlow, v_lstAddFlowList)

        If oAddPosList.Count > 0 Then
            Commit()
            oAddPosList.Clear()

            If IsEditing() Then
                CType(EditingForm, FBaseEditRec).ReviewForm()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removal itself is done by the arrow list; the returned list holds whatever positions it
    ''' reports as removed.
    ''' </summary>
    Public Function SearchDtAndDelPos(ByVal v_recFlow As Dt.CFlow) As Util.CList
        Dim lstDelPosList As Util.CList
        lstDelPosList = DtPosList.SearchDtAndDelPos(v_recFlow)
        Return lstDelPosList
    End Function

    ''' <summary>
    ''' Same commit-then-refresh pattern as the add variant: nothing is committed when no position
    ''' was removed.
    ''' </summary>
    Public Sub SearchDtAndDelPosWithCommit(ByVal v_recFlow As Dt.CFlow)
        Dim lstDelPosList As Util.CList = SearchDtAndDelPos(v_recFlow)

        If lstDelPosList.Count > 0 Then
            Commit()
            lstDelPosList.Clear()

            If IsEditing() Then
                CType(EditingForm, FBaseEditRec).ReviewForm()
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Logic without a parent process cannot be in any box, so it returns False before the box list
    ''' is searched.
    ''' </summary>
    Public Function HasThisLogic(ByVal v_recLogic As Models.Mdl.Behavior.CBehavior) As Boolean
        If IsNothing(v_recLogic.ParentPrc) Then
            Return False
        End If

        Return (PrcPosList.LinkRecExists(v_recLogic.ParentPrc))
    End Function
#Region "データフローの追加"

    ''' <summary>
    ''' Each clone starts from v_recDir, is cast to CDir and relinked to one new flow, and is placed
    ''' in DtPosList before ApplyPosLink runs, so it is already a member of the list when its
    ''' position links are applied.
    ''' </summary>
    Private Sub pAddDtFromFlows(ByVal v_recDir As Pos.CLine, _
                                ByVal v_lstAddFlowList As Util.CList, _
                                ByVal v_lstAddPosList As Util.CList)

        With v_lstAddFlowList
            For lngNo As Integer = 0 To .Count - 1
                Dim oAddFlow As Dt.CFlow = CType(.Item(lngNo), Dt.CFlow)
                Dim oAddPos As CDir = CType(v_recDir.Clone(), CDir)
                oAddPos.LinkData = oAddFlow
                DtPosList.AddRec(oAddPos)

                oAddPos.ApplyPosLink()

                v_lstAddPosList.Add(oAddPos)

            Next
        End With

    End Sub
#End Region
#Region "このデコ内の指定エリア以外のデータフローを取得する"
    ''' <summary>
    ''' Collects the flows of arrows that do not start at v_recFromArea, skipping arrows with no
    ''' flow, and adds each under its Key into the caller's list.
    ''' </summary>
    Public Sub GetDtListNotSameArea(ByVal v_recFromArea As CField.CArea, _
                                 ByVal v_acsDtList As Models.Mdl.Worker.Dt.CFlowList)
        With DtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                If Not v_recFromArea.Equals(oDir.PosAreaFrom) Then
                    If Not IsNothing(oDir.LinkData) Then
                        Dim oDtEntity As Mdl.Worker.Dt.CFlow = oDir.LinkData
                        v_acsDtList.AddRecWithKeychk(oDtEntity, oDtEntity.Key)
                    End If
                End If
            Next
        End With

    End Sub
#End Region
    ''' <summary>
    ''' Runs in two passes. The first relinks every arrow pointing at v_recDt to the replacement.
    ''' When the replacement is Nothing, the second pass deletes every arrow that now has no link,
    ''' including any that were unlinked before the call.
    ''' </summary>
    Public Sub ReplaceDt(ByVal v_recDt As Dt.CFlow, _
                         ByVal v_recReplaceDt As Dt.CFlow)

        With m_acsDtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oFig As Pos.CFigure = CType(.GetElm(lngNo), Pos.CFigure)
                Dim oNowFlow As Dt.CFlow = CType(oFig.LinkData, Dt.CFlow)
                ' Arrows with no flow, such as STORE_LINK arrows, are skipped here instead of
                ' being compared.
                If Not IsNothing(oNowFlow) AndAlso oNowFlow.Equals(v_recDt) Then
                    oFig.LinkData = v_recReplaceDt
                End If
            Next


            ' The index only advances when an arrow is kept, because RemoveRec shifts the later
            ' items down. For example, [A, B, A] becomes [Nothing, B, Nothing] after pass one;
            ' pass two removes index 0, keeps B at index 0, then removes the last item, leaving
            ' [B].
            If IsNothing(v_recReplaceDt) Then
                Dim lngNo As Integer = 0
                Do While (lngNo < .Count)
                    Dim oFig As Pos.CFigure = CType(.GetElm(lngNo), Pos.CFigure)
                    If IsNothing(oFig.LinkData) Then
                        oFig.DeleteOprt()
                        .RemoveRec(lngNo)
                    Else
                        lngNo = lngNo + 1
                    End If
                Loop
            End If
        End With

    End Sub
#Region "指定の処理を保持しているかを返す"
    ''' <summary>
    ''' Matches by CNode.Equals against each box's linked record, whatever the box kind.
    ''' </summary>
    Public Function HasPrc(ByVal v_recPrc As CWorker) As Boolean

        With m_acsPrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oNode As CNode = CType(.GetLinkRec(lngNo), CNode)
                If CType(v_recPrc, CNode).Equals(oNode) Then
                    Return True
                End If
            Next

        End With

        Return False

    End Function
#End Region
#Region "指定のデータを使用しているかを返す"
    ''' <summary>
    ''' Child data is first replaced by its group, so a member of a group counts as used when the
    ''' group is used.
    ''' </summary>
    Public Function HasDt(ByVal v_recDt As Dt.CDtBase) As Boolean
        Dim oDtEntity As Dt.CDtBase = v_recDt

        If v_recDt.IsChildData Then
            oDtEntity = v_recDt.Grp
        End If

        ' The branch is chosen from the argument's group-level type. Store data is found only
        ' through STORE boxes, process-local data only through the PROC workers' local lists, and
        ' anything else only through arrow flows.
        Select Case v_recDt.ObjTypeAsGrp
            Case Dt.CDtBase.EObjType.STORE
                With m_acsPrcPosList
                    For lngNo As Integer = 0 To .Count - 1
                        Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                        If oArea.BlockKind = CArea.EBlockKind.STORE Then
                            Dim oFlw As Dt.CFlow = CType(oArea.LinkData, Dt.CFlow)
                            If CType(oDtEntity, CBaseElm).Equals(oFlw.DtEntity) Then
                                Return True
                            End If
                        End If
                    Next
                End With
            Case Dt.CDtBase.EObjType.DT_PRC_LOCAL
                With m_acsPrcPosList
                    For lngNo As Integer = 0 To .Count - 1
                        Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                        If oArea.BlockKind = CArea.EBlockKind.PROC Then
                            Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
                            If oPrc.LocalDtList.DtExists(oDtEntity) Then
                                Return True
                            End If
                        End If
                    Next
                End With
            Case Else
                With m_acsDtPosList
                    For lngNo As Integer = 0 To .Count - 1
                        Dim oFlw As Dt.CFlow = CType(.GetLinkRec(lngNo), Dt.CFlow)
                        If Not IsNothing(oFlw) Then
                            If CType(oDtEntity, CBaseElm).Equals(oFlw.DtEntity) Then
                                Return True
                            End If
                        End If
                    Next
                End With
        End Select

        Return False

    End Function
#End Region
#Region "使用しているデータフローの分類を行う"
    ''' <summary>
    ''' Feeds v_oListInfo every DT arrow's flow and then every STORE box's flow. Duplicates are
    ''' passed on as they occur; any handling of them is left to AddFlowDt.
    ''' </summary>
    Public Sub ClassifyUsedDtFlow(ByVal v_oListInfo As CPrjGenMdl.CSubInfo)

        With m_acsDtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                If oDir.ArwKind = CDir.EArwKind.DT Then
                    Dim oFlow As Dt.CFlow = oDir.LinkData
                    v_oListInfo.AddFlowDt(oFlow)
                End If
            Next
        End With

        With m_acsPrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If oArea.BlockKind = CArea.EBlockKind.STORE Then
                    Dim oFlow As Dt.CFlow = CType(oArea.LinkData, Dt.CFlow)
                    v_oListInfo.AddFlowDt(oFlow)
                End If
            Next
        End With

    End Sub
#End Region
    ''' <summary>
    ''' Same collection as the other overload, but an arrow or store box is only reported when its
    ''' ChkLinkBlock accepts the given process list.
    ''' </summary>
    Public Sub ClassifyUsedDtFlow(ByVal v_acsChkPrcList As CNodeList, _
                                  ByVal v_oListInfo As CPrjGenMdl.CSubInfo)

        With m_acsDtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                If oDir.ArwKind = CDir.EArwKind.DT Then
                    Dim oFlow As Dt.CFlow = oDir.LinkData
                    If oDir.ChkLinkBlock(v_acsChkPrcList) Then
                        v_oListInfo.AddFlowDt(oFlow)
                    End If
                End If
            Next
        End With

        With m_acsPrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If oArea.BlockKind = CArea.EBlockKind.STORE Then
                    Dim oFlow As Dt.CFlow = CType(oArea.LinkData, Dt.CFlow)
                    If oArea.ChkLinkBlock(v_acsChkPrcList) Then
                        v_oListInfo.AddFlowDt(oFlow)
                    End If
                End If
            Next
        End With

    End Sub
#Region "指定のデータを接続してる矢印を返す"
    ''' <summary>
    ''' The branch is chosen by the argument's own ObjType. Non-store data yields the DT arrows
    ''' whose flow carries it. Store data yields every incoming and outgoing arrow of the matching
    ''' STORE boxes, of any arrow kind.
    ''' </summary>
    Public Sub GetDirOfDt(ByVal v_recDt As Dt.CDtBase, _
                          ByVal v_acsDirList As CDirAcs)

        If v_recDt.ObjType <> Dt.CDtBase.EObjType.STORE Then
            With m_acsDtPosList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                    If oDir.ArwKind = CDir.EArwKind.DT Then
                        Dim oFlow As Dt.CFlow = oDir.LinkData
                        If v_recDt.Equals(oFlow.DtEntity) Then
                            v_acsDirList.AddRec(oDir)
                        End If
                    End If
                Next
            End With
        Else
            With m_acsPrcPosList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                    If oArea.BlockKind = CArea.EBlockKind.STORE Then
                        Dim oFlow As Dt.CFlow = CType(oArea.LinkData, Dt.CFlow)
                        If v_recDt.Equals(oFlow.DtEntity) Then
                            v_acsDirList.AddList(oArea.PosDirInList)
                            v_acsDirList.AddList(oArea.PosDirOutList)
                        End If
                    End If
                Next
            End With
        End If

    End Sub
#End Region
#Region "指定のデータを使用してきる子処理を返す"
    ''' <summary>
    ''' Child data is replaced by its group first. Process-local data is matched against PROC
    ''' workers' local lists; anything else is traced through the arrows found by GetDirOfDt to the
    ''' processes at their ends.
    ''' </summary>
    Public Sub GetDtUsedProc(ByVal v_recDt As Dt.CDtBase, _
                             ByVal v_acsProcList As CWorkerList, _
                             ByVal v_bHasLogic As Boolean)
        Dim oDtEntity As Dt.CDtBase = v_recDt

        If v_recDt.IsChildData Then
            oDtEntity = v_recDt.Grp
        End If

        If oDtEntity.ObjTypeAsGrp = Dt.CDtBase.EObjType.DT_PRC_LOCAL Then
            With m_acsPrcPosList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                    If oArea.BlockKind = CArea.EBlockKind.PROC Then
                        Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
                        If oPrc.LocalDtList.ElmExists(oDtEntity) Then
                            v_acsProcList.AddRecWithKeychk(oPrc)
                        End If
                    End If
                Next
            End With
        Else
            Dim oDirList As New CDirAcs

            GetDirOfDt(oDtEntity, oDirList)
            ' A store's arrows have the store box itself at one end, so only PROC endpoints are
            ' collected here. In the non-store branch below, both endpoints are cast straight to
            ' CWorker.
            If oDtEntity.ObjTypeAsGrp = Dt.CDtBase.EObjType.STORE Then
                With oDirList
                    For lngNo As Integer = 0 To .Count - 1
                        Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                        If Not IsNothing(oDir.PosAreaFrom) Then
                            Dim oArea As CField.CArea = oDir.PosAreaFrom
                            If oArea.BlockKind = CArea.EBlockKind.PROC Then
                                v_acsProcList.AddRecWithKeychk(oArea.LinkData)
                            End If
                        End If
                        If Not IsNothing(oDir.PosAreaTo) Then
                            Dim oArea As CField.CArea = oDir.PosAreaTo
                            If oArea.BlockKind = CArea.EBlockKind.PROC Then
                                v_acsProcList.AddRecWithKeychk(oArea.LinkData)
                            End If
                        End If
                    Next
                End With
            Else
                With oDirList
                    For lngNo As Integer = 0 To .Count - 1
                        Dim oDir As CDir = CType(.GetElm(lngNo), CDir)

                        If Not IsNothing(oDir.PosAreaFrom) Then
                            Dim oProc As CWorker = CType(oDir.PosAreaFrom.LinkData, CWorker)
                            v_acsProcList.AddRecWithKeychk(oProc)
                        End If

                        If Not IsNothing(oDir.PosAreaTo) Then
                            Dim oProc As CWorker = CType(oDir.PosAreaTo.LinkData, CWorker)
                            v_acsProcList.AddRecWithKeychk(oProc)
                        End If

                    Next

                End With
            End If
        End If

        ' The filter runs over the whole output list, including entries the caller put there
        ' before this call. RemoveRec shifts the list down, so the index advances only on a kept
        ' worker: for example, [P1 with logic, P2 without, P3 with] ends as [P1, P3].
        If v_bHasLogic Then
            With v_acsProcList
                Dim lngNo As Integer = 0
                Do While (lngNo < .Count)
                    Dim oPrc As CWorker = CType(.GetElm(lngNo), CWorker)
                    If Not oPrc.HasLogic Then
                        .RemoveRec(oPrc)
                    Else
                        lngNo = lngNo + 1
                    End If
                Loop
            End With
        End If

    End Sub
#End Region
#Region "指定のフローをこのデコが保持しているか返す"
    ''' <summary>
    ''' LinkRecExists gives a quick rejection. After that, a matching arrow counts only when at
    ''' least one of its ends is attached to a box, so a dangling arrow alone gives False.
    ''' </summary>
    Public Function IsLinkedDt(ByVal v_recDt As Dt.CFlow) As Boolean

        If DtPosList.LinkRecExists(v_recDt) = False Then
            Return False
        End If

        With DtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oEntity As Pos.CLine = CType(.GetElm(lngNo), Pos.CLine)
                If v_recDt.Equals(oEntity.LinkData) Then
                    If Not IsNothing(oEntity.PosAreaFrom) Then
                        Return True
                    End If

                    If Not IsNothing(oEntity.PosAreaTo) Then
                        Return True
                    End If
                End If
            Next
        End With

        Return False
    End Function
#End Region
#Region "指定のノードリストのエリア情報を返す"

    ''' <summary>
    ''' Returns the first box whose LinkData equals the worker, whatever its block kind, or Nothing
    ''' if none matches.
    ''' </summary>
    Public Function GetPrcPos(ByVal v_recPrc As CWorker) As CArea
        With PrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If v_recPrc.Equals(oArea.LinkData) Then
                    Return (oArea)
                End If
            Next
        End With
        Return Nothing
    End Function

    Public ReadOnly Property ParentPrc() As CWorker
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Climbs from each diagram's parent process to that process's ParentDfd and stops at the first
    ''' diagram whose ParentPrc is Nothing, which is then returned.
    ''' </summary>
    Public Function GetRootDfd() As CField
        Dim oParent As CField = Me

        Do While Not IsNothing(oParent.ParentPrc)
            oParent = oParent.ParentPrc.ParentDfd
        Loop

        Return oParent
    End Function
#End Region
#Region "入力として含まれる場合、対応する出力を調整する"
    Public Sub ApplyReq(ByVal v_recPosArea As Mdl.Pos.CRect)
    End Sub
#End Region
#Region "指定のアウトラインデータフローがこのデコを参照しているか返す"
    Public Function ChkDtIsLinked(ByVal v_recFlow As Dt.CFlow) As Boolean
        ' Each child node is converted to CField by the For Each, and the search stops at the
        ' first child that links the flow through an attached arrow (see IsLinkedDt).
        For Each oChild As CField In ChildNodes
            If oChild.IsLinkedDt(v_recFlow) Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region
#Region "保持しているデータ情報をリセットする"
    ''' <summary>
    ''' Clears first so entries classified from an earlier rectangle do not survive the
    ''' reclassification.
    ''' </summary>
    Public Sub ResetUseDtInfo(ByVal v_recArea As Mdl.Pos.CRect)

        With m_oUseDtInfo
            .Clear()
            .ClassifyDt(v_recArea)
        End With

    End Sub

    ''' <summary>
    ''' Each PROC worker recomputes its own used-data info from the box that places it in this
    ''' diagram; STORE boxes are skipped.
    ''' </summary>
    Public Sub ResetPrcUseDtInfo()
        For Each oArea As CField.CArea In PrcPosList
            If oArea.BlockKind = CField.CArea.EBlockKind.PROC Then
                CType(oArea.LinkData, CWorker).ResetUseDtInfo(oArea)
            End If
        Next
    End Sub
#End Region
#Region "モデルオブジェクトの情報を復元する"
    ''' <summary>
    ''' The target's lists are cleared before the copy, so it ends up holding only the entries
    ''' copied from this diagram instead of a mix of old and new positions.
    ''' </summary>
    Public Overrides Sub SynchronusModel(ByVal v_recTargetData As CBaseElm)
        MyBase.SynchronusModel(v_recTargetData)

        Dim oDfd As CField = CType(v_recTargetData, CField)
        With oDfd
            .m_acsDtPosList.ClearRec()
            .m_acsPrcPosList.ClearRec()

            pLinkPosCopyTo(oDfd)
        End With
    End Sub
#End Region
#Region "相関を設定する"
    Public Overrides Sub AddRelInfo(ByVal v_oCtrl As CCtlr)

    End Sub
#End Region
#Region "XML出力用XMLノードを返す"
    ''' <summary>
    ''' The tag names PRC_LIST and DT_LIST must match the ones GetInfoByNode reads back.
    ''' </summary>
    Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
        MyBase.SetInfoToNode(v_ndGroup)

        v_ndGroup.AddChild(m_acsPrcPosList.MakeXmlNode("PRC_LIST"))
        v_ndGroup.AddChild(m_acsDtPosList.MakeXmlNode("DT_LIST"))
    End Sub
#End Region
#Region "XMLノードから情報を復元する"
    ''' <summary>
    ''' After both lists are loaded, boxes are renumbered in z-order from offset 0 and arrows from
    ''' an offset equal to the box count, so with 3 boxes the arrows start at 3 and stack above
    ''' them. Arrows are renumbered only when the box renumbering reports True.
    ''' </summary>
    Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
        MyBase.GetInfoByNode(v_ndGroup)

        With v_ndGroup
            m_acsPrcPosList.GetInfoByNode(CType(.GetChild("PRC_LIST"), Util.CXml.NodeTree))
            m_acsDtPosList.GetInfoByNode(CType(.GetChild("DT_LIST"), Util.CXml.NodeTree))
        End With

        If m_acsPrcPosList.SetZOrerBySequence(False, 0) Then
            m_acsDtPosList.SetZOrerBySequence(False, _
                                              m_acsPrcPosList.Count)
        End If
    End Sub
#End Region
#Region "情報を設定する"
    ''' <summary>
    ''' Position links from boxes to arrows are only set up when at least one box exists.
    ''' </summary>
    Public Overrides Sub SetMdlLink()
        MyBase.SetMdlLink()

        If m_acsPrcPosList.Count <> 0 Then
            m_acsPrcPosList.SetPosDataLink(m_acsDtPosList)
            'デコ図内の場合は必要な場合もあるが、ここでは未対応
            Throw New Exception("–¢‘Î‰ž")
        End If

    End Sub
#End Region
#Region "ポジション情報が破損している場合に復旧を行う"
    ''' <summary>
    ''' Drops boxes with no linked record and DT arrows with no flow; STORE_LINK arrows are kept
    ''' whatever their link. Each figure is removed from its list before CutLink, and the index
    ''' advances only on a kept figure, because removal shifts the list down.
    ''' </summary>
    Private Sub pRecoverInfoIfBroken()
        With PrcPosList
            Dim lngNo As Integer = 0
            Do While (lngNo < .Count)
                Dim oFig As CArea = CType(.GetElm(lngNo), CArea)
                If IsNothing(oFig.LinkData) Then
                    .RemoveRec(lngNo)
                    oFig.CutLink()
                Else
                    lngNo = lngNo + 1
                End If

            Loop
        End With

        With DtPosList
            Dim lngNo As Integer = 0
            Do While (lngNo < .Count)
                Dim oFig As CDir = CType(.GetElm(lngNo), CDir)
                If oFig.ArwKind = CDir.EArwKind.DT Then
                    If IsNothing(oFig.LinkData) Then
                        .RemoveRec(lngNo)
                        oFig.CutLink()
                    Else
                        lngNo = lngNo + 1
                    End If
                Else
                    lngNo = lngNo + 1
                End If
            Loop

        End With


    End Sub
#End Region
#Region "差異があるかを返す"
    ''' <summary>
    ''' Short-circuits: the base comparison runs first, then the boxes, then the arrows, and the
    ''' first difference found returns True.
    ''' </summary>
    Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
        Dim oDfd As CField

        If MyBase.HasDiff(v_mdlData) Then
            Return True
        End If

        oDfd = CType(v_mdlData, CField)

        With oDfd
            If m_acsPrcPosList.ChkDiff(.m_acsPrcPosList) Then
                Return True
            End If

            If m_acsDtPosList.ChkDiff(.m_acsDtPosList) Then
                Return True
            End If
        End With

        Return False

    End Function
#End Region
#Region "モデルオブジェクトがコード生成条件を満たすかを返す"
    ''' <summary>
    ''' Does not stop at the first failure: each PROC worker without logic adds its own error
    ''' message. For example, two such workers give two messages and a result of False.
    ''' </summary>
    Public Overrides Function ChkForGen(ByVal v_oChkCtrl As Models.CodeGen.CChk) As Boolean
        Dim blnIsOK As Boolean = True

        With m_acsPrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If oArea.BlockKind = CArea.EBlockKind.PROC Then
                    Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
                    If oPrc.HasLogic = False Then
                        v_oChkCtrl.AddErrMsg(Me, _
                                             CCodeGenMsgRes.NO_LOGIC_IN_PROC)
                        blnIsOK = False
                    End If
                End If
            Next
        End With

        Return blnIsOK
    End Function
#End Region
#Region "指定の正本情報に対し、モデル内の共有要素に問題ないかを返す"
    ''' <summary>
    ''' Checks every box's linked record, then the non-empty links of this diagram's arrows, then
    ''' those of the new version's arrows, and returns the first state other than MODIFY_OK.
    ''' </summary>
    Public Overrides Function ChkRelatedMdlCanBeUpdated(ByVal v_oPrj As CPrjInfo, ByVal v_recNew As CNode) As ESharedElmState
        Dim oNew As CField = CType(v_recNew, CField)
        Dim stRet As CNode.ESharedElmState = ESharedElmState.MODIFY_OK

        With PrcPosList
            Dim lngNo As Integer

            For lngNo = 0 To .Count - 1
                Dim oPrc As CNode = CType(.GetLinkRec(lngNo), CNode)
                stRet = v_oPrj.ChkRecCanBeModified(oPrc)
                If stRet <> ESharedElmState.MODIFY_OK Then
                    Return stRet
                End If
            Next
        End With

        With DtPosList
            Dim lngNo As Integer

            For lngNo = 0 To .Count - 1
                Dim oDtEntity As CNode = CType(.GetLinkRec(lngNo), CNode)
                If Not IsNothing(oDtEntity) Then
                    stRet = v_oPrj.ChkRecCanBeModified(oDtEntity)
                    If stRet <> ESharedElmState.MODIFY_OK Then
                        Return stRet
                    End If
                End If

            Next
        End With


        With oNew.DtPosList
            Dim lngNo As Integer
            For lngNo = 0 To .Count - 1
                Dim oDtEntity As CNode = CType(.GetLinkRec(lngNo), CNode)
                If Not IsNothing(oDtEntity) Then
                    stRet = v_oPrj.ChkRecCanBeModified(oDtEntity)
                    If stRet <> ESharedElmState.MODIFY_OK Then
                        Return stRet
                    End If
                End If
            Next
        End With

        Throw New Exception("–¢‘Î‰ž")
    End Function
#End Region
#Region "複製する"
    ''' <summary>
    ''' オブジェクトの内容を複製する
    ''' </summary>
    ''' <param name="v_mdlData">複製先</param>
    ''' <remarks></remarks>
    Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
        ' Base fields are copied first, then both position lists are copied through
        ' pLinkPosCopyTo.
        MyBase.Copy(v_mdlData)

        pLinkPosCopyTo(CType(v_mdlData, CField))

        Dim oDfdData As CField = CType(v_mdlData, CField)
    End Sub
#End Region
#Region "モデルオブジェクトの複製を生成する"
    Public Overrides Function CloneForNewRecord() As CBaseElm
        Dim oDfd As CField = CType(MyBase.CloneForNewRecord(), CField)

        Throw New Exception("–¢‘Î‰ž")

    End Function
#End Region
#Region "削除処理"
    ''' <summary>
    ''' Deletes everything the diagram owns before deleting itself. A PROC worker that is not itself
    ''' a diagram is first taken out of its task's process list, the task is committed, and the
    ''' worker's back-link is cleared. A STORE box deletes its data entity instead. Any open editing
    ''' form is closed without checks before each deletion.
    ''' </summary>
    Public Overrides Sub DeleteOprt()
        With PrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                Dim oNode As CNode = CType(oArea.LinkData, CNode)
                If oArea.BlockKind = CArea.EBlockKind.PROC Then
                    Dim oPrc As CWorker = CType(oNode, CWorker)
                    If oPrc.IsDfd = False Then
                        Dim oTask As Tmg.Tsk.CWorkerGroup = oPrc.ParentTask
                        oTask.PrcList.RemoveByLinkData(oPrc)
                        oTask.Commit()
                        oPrc.ParentTask = Nothing
                    End If

                Else
                    oNode = (CType(oNode, Dt.CFlow)).DtEntity
                End If

                If oNode.IsEditing Then
                    oNode.EditingForm.CloseWithoutChk()
                End If
                oNode.DeleteOprt()
            Next
            .ClearRec()
        End With

        With DtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)

                ' Only DT flows whose data is an interrupt or event item are deleted, and only
                ' when the parent diagram does not also use that data, or when there is no parent
                ' process; other flows are left alone.
                If oDir.ArwKind = CDir.EArwKind.DT Then
                    Dim blnCheckToDel As Boolean = False
                    Dim oFlow As Dt.CFlow = oDir.LinkData
                    If oFlow.DtEntity.IsPIntrDt Or oFlow.DtEntity.IsEvent Then
                        If Not IsNothing(ParentPrc) Then
                            If ParentPrc.ParentDfd.HasDt(oFlow.DtEntity) = False Then
                                blnCheckToDel = True
                            End If
                        Else
                            blnCheckToDel = True
                        End If
                    End If
                    If blnCheckToDel Then
                        If oFlow.DtEntity.IsEditing Then
                            oFlow.DtEntity.EditingForm.CloseWithoutChk()
                        End If

                        oFlow.DeleteOprt()
                    End If

                End If
            Next
            .ClearRec()
        End With

        Dim oParentPrc As CWorker = ParentPrc
        MyBase.DeleteOprt()

        ParentNode.ChildNodes.RemoveRecByObj(Me)

        Dim oCtrl As CCtlr = MyCtrl


        Throw New Exception("–¢‘Î‰ž")

    End Sub
#End Region
#Region "モデルオブジェクト更新処理"
    ''' <summary>
    ''' Compares this diagram with the edited version oDfd. A process that is here but not in oDfd,
    ''' or a process in oDfd that is missing from its task and gets added and committed, sets the
    ''' flag that later refreshes the task diagram. The Cutting marks on oDfd's linked records are
    ''' cleared along the way.
    ''' </summary>
    Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
        Dim oDfd As CField = CType(v_mdlUpdateInfo, CField)
        '更新前にタスクデコ図を更新するか確認
        Dim blnUpdateTaskDfd As Boolean = False

        '処理の更新
        With m_acsPrcPosList
            Dim lngNo As Integer

            For lngNo = 0 To .Count - 1
                Dim oPrc As CNode = CType(.GetLinkRec(lngNo), CNode)
                If oDfd.m_acsPrcPosList.LinkRecExists(oPrc) = False Then
                    blnUpdateTaskDfd = True
                End If
            Next

            '新規の処理有れば追加（移動のカットも＆）
            With oDfd.m_acsPrcPosList
                For lngNo = 0 To .Count - 1
                    Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                    If oArea.BlockKind = CArea.EBlockKind.PROC Then
                        Dim oPrc As CWorker = CType(.GetLinkRec(lngNo), CWorker)
                        If oPrc.IsDfd = False Then
                            Dim oTask As Tmg.Tsk.CWorkerGroup = oPrc.ParentTask
                            If oTask.PrcList.LinkRecExists(oPrc) = False Then
                                'タスクに存在しない場合、追加処理
                                oTask.AddPrc(oPrc)
                                oTask.Commit()
                                blnUpdateTaskDfd = True
                            End If
                        End If
                    End If

                    If oArea.LinkData.Cutting Then
                        oArea.LinkData.Cutting = False
                    End If
                Next
            End With

            ' Runs only after both loops above, because they read this list.
            m_acsPrcPosList.DeleteRec()

        End With

        'データフローの更新
        With m_acsDtPosList
            Dim lngNo As Integer

            For lngNo = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)

                If oDir.ArwKind = CDir.EArwKind.DT Then
                    Dim oDpf As Dt.CFlow = oDir.LinkData
                    Dim blnNoLinkerOnParentDfd As Boolean = False
                    If oDfd.m_acsDtPosList.LinkRecExists(oDpf) = False Then


                        If IsTopDfd Then
                            '最上位デコの場合
                            If Not oDpf.DtEntity.IsExtDt Then
                                blnNoLinkerOnParentDfd = True
                            End If
                        Else
                            Dim oPosArea As Mdl.Pos.CRect = GetPosArea()
                            If oPosArea.PosDirInList.LinkRecExists(oDpf) = False Then
                                blnNoLinkerOnParentDfd = True
                            End If
                            If oPosArea.PosDirOutList.LinkRecExists(oDpf) = False Then
                                blnNoLinkerOnParentDfd = True
                            End If
                        End If
                    End If

                End If
            Next

            ' An arrow in the edited version whose flow is not linked from any current arrow also
            ' means the task diagram must be refreshed; Cutting marks on those flows are cleared.
            With oDfd.m_acsDtPosList
                For lngNo = 0 To .Count - 1
                    Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                    If oDir.ArwKind = CDir.EArwKind.DT Then
                        Dim oDpf As Dt.CFlow = oDir.LinkData
                        If m_acsDtPosList.LinkRecExists(oDpf) = False Then
                            blnUpdateTaskDfd = True
                        End If

                        If oDir.LinkData.Cutting Then
                            oDir.LinkData.Cutting = False
                        End If
                    End If
                Next
            End With

        End With

        ' Each PROC worker in the edited version recomputes its used-data info from its new box
        ' before the base update runs.
        With oDfd.PrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)

                If oArea.BlockKind = CArea.EBlockKind.PROC Then
                    Dim oPrc As CWorker = CType(.GetLinkRec(lngNo), CWorker)

                    oPrc.ResetUseDtInfo(oArea)
                End If
            Next
        End With

        ' When the base update fails, it returns before the parent process is synced and before
        ' the task diagram is refreshed.
        If Not MyBase.UpdateOprt(v_mdlUpdateInfo) Then
            Return False
        End If

        ' Name, description and note are pushed to the parent process, but the parent is committed
        ' only when the name changed.
        If Not IsTopDfd Then
            Dim blnMdlNmChanged As Boolean = False

            If ParentPrc.Nm <> Me.Nm Then
                ParentPrc.Nm = Me.Nm
                blnMdlNmChanged = True
            End If

            ParentPrc.Dscn = Me.Dscn
            ParentPrc.Note = Me.Note

            If blnMdlNmChanged Then
                ParentPrc.Commit()
            End If

        End If

        ' Refreshed once at the end, however many additions or removals set the flag.
        If blnUpdateTaskDfd Then
            MyCtrl.UpdateTaskDfd()
        End If

        Return True
    End Function
#End Region
#Region "リファクタリングを行う"
    ''' <summary>
    ''' リファクタリングを行う
    ''' </summary>
    ''' <param name="v_mdlBefData">更新前のオブジェクト情報</param>
    ''' <remarks></remarks>
    Public Overrides Sub Refactoring(ByVal v_mdlBefData As CBaseElm)

    End Sub
#End Region
#Region "このデコ内の処理のスタア要求データを取得する"
    ''' <summary>
    ''' Appends every PROC worker's whole local data list to the caller's list; duplicates are not
    ''' filtered at this point.
    ''' </summary>
    Public Sub GetPrcLocalDt(ByVal v_acsDtList As Dt.CFlowList)
        With PrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If oArea.BlockKind = CArea.EBlockKind.PROC Then
                    Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)
                    v_acsDtList.AddList(oPrc.LocalDtList)
                End If
            Next
        End With
    End Sub
#End Region
#Region "このデコ内のデータストアを返す"
    ''' <summary>
    ''' Collects the data entity of each STORE box's flow, added with a key check into the caller's
    ''' list.
    ''' </summary>
    Public Sub GetStoreDt(ByVal v_acsDtList As Dt.CDtBaseList)
        With PrcPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oArea As CArea = CType(.GetElm(lngNo), CArea)
                If oArea.BlockKind = CArea.EBlockKind.STORE Then
                    Dim oFlow As Dt.CFlow = CType(oArea.LinkData, Dt.CFlow)
                    v_acsDtList.AddRecWithKeychk(oFlow.DtEntity)
                End If
            Next

        End With

    End Sub
#End Region
#Region "内部に存在するデータモデルを返す"
    ''' <summary>
    ''' External data is never inner. For a nested diagram, data that already appears in the
    ''' enclosing box's full data (standard elements excluded) is also left out, so only data
    ''' confined to this diagram is returned.
    ''' </summary>
    Public Sub GetInnerDt(ByVal v_acsDtList As Dt.CDtBaseList)
        Dim acsSizeDfdDt As Models.Mdl.Worker.Dt.CDtBaseList = Nothing

        If Not IsTopDfd Then
            Dim oUseDtChk As New Mdl.Sb.CUsedDt
            oUseDtChk.ClassifyDt(GetPosArea())
            acsSizeDfdDt = oUseDtChk.FullDataWithoutStdElm
        End If


        With DtPosList
            For lngNo As Integer = 0 To .Count - 1
                Dim oDir As CDir = CType(.GetElm(lngNo), CDir)
                If oDir.ArwKind = CDir.EArwKind.DT Then
                    Dim oFlwEntity As Dt.CFlow = oDir.LinkData
                    If Not (oFlwEntity.DtEntity.IsExtDt) Then
                        If IsTopDfd Then
                            v_acsDtList.AddRecWithKeychk(oFlwEntity.DtEntity)
                        Else
                            If Not (acsSizeDfdDt.ElmExists(oFlwEntity.DtEntity)) Then
                                v_acsDtList.AddRecWithKeychk(oFlwEntity.DtEntity)
                            End If
                        End If
                    End If
                End If
            Next
        End With

    End Sub
#End Region
    Public Overrides Function CreateEditForm() As FBaseEdit
        Return Nothing
    End Function
    ''' <summary>
    ''' The constructor is private, so instances come from this factory; pCreateClone uses it as
    ''' well.
    ''' </summary>
    Friend Shared Function GetNewRec() As CBaseElm
        Return New CField
    End Function
    ''' <summary>
    ''' Keys of both position lists are reset after the base class resets its own.
    ''' </summary>
    Friend Overrides Sub ResetChildKey()
        MyBase.ResetChildKey()

        m_acsPrcPosList.ResetKey()
        m_acsDtPosList.ResetKey()
    End Sub
#Region "表示アイテムを生成する"
    ''' <summary>
    ''' Boxes get their view items before arrows, and both use the same shared creator.
    ''' </summary>
    Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
        MyBase.pMakeViewItem(v_oItemMgr)

        m_acsPrcPosList.MakeViewItem(v_oItemMgr, ItemCreator)
        m_acsDtPosList.MakeViewItem(v_oItemMgr, ItemCreator)
    End Sub
#End Region
#Region "デコの短縮名にデコ名を設定する"
    ''' <summary>
    ''' Adds a row labelled with the diagram element name and an empty row ahead of the rows the
    ''' base class adds.
    ''' </summary>
    Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
        v_oRootNode.AddChild(CWordRes.Inst.ELM_NM_DFD, "")

        v_oRootNode.AddChild("", "")

        MyBase.pSetDscnTree(v_oRootNode)
    End Sub
#End Region
    Protected Overrides Function pCreateClone() As CBaseElm
        Return GetNewRec()
    End Function

#Region "デコ図内の位置情報を複写する"
    ''' <summary>
    ''' Both lists are copied with ReverseCopyFlg passed through. The target's boxes are then linked
    ''' to the target's own arrow list, so copied boxes refer to copied arrows instead of the
    ''' source's.
    ''' </summary>
    Private Sub pLinkPosCopyTo(ByVal v_recDfd As CField)

        With v_recDfd
            m_acsPrcPosList.Copy(.m_acsPrcPosList, ReverseCopyFlg)
            m_acsDtPosList.Copy(.m_acsDtPosList, ReverseCopyFlg)

            .m_acsPrcPosList.SetCloneDataLink(.m_acsDtPosList, ReverseCopyFlg)
        End With

    End Sub
#End Region

#Region "コンストラクタ・デストラクタ"
    ''' <summary>
    ''' Sets the model description to the diagram element name word.
    ''' </summary>
    Private Sub New()
        MyBase.new()

        m_sMdlDscn = CWordRes.Inst.ELM_NM_DFD
    End Sub
#End Region

#Region "データフローを入力として含む場合、指定された範囲でのデータフローの参照を更新"
    ''' <summary>
    ''' Inputs and outputs are compared in two separate passes (flag True, then False). The lists
    ''' are cleared between the passes so the output pass does not see the input results.
    ''' </summary>
    Private Sub pUpdateDtLinkSub(ByVal v_recBefPosArea As Mdl.Pos.CRect, _
                                 ByVal v_recNewPosArea As Mdl.Pos.CRect)

        Dim oDelFlowList As New Util.CList
        Dim oAddFlowList As New Util.CList

        '入力についてデータフローの追加削除確認
        v_recNewPosArea.GetDiffList(v_recBefPosArea, _
                                    oDelFlowList, _
                                    oAddFlowList, _
                                    True)

        pReflectDelAddDt(oDelFlowList, _
                         oAddFlowList, _
                         True)

        '出力についてデータフローの追加削除確認
        oDelFlowList.Clear()
        oAddFlowList.Clear()
        v_recNewPosArea.GetDiffList(v_recBefPosArea, _
                                    oDelFlowList, _
                                    oAddFlowList, _
                                    False)

        pReflectDelAddDt(oDelFlowList, _
                       oAddFlowList, _
                       False)
    End Sub
#End Region
#Region "データフローの追加削除を反映する"
    ''' <summary>
    ''' First pass: an added flow that already has an arrow attached on the relevant side (a start
    ''' box for inputs, an end box for outputs) has all its arrows removed through ReplaceDt with
    ''' Nothing. The add list is not changed in this pass, so the index always advances.
    ''' </summary>
    Private Sub pReflectDelAddDt(ByVal v_lstDel As Util.CList, _
                                 ByVal v_lstAdd As Util.CList, _
                                 ByVal v_bIsInput As Boolean)
        '追加分については
        'データフローがデコ内に存在する場合、追加、あるいは他の矢印に流用
        '追加、または流用もできない場合、削除

        Dim lngNo As Integer = 0
        With v_lstAdd
            Do While (lngNo < .Count)
                Dim oFlow As Dt.CFlow = CType(.Item(lngNo), Dt.CFlow)
                Dim oDir As Pos.CLine = CType(DtPosList.GetRecByLinkData(oFlow), Pos.CLine)

                If Not IsNothing(oDir) Then
                    If v_bIsInput And Not IsNothing(oDir.PosAreaFrom) Then
                        ReplaceDt(oFlow, Nothing)
                    ElseIf Not v_bIsInput And Not IsNothing(oDir.PosAreaTo) Then
                        ReplaceDt(oFlow, Nothing)
                    End If
                End If

                lngNo = lngNo + 1
            Loop
        End With

        '削除分を置き換える
        With v_lstDel
            ' Consumes the delete list from the front until it is empty. A deleted flow whose
            ' arrow is open on the relevant side takes over the first remaining added flow;
            ' otherwise its arrows are deleted. For example, an input del [D1] and add [A1], with
            ' D1's arrow having no start box, relinks D1's arrows to A1 and removes A1 from the
            ' add list.
            Do While (.Count > 0)
                Dim oDelFlow As Dt.CFlow = CType(.Item(0), Dt.CFlow)
                Dim oAddFlow As Dt.CFlow = Nothing
                If v_lstAdd.Count > 0 Then
                    Dim oDir As Pos.CLine = CType(DtPosList.GetRecByLinkData(oDelFlow), Pos.CLine)
                    If oDir.PosAreaFrom Is Nothing And v_bIsInput Then
                        oAddFlow = CType(v_lstAdd.Item(0), Dt.CFlow)
                        v_lstAdd.Remove(0)
                    ElseIf oDir.PosAreaTo Is Nothing And Not v_bIsInput Then
                        oAddFlow = CType(v_lstAdd.Item(0), Dt.CFlow)
                        v_lstAdd.Remove(0)
                    End If
                End If
                ReplaceDt(oDelFlow, oAddFlow)
                .Remove(0)
            Loop
        End With
    End Sub
#End Region
#Region "エリアアクセサクラス"

    ''' <summary>
    ''' List of diagram boxes; pGetNewRec makes it create CArea records when entries are built, for
    ''' example on load.
    ''' </summary>
    Public Class CAreaAcs
        Inherits Mdl.Pos.CRectList

        Public Function HasDtStore() As Boolean
            With Me
                For lngNo As Integer = 0 To .Count - 1
                    Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                    If oArea.BlockKind = CArea.EBlockKind.STORE Then
                        Return True
                    End If
                Next
            End With

            Return False
        End Function

        ''' <summary>
        ''' Adds replacement counts from the base list, each PROC worker and that worker's logic,
        ''' counting only positive results. For example, 2 from the base, 1 from a worker and a
        ''' negative return from its logic gives 3.
        ''' </summary>
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, _
                                                 ByVal v_sReplace As String) As Integer

            Dim lngRet As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

            With Me
                For lngNo As Integer = 0 To .Count - 1
                    Dim oArea As CField.CArea = CType(.GetElm(lngNo), CArea)
                    If oArea.BlockKind = CArea.EBlockKind.PROC Then
                        Dim oPrc As CWorker = CType(oArea.LinkData, CWorker)

                        Dim lngRetTmp As Integer = oPrc.ReplaceMdlInfo(v_sSearch, v_sReplace)
                        If lngRetTmp > 0 Then
                            lngRet = lngRet + lngRetTmp
                        End If

                        If oPrc.HasLogic Then
                            lngRetTmp = oPrc.Logic.ReplaceMdlInfo(v_sSearch, v_sReplace)
                            If lngRetTmp > 0 Then
                                lngRet = lngRet + lngRetTmp
                            End If
                        End If

                    End If

                Next

            End With

            Return lngRet
        End Function

        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CArea.GetNewRec()
        End Function
    End Class


    ''' <summary>
    ''' A diagram box. Its BlockKind defaults to PROC and decides whether LinkData holds a CWorker
    ''' or a Dt.CFlow.
    ''' </summary>
    Public Class CArea
        Inherits Mdl.Pos.CRect

#Region "ブロック種別"
        Public Enum EBlockKind As Integer
            PROC
            STORE
        End Enum

        Public Property BlockKind() As EBlockKind
            Get
                Return (m_eBlockKind)
            End Get
            Set(ByVal value As EBlockKind)
                m_eBlockKind = value
            End Set
        End Property
        Private m_eBlockKind As EBlockKind = EBlockKind.PROC
#End Region
#Region "データフローストアへの連結を持つか返す"
        ''' <summary>
        ''' True when any incoming or outgoing arrow is a STORE_LINK.
        ''' </summary>
        Public Function HasDtStoreLink() As Boolean
            With PosDirInList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        Return True
                    End If
                Next
            End With

            With PosDirOutList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        Return True
                    End If
                Next
            End With
            Return False
        End Function
#End Region
#Region "同一データストアのタスクをアクセスしているタスクを返す"
        ''' <summary>
        ''' For each STORE_LINK arrow, goes to the box at its other end (the start of an incoming
        ''' arrow, the end of an outgoing one) and gathers the tasks of the processes joined to that
        ''' box.
        ''' </summary>
        Public Function GetSameDtStoreAccessTask() As Tmg.Tsk.CWorkerGroupList
            Dim acsRet As New Tmg.Tsk.CWorkerGroupList

            With PosDirInList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        oLine.PosAreaFrom.GetLinkTask(acsRet)
                    End If
                Next
            End With

            With PosDirOutList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        oLine.PosAreaTo.GetLinkTask(acsRet)
                    End If
                Next
            End With

            Return acsRet

        End Function


        ''' <summary>
        ''' Every arrow's far end is cast to CWorker, so all boxes at the far ends must be PROC
        ''' boxes. Each parent task is added only once, by the ElmExists check.
        ''' </summary>
        Public Sub GetLinkTask(ByVal v_acsTaskList As Tmg.Tsk.CWorkerGroupList)
            With PosDirInList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oProc As CWorker = CType( _
                                    CType(.GetElm(lngNo), CField.CDir). _
                                        PosAreaFrom.LinkData, CWorker)
                    If v_acsTaskList.ElmExists(oProc.ParentTask) = False Then
                        v_acsTaskList.AddRec(oProc.ParentTask)
                    End If
                Next
            End With

            With PosDirOutList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oProc As CWorker = CType( _
                                    CType(.GetElm(lngNo), CField.CDir). _
                                        PosAreaTo.LinkData, CWorker)
                    If v_acsTaskList.ElmExists(oProc.ParentTask) = False Then
                        v_acsTaskList.AddRec(oProc.ParentTask)
                    End If
                Next
            End With
        End Sub

#End Region
#Region "同一データストアをアクセスしている処理を返す"
        ''' <summary>
        ''' The neighbouring box's arrows lead back to this box too, so this box's own linked record
        ''' can appear in the result; it is removed before returning.
        ''' </summary>
        Public Function GetSameDtStoreAccessProc() As CWorkerList
            Dim acsRet As New CWorkerList

            With PosDirInList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        oLine.PosAreaFrom.GetLinkPrc(acsRet)
                    End If
                Next
            End With

            With PosDirOutList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oLine As CField.CDir = CType(.GetElm(lngNo), CField.CDir)
                    If oLine.ArwKind = CDir.EArwKind.STORE_LINK Then
                        oLine.PosAreaTo.GetLinkPrc(acsRet)
                    End If
                Next
            End With

            acsRet.RemoveRec(LinkData)

            Return acsRet

        End Function


        ''' <summary>
        ''' Each far-end worker is added only when it is not already in the list, so a process
        ''' reached through several arrows appears once.
        ''' </summary>
        Public Sub GetLinkPrc(ByVal v_acsPrcList As CWorkerList)
            With PosDirInList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oProc As CWorker = CType( _
                                    CType(.GetElm(lngNo), CField.CDir). _
                                        PosAreaFrom.LinkData, CWorker)
                    If v_acsPrcList.ElmExists(oProc) = False Then
                        v_acsPrcList.AddRec(oProc)
                    End If
                Next
            End With

            With PosDirOutList
                For lngNo As Integer = 0 To .Count - 1
                    Dim oProc As CWorker = CType( _
                                    CType(.GetElm(lngNo), CField.CDir). _
                                        PosAreaTo.LinkData, CWorker)
                    If v_acsPrcList.ElmExists(oProc) = False Then
                        v_acsPrcList.AddRec(oProc)
                    End If
                Next
            End With
        End Sub

#End Region
#Region "表示要素に表示情報をセットする"
        Public Overrides Sub ReflectToDispObj()
            MyBase.ReflectToDispObj()

            Dim oBox As BoxView.CElmBox = DispItemAsBox

            ' Fill colour depends on Logic being Nothing, while the text depends on IsDfd and
            ' HasLogic. A process with no logic shows its own title, and a process that has logic
            ' shows the logic title; both label the box with the task title unless the process is
            ' a diagram.
            If BlockKind = CArea.EBlockKind.PROC Then
                oBox.Shape = BoxView.CElmBox.ShapeMode.ROUNDED_RECT

                oBox.BgColor = Color.MistyRose

                Dim oPrc As CWorker = CType(LinkData, CWorker)
                If IsNothing(oPrc.Logic) Then
                    oBox.BgColor = Color.MistyRose
                ElseIf oPrc.IsDfd Then
                    oBox.BgColor = Color.LightCyan
                Else
                    oBox.BgColor = Color.Moccasin
                End If

                If oPrc.IsDfd Then
                    oBox.Txt = oPrc.Logic.Title
                    oBox.LabelTxt = ""
                ElseIf oPrc.HasLogic Then
                    oBox.Txt = oPrc.Logic.Title
                    oBox.LabelTxt = oPrc.ParentTask.Title
                Else
                    oBox.Txt = oPrc.Title
                    oBox.LabelTxt = oPrc.ParentTask.Title
                End If

            Else
                ' Stores draw as plain rectangles showing the data title, with the element count
                ' appended for arrays: array data titled Buf with AryCnt 8 shows Buf[8].
                oBox.Shape = BoxView.CElmBox.ShapeMode.RECTANGLE

                oBox.BgColor = Color.WhiteSmoke
                Dim oFlow As Dt.CFlow = CType(LinkData, Dt.CFlow)
                oBox.Txt = oFlow.DtEntity.Title
                If oFlow.DtEntity.IsArray Then
                    oBox.Txt = oBox.Txt & "[" & oFlow.DtEntity.AryCnt & "]"
                End If
                oBox.LabelTxt = ""
                oBox.ToolTipText = oFlow.DtEntity.MakeFormatedDscn
            End If

        End Sub
#End Region

#Region "出力用XMLノードを返す"
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            ' The kind is stored as its integer value in text form.
            v_ndGroup.AddData("BLOCK_KIND", CStr(m_eBlockKind))

        End Sub
#End Region
#Region "XMLノードから情報を復元する"
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            ' A node without BLOCK_KIND leaves the kind at its default PROC.
            If v_ndGroup.GetChildVal("BLOCK_KIND").Length > 0 Then
                m_eBlockKind = CType(v_ndGroup.GetChildVal("BLOCK_KIND"), EBlockKind)
            End If

        End Sub
#End Region
        ''' <summary>
        ''' The base copy does not carry the block kind, so it is copied here into the target.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)

            With CType(v_mdlData, CField.CArea)
                .m_eBlockKind = Me.m_eBlockKind
            End With
        End Sub
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CArea
        End Function
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function
        Private Sub New()
        End Sub

    End Class
#End Region
#Region "データフローアクセサクラス"
    Public Class CDirAcs
        Inherits Mdl.Pos.CLineList

        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CDir.GetNewRec()
        End Function
    End Class
    ''' <summary>
    ''' An arrow between boxes. ArwKind defaults to DT. The shadowed properties retype the endpoints
    ''' as CArea and the link as Dt.CFlow, casting the base values on each access.
    ''' </summary>
    Public Class CDir
        Inherits Mdl.Pos.CLine
#Region "矢印種別"
        Public Enum EArwKind As Integer
            DT
            STORE_LINK
        End Enum

        Public Property ArwKind() As EArwKind
            Get
                Return (m_eArwKind)
            End Get
            Set(ByVal value As EArwKind)
                m_eArwKind = value
            End Set
        End Property
        Private m_eArwKind As EArwKind = EArwKind.DT

#End Region
#Region "開始エリアの指定"
        ''' <summary>
        ''' 開始エリアを指定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Property PosAreaFrom() As CField.CArea
            Get
                Return (CType(MyBase.PosAreaFrom, CArea))

            End Get
            Set(ByVal value As CField.CArea)
                MyBase.PosAreaFrom = CType(value, Mdl.Pos.CRect)
            End Set
        End Property
#End Region

#Region "終了エリアの指定"
        ''' <summary>
        ''' 終了エリアを指定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Property PosAreaTo() As CField.CArea
            Get
                Return (CType(MyBase.PosAreaTo, CArea))
            End Get
            Set(ByVal value As CField.CArea)
                MyBase.PosAreaTo = CType(value, Mdl.Pos.CRect)
            End Set
        End Property
#End Region
#Region "設定されているデータフローへの参照を返す"
        Public Shadows Property LinkData() As Dt.CFlow
            Get
                Return CType(MyBase.LinkData, Dt.CFlow)
            End Get
            Set(ByVal value As Dt.CFlow)
                MyBase.LinkData = value
            End Set
        End Property
#End Region
        ''' <summary>
        ''' True if either end, when present, is a STORE box.
        ''' </summary>
        Public Function ChkLinkWithStore() As Boolean
            If Not IsNothing(PosAreaFrom) Then
                If PosAreaFrom.BlockKind = CField.CArea.EBlockKind.STORE Then
                    Return True
                End If
            End If
            If Not IsNothing(PosAreaTo) Then
                If PosAreaTo.BlockKind = CField.CArea.EBlockKind.STORE Then
                    Return True
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' True only when both ends are set, they are different boxes, and exactly one of them is a
        ''' STORE: PROC to STORE gives True, while STORE to STORE, PROC to PROC and a self-loop all
        ''' give False.
        ''' </summary>
        Public Function ChkStoreLinkStat() As Boolean

            If IsNothing(PosAreaFrom) Or IsNothing(PosAreaTo) Then
                Return False 'データストアリンクになり得ないので、チェックしない
            End If
            If PosAreaFrom.Equals(PosAreaTo) Then
                Return False 'データストアリンクになり得ないので、チェックしない
            End If

            If PosAreaFrom.BlockKind = CField.CArea.EBlockKind.STORE Then
                If PosAreaTo.BlockKind = CField.CArea.EBlockKind.STORE Then
                    Return False
                End If
            ElseIf PosAreaTo.BlockKind <> CField.CArea.EBlockKind.STORE Then
                Return False
            End If
            Return True

        End Function

        Public Overrides Sub ReflectToDispObj()
            MyBase.ReflectToDispObj()
            Me.ReflectLineStyle()
            Me.ReflectLineKind()

            Dim oLine As BoxView.CElmLine = DispItemAsLine

            ' Group data draws a thicker line (width expansion 2 instead of 1). When the arrow has
            ' no memo, the method returns at this point, before PointUpdate.
            If ArwKind = CField.CDir.EArwKind.DT Then
                Dim oFlow As Dt.CFlow = LinkData
                If oFlow.DtEntity.IsGrp Then
                    oLine.LineWidthExpand = 2
                Else
                    oLine.LineWidthExpand = 1
                End If

                Dim oTxt As CComBoxviewItemRelMemo = GetRelMemo()

                If IsNothing(oTxt) Then Exit Sub

                oTxt.Txt = oFlow.DtEntity.Title
            Else
                ' A STORE_LINK arrow carries no flow text, so its related memo items are dropped
                ' and its memo-position flag is cleared.
                oLine.BgColor = Color.AliceBlue
                If oLine.RelItems.Count > 0 Then
                    oLine.RelItems.Clear()
                    Me.HasMemoAnyPos = False
                End If
            End If
            oLine.PointUpdate()
        End Sub
        Public Overrides Sub ReflectLineStyle()
            MyBase.ReflectLineStyle()

            Dim oLine As BoxView.CElmLine = DispItemAsLine

            If ArwKind = CField.CDir.EArwKind.DT Then
                ' Inner-process and external data draw solid and event data dashed; any other type
                ' keeps the style set by the base call.
                Select Case LinkData.ObjType
                    Case Dt.CDtBase.EObjType.DT_INNTERPRC, _
                        Dt.CDtBase.EObjType.DT_EXT
                        '処理内データ。定常データ
                        oLine.LineStyle = BoxView.CElmLine.ELineStyle.Solid
                    Case Dt.CDtBase.EObjType.EVNT
                        '割込み発生データはスタティックイベントデータであるため
                        '定常データと異なった表示とする
                        oLine.LineStyle = BoxView.CElmLine.ELineStyle.Dashed
                End Select
            Else
                oLine.LineStyle = BoxView.CElmLine.ELineStyle.Solid
            End If

        End Sub
#Region "XMLノード情報を返す"
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            ' Written as the integer value of the kind, and read back by GetInfoByNode under the
            ' same tag.
            v_ndGroup.AddData("ARW_KIND", CStr(m_eArwKind))

        End Sub
#End Region
#Region "XMLノードから情報を復元する"
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With v_ndGroup
                If .GetChildVal("ARW_KIND").Length > 0 Then
                    m_eArwKind = CType(.GetChildVal("ARW_KIND"), EArwKind)
                End If

            End With

            ' After loading, a DT arrow that has no memo position gets the default one and is
            ' flagged, so its flow text has somewhere to be drawn.
            If Me.ArwKind = CDir.EArwKind.DT AndAlso _
                Me.HasMemoAnyPos = False Then
                Me.SetDefMemoPos()
                Me.HasMemoAnyPos = True
            End If

        End Sub
#End Region
        ''' <summary>
        ''' The arrow kind is copied into the target after the base copy.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)

            With CType(v_mdlData, CField.CDir)
                .m_eArwKind = Me.m_eArwKind

            End With
        End Sub
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CDir
        End Function
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function
        Private Sub New()
        End Sub

    End Class
#End Region
End Class
End Namespace
