' Keeps the figure records of a chart (Mdl.Pos.CRect for blocks, Mdl.Pos.CLine for arrows) in step
' with the display items of pnlBoxView, each side reaching the other through DispItem and LinkObj.
' Panel events for adding, moving, resizing, overlapping and containment update the records and
' are re-raised as record-level events for the owner to handle. An undo list of keyed entries with
' a cursor index drives undo and redo. The actual replay is left to the overridable pUndoOprt and
' pRedoOprt, which can use the nested moved-info classes to snapshot and restore geometry and
' Z-order. Subclasses supply record creation and the new-item factory.
Imports Util

Public Class TPnlComChart
    Inherits TComCtrlDef

    ''' <summary>
    ''' One undo list entry. Key is handed back to pUndoOprt or pRedoOprt to choose the replay, and
    ''' Info carries that operation's snapshot. Disabled makes undo and redo stop at this entry with
    ''' a warning instead of replaying it.
    ''' </summary>
    Private Class CUndoInfo
        Public Key As String = ""
        Public Info As Object = Nothing
        Public Disabled As Boolean = False
    End Class

    ''' <summary>
    ''' Z-order snapshot of one figure, which subclasses extend with geometry. NewZOrder stays -1
    ''' until pMoveZOrderWithUndoInfo sets it or the first Undo records it.
    ''' </summary>
    Public Class CMovedInfo
        Public IsGrp As Boolean = False
        Public Pos As Mdl.Pos.CFigure
        Public BefZOrder As Integer = -1
        Public NewZOrder As Integer = -1
        ''' <summary>
        ''' Undo and Redo dereference Pos.DispItem, so Init must run first. Because SetLastPos is
        ''' overridable, a subclass's geometry capture also runs from here.
        ''' </summary>
        Public Sub Init(ByVal v_recPos As Mdl.Pos.CFigure)
            Me.Pos = v_recPos
            Me.SetLastPos()
        End Sub
        Public Overridable Sub SetLastPos()
            Dim oDispItem As BoxView.CElm = Me.Pos.DispItem
            Me.BefZOrder = oDispItem.ZOrderIdx
        End Sub
        Public Overridable Sub Undo()
            Dim oDispItem As BoxView.CElm = Me.Pos.DispItem

            ' Only the first Undo captures the current index as the redo target, so repeated
            ' undo/redo cycles keep it. Example: BefZOrder 2 with the item now at 5 gives
            ' NewZOrder 5 and index 2, and Redo then sets 5 again.
            If Me.NewZOrder < 0 Then Me.NewZOrder = oDispItem.ZOrderIdx
            oDispItem.ZOrderIdx = Me.BefZOrder
        End Sub
        Public Overridable Sub Redo()
            Dim oDispItem As BoxView.CElm = Me.Pos.DispItem

            oDispItem.ZOrderIdx = Me.NewZOrder
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of a group move. It never calls Init, so its own Pos stays Nothing. Its Undo and
    ''' Redo therefore skip the base class and only replay the member snapshots. IsGrp lets
    ''' pGetUndoPosListIfGrp and pOverlapChkAfterUndoOprt tell it apart from a single figure.
    ''' </summary>
    Public Class CGrpMovedInfo
        Inherits CMovedInfo
        Public PosAcs As Mdl.Pos.CFigureList
        Public BasePos As Point
        Public UndoInfoList As New Util.CList

        Public Sub InitByGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, _
                                ByVal v_pntBasePos As Point)
            Dim infMoved As CMovedInfo

            Me.IsGrp = True
            Me.PosAcs = v_acsPosList
            Me.BasePos = v_pntBasePos

            With v_acsPosList
                For i As Integer = 0 To .Count - 1 Step 1
                    Dim recPos As Mdl.Pos.CFigure = .GetElm(i)
                    infMoved = Nothing
                    ' Members of kind AREA get a block snapshot, which also covers their linked
                    ' arrows and children. Every other kind is taken as an arrow.
                    If recPos.PosKind = Models.Mdl.Pos.CFigure.EPosKind.AREA Then
                        infMoved = New CBlkMovedInfo
                    Else
                        infMoved = New CArwMovedInfo
                    End If
                    infMoved.Init(recPos)
                    Me.UndoInfoList.Add(infMoved)
                Next
            End With
        End Sub
        ''' <summary>
        ''' Members are restored in list order. The base Undo is deliberately not called, because
        ''' this object's Pos is Nothing.
        ''' </summary>
        Public Overrides Sub Undo()
            With Me.UndoInfoList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Undo()
                Next
            End With
        End Sub
        Public Overrides Sub Redo()
            With Me.UndoInfoList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Redo()
                Next
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Before and after geometry of one block. LastRect is where the block was and CurRect is where
    ''' it is now. LinkArwList and ChildList hold snapshots of the arrows attached to it and the
    ''' items inside it, so moving the block back also moves what it dragged along.
    ''' </summary>
    Public Class CBlkMovedInfo
        Inherits CMovedInfo
        Public LastRect As Rectangle
        Public CurRect As Rectangle
        Public LinkArwList As New Util.CList
        Public ChildList As New Util.CList

        ''' <summary>
        ''' Pos is converted to CRect on return, so this throws if Pos is not actually a block
        ''' record.
        ''' </summary>
        Public ReadOnly Property PosArea() As Mdl.Pos.CRect
            Get
                Return Me.Pos
            End Get
        End Property

        Public Overrides Sub SetLastPos()
            MyBase.SetLastPos()
            Dim ItmBlk As BoxView.CElmBox = PosArea.DispItem
            Dim infMoved As CMovedInfo

            ' When the view kept the position from before the drag, that becomes the undo target.
            ' Otherwise the current rectangle serves as both the before and the after state.
            If ItmBlk.HasLastPos Then
                Me.LastRect = ItmBlk.GetLastPos
            Else
                Me.LastRect = ItmBlk.Rect
            End If
            Me.CurRect = ItmBlk.Rect

            ' Arrows starting or ending at the block are snapshotted too, because moving the block
            ' shifts their ends. This method can add entries to LinkArwList on every call.
            For Each itmArw As BoxView.CElmLine In ItmBlk.StartLinkArrows
                infMoved = New CArwMovedInfo
                infMoved.Init(CType(itmArw.LinkObj, Mdl.Pos.CFigure))
                Me.LinkArwList.Add(infMoved)
            Next
            For Each itmArw As BoxView.CElmLine In ItmBlk.EndLinkArrows
                infMoved = New CArwMovedInfo
                infMoved.Init(CType(itmArw.LinkObj, Mdl.Pos.CFigure))
                Me.LinkArwList.Add(infMoved)
            Next

            With ItmBlk
                ' A child block gets a CBlkMovedInfo, whose own SetLastPos again snapshots that
                ' block's links and children. Nested blocks are therefore covered recursively to
                ' any depth.
                For i As Integer = 0 To .ChildItemCnt - 1 Step 1
                    Dim itmChild As BoxView.CElm = .ChildItemGet(i)
                    infMoved = Nothing
                    If itmChild.ItemKind = BoxView.CElm.EItemKind.BLOCK Then
                        infMoved = New CBlkMovedInfo
                    Else
                        infMoved = New CArwMovedInfo
                    End If

                    infMoved.Init(itmChild.LinkObj)
                    Me.ChildList.Add(infMoved)
                Next
            End With
        End Sub
        ''' <summary>
        ''' The base class restores the Z-order first. Then the record's Area and the view's Rect
        ''' are both set, so the model and the drawing agree, before the attached arrows and
        ''' children are restored.
        ''' </summary>
        Public Overrides Sub Undo()
            MyBase.Undo()
            Dim itmBlk As BoxView.CElmBox = Me.PosArea.DispItem

            Me.PosArea.Area = Me.LastRect
            itmBlk.Rect = Me.LastRect

            With Me.LinkArwList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Undo()
                Next
            End With
            With Me.ChildList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Undo()
                Next
            End With
        End Sub
        ''' <summary>
        ''' Mirrors Undo with CurRect. The base Redo reapplies NewZOrder, which is captured during
        ''' the first Undo when nothing set it earlier.
        ''' </summary>
        Public Overrides Sub Redo()
            MyBase.Redo()
            Dim itmBlk As BoxView.CElmBox = Me.PosArea.DispItem

            Me.PosArea.Area = Me.CurRect
            itmBlk.Rect = Me.CurRect

            With Me.LinkArwList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Redo()
                Next
            End With
            With Me.ChildList
                For i As Integer = 0 To .Count - 1 Step 1
                    CType(.Item(i), CMovedInfo).Redo()
                Next
            End With
        End Sub
    End Class

    Public Class CArwMovedInfo
        Inherits CMovedInfo
        ''' <summary>
        ''' Start as empty arrays and are filled by the view's GetLastPos or GetPos in SetLastPos.
        ''' </summary>
        Public LastPos() As Point = {}
        Public CurPos() As Point = {}
        Public LastMemoRect As Rectangle
        Public CurMemoRect As Rectangle

        Public ReadOnly Property PosDir() As Mdl.Pos.CLine
            Get
                Return Me.Pos
            End Get
        End Property
        Public Overrides Sub SetLastPos()
            MyBase.SetLastPos()
            Dim itmArw As BoxView.CElmLine = PosDir.DispItem

            If itmArw.HasLastPos Then
                itmArw.GetLastPos(Me.LastPos)
            Else
                itmArw.GetPos(Me.LastPos)
            End If
            itmArw.GetPos(Me.CurPos)
            ' An arrow with related items treats the one at index 1 as its memo box, so the memo's
            ' rectangle is saved with the arrow's points.
            If itmArw.RelItems.Count > 0 Then
                Dim itmBlkMemo As BoxView.CElmBox = itmArw.RelItems(1)
                If itmBlkMemo.HasLastPos Then
                    Me.LastMemoRect = itmBlkMemo.GetLastPos
                Else
                    Me.LastMemoRect = itmBlkMemo.Rect
                End If
                Me.CurMemoRect = itmBlkMemo.Rect
            End If
        End Sub
        Public Overrides Sub Undo()
            MyBase.Undo()
            Dim itmArw As BoxView.CElmLine = PosDir.DispItem

            ' The record is set through UpdatePos and the drawn line through PointUpdate, so both
            ' hold the same points afterwards.
            PosDir.UpdatePos(Me.LastPos)
            itmArw.PointUpdate(Me.LastPos)
            If itmArw.RelItems.Count > 0 Then
                Dim itmBlkMemo As BoxView.CElmBox = itmArw.RelItems(1)
                itmBlkMemo.Rect = Me.LastMemoRect
            End If
        End Sub
        Public Overrides Sub Redo()
            MyBase.Redo()
            Dim itmArw As BoxView.CElmLine = PosDir.DispItem

            PosDir.UpdatePos(Me.CurPos)
            itmArw.PointUpdate(Me.CurPos)
            If itmArw.RelItems.Count > 0 Then
                Dim itmBlkMemo As BoxView.CElmBox = itmArw.RelItems(1)
                itmBlkMemo.Rect = Me.CurMemoRect
            End If
        End Sub
    End Class


    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.Edit.For.Chart")

    ''' <summary>
    ''' Set by SetInfo and exposed unchanged through DataInfo.
    ''' </summary>
    Private m_oDataInfo As Mdl.CBaseElm
    ''' <summary>
    ''' Factory for new display items. pAddBlock and pAddArrow take items from it, and
    ''' pSetNewUnitMethod replaces it and also hands it to the panel.
    ''' </summary>
    Protected m_oNewUnitObj As New CComBoxviewMakeItem

    ''' <summary>
    ''' Undo stack. m_iUndoIdx points at the last applied entry, so -1 means nothing to undo, and
    ''' entries after the cursor are the redo candidates. Example: 3 entries with index 2 allow undo
    ''' only. After one undo the index is 1, and redo replays entry 2.
    ''' </summary>
    Dim m_lstUndoList As New Util.CList
    Dim m_iUndoIdx As Integer = -1
    Dim m_iMoveAreaLinkCnt As Integer = -1
    ''' <summary>
    ''' The item under the last right click, stored so handlers of the right-click events can read
    ''' it through TmpElm.
    ''' </summary>
    Private m_oTmpElm As BoxView.CElm

    Public Property ItemMgr() As BoxView.CElmMgr
        Get
            Return Me.pnlBoxView.ItemMgr
        End Get
        Set(ByVal Value As BoxView.CElmMgr)
            Me.pnlBoxView.ItemMgr = Value
        End Set
    End Property

    Public Property IsPanelMove() As Boolean
        Get
            Return Me.pnlBoxView.IsPanelMove
        End Get
        Set(ByVal Value As Boolean)
            Me.pnlBoxView.IsPanelMove = Value
        End Set
    End Property

    Public Function TmpElm() As BoxView.CElm
        Return Me.m_oTmpElm
    End Function

    Public ReadOnly Property DataInfo() As Mdl.CBaseElm
        Get
            Return Me.m_oDataInfo
        End Get
    End Property

    Public Event BlockRightClick(ByVal v_recPosArea As Mdl.Pos.CRect, ByVal v_pntPos As System.Drawing.Point)
    Public Event ArrowRightClick(ByVal v_recPosDir As Mdl.Pos.CLine, ByVal v_pntPos As System.Drawing.Point)
    Public Event GrpRightClick(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntPos As System.Drawing.Point, ByVal v_pntBasePos As Point)
    Public Event BlockDblClick(ByVal v_recPosArea As Mdl.Pos.CRect)
    Public Event ArrowDblClick(ByVal v_recPosDir As Mdl.Pos.CLine)
    Public Event BlockSelected(ByVal v_recPosArea As Mdl.Pos.CRect)
    Public Event ArrowSelected(ByVal v_recPosDir As Mdl.Pos.CLine)
    Public Event BlockAdd(ByVal v_recPosArea As Mdl.Pos.CRect)
    Public Event ArrowAdd(ByVal v_recPosDir As Mdl.Pos.CLine)
    Public Event LinkChange(ByVal v_recPosArea As Mdl.Pos.CRect, ByVal v_recPosDir As Mdl.Pos.CLine, ByVal v_eLinkPos As BoxView.TField.EArrowLinkEdge, ByVal v_bOverLap As Boolean)
    Public Event LinkChangeOnBlock(ByVal v_recPosArea As Mdl.Pos.CRect)
    Public Event BlockContainChange(ByVal v_recParentPos As Mdl.Pos.CRect, ByVal v_recChildPos As Mdl.Pos.CRect, ByVal v_bContain As Boolean)
    Public Event ArrowContainChange(ByVal v_recParentPos As Mdl.Pos.CRect, ByVal v_recChildPos As Mdl.Pos.CLine, ByVal v_bContain As Boolean)
    Public Event BlockMove(ByVal v_recPosArea As Mdl.Pos.CRect)
    Public Event ArrowMove(ByVal v_recPosDir As Mdl.Pos.CLine)
    Public Event MoveStart(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event MoveEnd(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event MoveStartForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
    Public Event MoveEndForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
    Public Event RightClick(ByVal v_pntPos As System.Drawing.Point)
    Public Event ItemDelKeyDn(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event ItemGrpDelKeyDn(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
    Public Event KeyCtrlC(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event KeyCtrlX(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event KeyCtrlCForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
    Public Event KeyCtrlXForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
    Public Event KeyCtrlPlus(v_oKeyCode As Keys, ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event ItemAdded(ByVal v_oItem As BoxView.CElm)
    Protected Event ScaleChanged()

    Public Sub DrawRefresh()

    End Sub

    Public Overridable Sub SetInfo(ByVal v_recDataInfo As Mdl.CBaseElm)
        Me.m_oDataInfo = v_recDataInfo
    End Sub
    Public Overridable Sub GetInfo(ByVal v_recDataInfo As Mdl.CBaseElm)

    End Sub

    Public Sub AddControl(ByVal v_oPanel As TComCtrlDef)
        Me.pnlBoxView.AddControl(v_oPanel)
    End Sub

    ''' <summary>
    ''' Returns to the empty state. With index -1, both pHasUndoInfo and pHasRedoInfo report False.
    ''' </summary>
    Public Sub ClearUndoInfo()
        Me.m_lstUndoList.Clear()
        Me.m_iUndoIdx = -1
    End Sub
    Public Sub ResetScrollPos()
        Me.pnlBoxView.ResetScrollPos()
    End Sub
    Public Sub SetScale(ByVal v_iPercent As Integer)
        Me.pnlBoxView.SetScale(v_iPercent)
    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

    End Sub

    ''' <summary>
    ''' Overridable record factory. bcpnlChartPanel_ItemAdded uses it for blocks drawn in the panel,
    ''' and pMakeBlockWithArw gives up and returns Nothing when it yields Nothing.
    ''' </summary>
    Protected Overridable Function pMakeNewPosArea() As Mdl.Pos.CRect
        Return Mdl.Pos.CRect.GetNewRec
    End Function

    ''' <summary>
    ''' Overridable record factory for arrows, used by bcpnlChartPanel_ItemAdded and
    ''' pMakeBlockWithArw.
    ''' </summary>
    Protected Overridable Function pMakeNewPosDir() As Mdl.Pos.CLine
        Return Mdl.Pos.CLine.GetNewRec
    End Function

    Protected Sub pSetNewUnitMethod(ByVal v_oNewUnitObj As CComBoxviewMakeItem)
        ' The field and the panel's new-item operator are set together, so items the panel creates
        ' and items added through pAddBlock/pAddArrow come from the same factory.
        Me.m_oNewUnitObj = v_oNewUnitObj
        Me.pnlBoxView.SetNewItemOprt(Me.m_oNewUnitObj)
    End Sub

    'Itemの削除
    Protected Sub pDelBlock(ByVal v_recPosArea As Mdl.Pos.CRect)
        ' The record's links are cut before its display item is removed from the panel.
        v_recPosArea.CutLink()
        Me.pnlBoxView.RemoveItem(v_recPosArea.DispItem)
    End Sub

    Protected Sub pDelArrow(ByVal v_recPosDir As Mdl.Pos.CLine)
        v_recPosDir.ClearPosLink()
        Me.pnlBoxView.RemoveItem(v_recPosDir.DispItem)
    End Sub

    Protected Sub pUpdateItemView(ByVal v_recPos As Mdl.Pos.CFigure)
        ' Pushes the record's state into its display item, then repaints the whole panel.
        v_recPos.ReflectToDispObj()
        Me.pnlBoxView.Refresh()
    End Sub

    Protected Sub pChartRefeshAndFocus()
        With Me.pnlBoxView
            .Refresh()
            .SetFocus()
        End With
    End Sub
    Protected Sub pLinkDisplayItem(ByVal v_acsPosAreaList As Mdl.Pos.CRectList, ByVal v_acsPosDirList As Mdl.Pos.CLineList)
        ' Order of steps: block-arrow links first, then containment for blocks and then arrows,
        ' then each record's view state, and finally a single repaint for the whole batch.
        Me.m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)

        v_acsPosAreaList.ReflectItemLink()
        v_acsPosAreaList.ReflectItemContainLink()
        v_acsPosDirList.ReflectItemContainLink()
        v_acsPosAreaList.ReflectItemView()
        v_acsPosDirList.ReflectItemView()

        Me.pnlBoxView.Refresh()
        Me.m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    Protected Sub pReflectZOrder(ByVal v_acsPosAreaList As Mdl.Pos.CRectList, ByVal v_acsPosDirList As Mdl.Pos.CLineList)
        ' Copies Z-order from the view into the records, the opposite direction of
        ' pLinkDisplayItem. This is done for blocks and then for arrows.
        Me.pReflectZOrder(v_acsPosAreaList)
        Me.pReflectZOrder(v_acsPosDirList)
    End Sub
    Protected Sub pReflectZOrder(ByVal v_acsPosList As Mdl.Pos.CFigureList)
        With v_acsPosList
            For i As Integer = 0 To .Count - 1 Step 1
                Dim recPos As Mdl.Pos.CFigure = .GetElm(i)
                Dim itmChange As BoxView.CElm = recPos.DispItem
                recPos.ZOrder = itmChange.ZOrderIdx
            Next
        End With
    End Sub

    Protected Sub pAddItem(ByVal v_recPos As Mdl.Pos.CFigure)
        ' Anything not of kind AREA is added as an arrow.
        If v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            Me.pAddBlock(v_recPos)
        Else
            Me.pAddArrow(v_recPos)
        End If
    End Sub

    Protected Sub pAddBlock(ByVal v_recPosArea As Mdl.Pos.CRect)
        ' The display item is attached before InitDispObj so that InitDispObj has an item to fill.
        ' The item is added to the panel only after it has been initialised.
        v_recPosArea.DispItem = Me.m_oNewUnitObj.GetNewBlock
        v_recPosArea.InitDispObj()
        Me.pnlBoxView.AddItem(v_recPosArea.DispItem)
    End Sub
    Protected Sub pAddArrow(ByVal v_recPosDir As Mdl.Pos.CLine)
        v_recPosDir.DispItem = Me.m_oNewUnitObj.GetNewArrow
        v_recPosDir.InitDispObj()
        Me.pnlBoxView.AddItem(v_recPosDir.DispItem)
    End Sub

    Protected Sub pResetPosOrder(ByVal v_acsPosAreaList As Mdl.Pos.CRectList, _
                                        ByVal v_acsPosDirList As Mdl.Pos.CLineList)
        ' Both lists are emptied and refilled in the panel manager's block and arrow order, so
        ' record order follows the view. Memo boxes are skipped because they belong to arrows
        ' rather than standing as blocks.
        v_acsPosAreaList.ClearRec()
        v_acsPosDirList.ClearRec()
        With Me.pnlBoxView.ItemMgr
            For i As Integer = 0 To .BlkCnt - 1 Step 1
                Dim itmBlock As CComBoxviewItemBox = .GetBlk(i)
                If Not itmBlock.IsMemo Then
                    Dim recPos As Mdl.Pos.CFigure = itmBlock.LinkObj
                    v_acsPosAreaList.AddRec(recPos)
                End If
            Next
            For i As Integer = 0 To .ArwCnt - 1 Step 1
                Dim recPos As Mdl.Pos.CFigure = CType(.GetArw(i), CComBoxviewItemArrow).LinkObj
                v_acsPosDirList.AddRec(recPos)
            Next
        End With
    End Sub
    Protected Function pChkItemLinkValid() As Boolean
        ' Returns False at the first block or arrow whose linked record is missing or has an empty
        ' Key. An empty panel passes.
        With Me.pnlBoxView.ItemMgr
            For i As Integer = 0 To .BlkCnt - 1 Step 1
                Dim itmBlock As CComBoxviewItemBox = .GetBlk(i)
                If Not Me.pChkLinkPosValid(itmBlock.LinkObj) Then Return False
            Next
            For i As Integer = 0 To .ArwCnt - 1 Step 1
                Dim itmBlock As CComBoxviewItemArrow = .GetArw(i)
                If Not Me.pChkLinkPosValid(itmBlock.LinkObj) Then Return False
            Next
        End With
        Return True
    End Function
    Protected Function pChkLinkPosValid(ByVal v_recPos As Mdl.Pos.CFigure) As Boolean
        ' A figure is valid only if it exists and has a non-empty Key.
        If IsNothing(v_recPos) Then Return False
        If v_recPos.Key.Length = 0 Then Return False

        Return True
    End Function

    Protected Sub pSelectItemGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList)
        ' Collects each record's display item and selects them together as one group in the panel.
        Dim colSelectingItems As New Collection
        With v_acsPosList
            For i As Integer = 0 To .Count - 1 Step 1
                Dim recPos As Mdl.Pos.CFigure = .GetElm(i)
                colSelectingItems.Add(recPos.DispItem)
            Next
        End With
        Me.pnlBoxView.SelectItemByGroup(colSelectingItems)
    End Sub

    Protected Function pMakeBlockWithArw(ByVal v_recPosFrom As Mdl.Pos.CRect, _
                                            ByVal v_bToRight As Boolean, _
                                            ByVal v_bWithMemo As Boolean) As Mdl.Pos.CLine
        ' Builds a new block the same size as v_recPosFrom, placed 70 px to its right or 50 px
        ' below it, plus an arrow between them. Example: source (100,100,80,40) to the right gives
        ' a new block at (250,100), and the arrow runs from (179,120) to (251,120), each end one
        ' pixel inside its block.
        Dim recPosTo As Mdl.Pos.CRect = Me.pMakeNewPosArea
        If recPosTo Is Nothing Then Return Nothing

        Dim recToArea As Rectangle = v_recPosFrom.Area
        Dim szArea As Size = recToArea.Size
        Dim pntNew As Point

        With v_recPosFrom.Area
            If v_bToRight Then
                pntNew = New Point(.Right + 70, .Top)
            Else
                pntNew = New Point(.Left, .Bottom + 50)
            End If

            recPosTo.Area = New Rectangle(pntNew, szArea)
        End With

        Dim pntFroms(1) As Point
        Dim iY As Integer
        With v_recPosFrom.Area
            If v_bToRight Then
                ' The / operator divides in floating point and the sum is rounded on assignment to
                ' Integer. Odd heights or widths therefore land on a rounded middle.
                iY = (.Top + (.Height / 2))
                pntFroms(0) = New Point(.Right - 1, iY)
                pntFroms(1) = New Point(recPosTo.Location.X + 1, iY)
            Else
                Dim iX As Integer = (.Left + (.Width / 2))
                pntFroms(0) = New Point(iX, .Bottom - 1)
                pntFroms(1) = New Point(iX, recPosTo.Location.Y + 1)
            End If
        End With
        ' Only PosAreaTo is set here. The source block is not linked by this method, and adding
        ' both figures is left to the caller.
        Dim recPosDir As Mdl.Pos.CLine = Me.pMakeNewPosDir

        With recPosDir
            .UpdatePos(pntFroms)
            If v_bWithMemo Then
                .HasMemoAnyPos = True
                .SetDefMemoPos()
            End If
        End With
        recPosDir.PosAreaTo = recPosTo
        Return recPosDir
    End Function

    Protected Function pGetMovedCopyItem(ByVal v_recOrgPos As Mdl.Pos.CFigure, ByVal v_pntPos As System.Drawing.Point, ByVal v_bIsCut As Boolean) As Mdl.Pos.CFigure
        '移動の場合
        Dim recPos As Mdl.Pos.CFigure = v_recOrgPos
        ' In both branches the returned record sits at v_pntPos. For a cut it is the same object
        ' that was passed in, and for a copy it is a new one.
        If v_bIsCut Then
            '他の項目が全部ペーストされた後も見通しをよくするため
            'No=-1をセットしておく
            recPos.MoveTo(v_pntPos)
            recPos.No = -1
            recPos.ClrCloneLink()
        Else
            '複写の場合にはコピーを作成する
            recPos = v_recOrgPos.CreateMovedCopy(v_pntPos)
        End If
        Return recPos
    End Function

    Protected Sub pUndoOprt()
        ' Replays the entry at the cursor. Only a successful replay moves the cursor back one,
        ' making that entry the next redo. A disabled entry or a failed replay leaves the cursor
        ' in place and shows a warning.
        If Not Me.pHasUndoInfo Then Return
        With CType(Me.m_lstUndoList.Item(Me.m_iUndoIdx), CUndoInfo)
            If .Disabled Then
                'ゴミ情報のため処理をしない
                Util.CMsgMgr.ViewWarn(Models.CComMsgRes.CANT_UNDO)
                Return
            End If

            If Me.pUndoOprt(.Key, .Info) Then
                '完了の場合Undo情報をずらす
                Me.m_iUndoIdx -= 1
            Else
                Util.CMsgMgr.ViewWarn(Models.CComMsgRes.CANT_UNDO)
            End If
        End With
    End Sub

    Protected Sub pRedoOprt()
        ' The cursor moves forward before the replay, because the entry to redo is the one just
        ' after the last applied entry.
        If Not Me.pHasRedoInfo Then Return

        Me.m_iUndoIdx += 1
        With CType(Me.m_lstUndoList.Item(Me.m_iUndoIdx), CUndoInfo)
            If .Disabled Then
                'ゴミ情報のため処理をしない
                ' The index goes back, as nothing was replayed.
                Me.m_iUndoIdx -= 1
                Util.CMsgMgr.ViewWarn(Models.CComMsgRes.CANT_REDO)
                Return
            End If

            ' A failed replay puts the cursor back, so the same entry stays the redo candidate.
            If Not Me.pRedoOprt(.Key, .Info) Then
                'RedoできなかったときはUndo情報をずらし戻す
                Me.m_iUndoIdx -= 1
                Util.CMsgMgr.ViewWarn(Models.CComMsgRes.CANT_REDO)
            End If
        End With
    End Sub

    Protected Function pGetCurUndoInfo() As Object
        ' Returns the CUndoInfo wrapper rather than its Info. That wrapper is the object
        ' pSetDisableUndoInfo expects.
        If Not Me.pHasUndoInfo Then Return Nothing
        Return Me.m_lstUndoList.Item(Me.m_iUndoIdx)
    End Function

    Protected Sub pSetDisableUndoInfo(ByVal v_oInfo As Object)
        ' A Nothing argument is ignored. Anything else must be a CUndoInfo, such as the value from
        ' pGetCurUndoInfo.
        If IsNothing(v_oInfo) Then Return
        CType(v_oInfo, CUndoInfo).Disabled = True
    End Sub

    ''' <summary>
    ''' Base hook. With no body it returns False, so undo shows the warning until a subclass
    ''' implements the replay for each key.
    ''' </summary>
    Protected Overridable Function pUndoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean

    End Function

    ''' <summary>
    ''' Base hook returning False. Redo then reverts the cursor and warns unless a subclass handles
    ''' the key.
    ''' </summary>
    Protected Overridable Function pRedoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean

    End Function

    Protected Function pHasUndoInfo() As Boolean
        ' Undo is possible only when the cursor is a valid list index.
        If Me.m_iUndoIdx < 0 Then Return False
        If Me.m_iUndoIdx >= Me.m_lstUndoList.Count Then Return False
        Return True
    End Function
    Protected Function pHasRedoInfo() As Boolean
        ' Redo needs an entry after the cursor. Example: 3 entries with index 2 gives next 3, so
        ' False, while index -1 with a non-empty list gives next 0, so True.
        Dim iNextUndoIdx As Integer = Me.m_iUndoIdx + 1
        If iNextUndoIdx < 0 Then Return False
        If iNextUndoIdx >= Me.m_lstUndoList.Count Then Return False
        Return True
    End Function

    Protected Sub pSetUndoInfo(ByVal v_sKey As String, ByVal v_oInfo As Object)
        Dim oUndoInfo As New CUndoInfo
        oUndoInfo.Key = v_sKey
        oUndoInfo.Info = v_oInfo

        ' RemoveFrom at the new cursor drops any redo entries from there on, so the appended entry
        ' sits at the cursor. Example: 4 entries at index 1 end up as 3 entries at index 2.
        Me.m_iUndoIdx += 1
        With Me.m_lstUndoList
            .RemoveFrom(Me.m_iUndoIdx)
            .Add(oUndoInfo)
        End With
    End Sub

    Protected Sub pRemoveLastUndoInfo(ByVal v_sKey As String, ByVal v_oInfo As Object)
        With Me.m_lstUndoList
            ' Searches from the newest entry backwards and removes only the latest one matching
            ' both key and Info. The cursor then steps back one. With no match, nothing changes.
            For i As Integer = .Count - 1 To 0 Step -1
                Dim oUndoInfo As CUndoInfo = CType(.Item(i), CUndoInfo)
                If oUndoInfo.Key = v_sKey And oUndoInfo.Info.Equals(v_oInfo) Then
                    .Remove(i)
                    Me.m_iUndoIdx -= 1
                    Exit For
                End If
            Next
        End With
    End Sub

    Protected Sub pSetUndoMoveInfo(ByVal v_sKey As String, ByVal v_recPos As Mdl.Pos.CFigure)
        ' The snapshot is taken at call time: the view's recorded last position is the before
        ' state, and the current position is the after state.
        Me.pSetUndoInfo(v_sKey, Me.pMakeUndoMoveInfo(v_recPos))
    End Sub
    Protected Sub pSetUndoMoveInfo(ByVal v_sKey As String, ByVal v_acsPosList As Mdl.Pos.CFigureList, _
                                                            ByVal v_pntBasePos As Point)
        ' Each group member gets its own snapshot. The group base point is kept with them.
        Dim oUndoInfo As New CGrpMovedInfo
        oUndoInfo.InitByGrp(v_acsPosList, v_pntBasePos)
        Me.pSetUndoInfo(v_sKey, oUndoInfo)
    End Sub

    Protected Function pMakeUndoMoveInfo(ByVal v_recPos As Mdl.Pos.CFigure) As CMovedInfo
        Dim oUndoInfo As CMovedInfo
        ' Blocks get a block snapshot, which includes attached arrows and children. Every other
        ' kind gets an arrow snapshot.
        If v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            oUndoInfo = New CBlkMovedInfo
        Else
            oUndoInfo = New CArwMovedInfo
        End If
        oUndoInfo.Init(v_recPos)
        Return oUndoInfo
    End Function

    Protected Function pGetUndoPosListIfGrp(ByVal v_oInfo As Object) As Mdl.Pos.CFigureList
        ' Gives the member list for a group snapshot and Nothing for a single figure. v_oInfo must
        ' be a CMovedInfo.
        With CType(v_oInfo, CMovedInfo)
            If Not .IsGrp Then Return Nothing

            Dim oGrp As CGrpMovedInfo = CType(v_oInfo, CGrpMovedInfo)
            Return oGrp.PosAcs
        End With
    End Function

    Protected Sub pOverlapChkAfterUndoOprt(ByVal v_oInfo As Object, ByVal v_recPos As Mdl.Pos.CFigure, _
                                                    ByVal v_bRestored As Boolean)
        ' After a geometry undo or redo, the panel's overlap check runs again so links and
        ' containment match the restored positions. When v_bRestored is set, each block's incoming
        ' and outgoing arrows are checked too. A group is then reselected as a group, and the
        ' panel repaints and takes focus.
        With CType(v_oInfo, CMovedInfo)
            If Not .IsGrp Then
                Me.pOverlapChk(v_recPos)
                'Undoにより復帰した場合にはブロックに接続する情報を更新する
                If v_bRestored AndAlso v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then Me.pOverlapChkLinkDir(v_recPos)
            Else
                Dim oUndoInfo As CGrpMovedInfo = CType(v_oInfo, CGrpMovedInfo)
                Me.pOverlapChk(oUndoInfo.PosAcs)
                With oUndoInfo.PosAcs
                    For i As Integer = 0 To .Count - 1 Step 1
                        Dim recPos As Mdl.Pos.CFigure = .GetElm(i)
                        'Undoにより復帰した場合にはブロックに接続する情報を更新する
                        If v_bRestored AndAlso recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then Me.pOverlapChkLinkDir(recPos)
                    Next
                End With
                Me.pSelectItemGrp(oUndoInfo.PosAcs)
            End If
            Me.pChartRefeshAndFocus()
        End With
    End Sub

    Protected Function pMoveUndo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        ' The snapshot restores both records and view. The scroll position is then reset. For a
        ' group snapshot the returned Pos is Nothing, because InitByGrp never sets it.
        With CType(v_oInfo, CMovedInfo)
            .Undo()
            Me.pnlBoxView.ResetScrollPos()
            Return .Pos
        End With
    End Function

    Protected Function pMoveRedo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        With CType(v_oInfo, CMovedInfo)
            .Redo()
            Me.pnlBoxView.ResetScrollPos()
            Return .Pos
        End With
    End Function

    Protected Function pMoveZOrderUndo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        ' Unlike CMovedInfo.Undo, which writes the index directly, this goes through the panel's
        ' ChangeZOder so the panel reorders its items, and then pushes the record to the view.
        With CType(v_oInfo, CMovedInfo)
            With CType(v_oInfo, CMovedInfo)
                Me.pnlBoxView.ChangeZOder(.Pos.DispItem, .BefZOrder)
                Me.pUpdateItemView(.Pos)
            End With
            Return .Pos
        End With
    End Function

    Protected Function pMoveZOrderRedo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        With CType(v_oInfo, CMovedInfo)
            With CType(v_oInfo, CMovedInfo)
                Me.pnlBoxView.ChangeZOder(.Pos.DispItem, .NewZOrder)
                Me.pUpdateItemView(.Pos)
            End With
            Return .Pos
        End With
    End Function

    Protected Sub pMoveZOrderWithUndoInfo(ByVal v_sKey As String, ByVal v_recPos As Mdl.Pos.CFigure, _
                                                ByVal v_bToTop As Boolean)
        ' The Z index is captured before and after moving to the front or back. The entry
        ' therefore holds both ends for pMoveZOrderUndo and pMoveZOrderRedo. The record's ZOrder
        ' field is left to pReflectZOrder.
        Dim itmDisp As BoxView.CElm = v_recPos.DispItem
        Dim oMovedInfo As New CMovedInfo
        oMovedInfo.Pos = v_recPos
        oMovedInfo.BefZOrder = itmDisp.ZOrderIdx
        If v_bToTop Then
            Me.pnlBoxView.MoveZOder(itmDisp, BoxView.TField.EZorderMode.TO_FRONT)
        Else
            Me.pnlBoxView.MoveZOder(itmDisp, BoxView.TField.EZorderMode.TO_BACK)
        End If
        oMovedInfo.NewZOrder = itmDisp.ZOrderIdx
        Me.pSetUndoInfo(v_sKey, oMovedInfo)
        Me.pUpdateItemView(v_recPos)
    End Sub

    '//////////////////////////////////////////////////////////////////

    Protected Sub pSetPosLinkOnBlock(ByVal v_unitBlock As CComBoxviewItemBox)
        ' Rebuilds the block record's links from the view. Its links are cleared, then each start
        ' arrow is linked as an arrow leaving the block and each end arrow as one entering it. The
        ' view parent becomes the record's parent, and each child that has a record gets this
        ' block as its parent.
        Me.m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim recPosArea As Mdl.Pos.CRect = v_unitBlock.LinkObj
        recPosArea.ClearPosLink()

        With v_unitBlock
            For Each unitArrow As CComBoxviewItemArrow In .StartLinkArrows
                Me.pSetPosLink(recPosArea, unitArrow.LinkObj, BoxView.TField.EArrowLinkEdge.StartOfArrow)
            Next
            For Each unitArrow As CComBoxviewItemArrow In .EndLinkArrows
                Me.pSetPosLink(recPosArea, unitArrow.LinkObj, BoxView.TField.EArrowLinkEdge.EndOfArrow)
            Next
            If Not IsNothing(v_unitBlock.ParentItem) Then
                recPosArea.ParentPosArea = CType(v_unitBlock.ParentItem.LinkObj, Mdl.Pos.CFigure)
            End If
            For i As Integer = 0 To .ChildItemCnt - 1
                Dim recPosChild As Mdl.Pos.CFigure = .ChildItemGet(i).LinkObj
                If IsNothing(recPosChild) Then Continue For
                recPosChild.ParentPosArea = recPosArea
            Next
        End With

        Me.m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    Protected Sub pSetPosLink(ByVal v_recPosArea As Mdl.Pos.CRect, ByVal v_recPosDir As Mdl.Pos.CLine, _
                                    ByVal v_eLinkPos As BoxView.TField.EArrowLinkEdge)
        ' Does nothing unless both records exist. StartOfArrow means the arrow leaves the block,
        ' and any other edge means it enters.
        If IsNothing(v_recPosArea) Or IsNothing(v_recPosDir) Then Return

        If v_eLinkPos = BoxView.TField.EArrowLinkEdge.StartOfArrow Then
            v_recPosArea.LinkWithStartOfDir(v_recPosDir)
        Else
            v_recPosArea.LinkWithEndOfDir(v_recPosDir)
        End If
    End Sub

    Protected Sub pOverlapChk(ByVal v_recPos As Mdl.Pos.CFigure)
        ' The panel checks the record's display item against the other items for overlaps.
        Me.pnlBoxView.OverlapChk(v_recPos.DispItem)
    End Sub

    Protected Sub pOverlapChk(ByVal v_recPosList As Mdl.Pos.CFigureList)
        ' Runs the panel overlap check for each record's display item in list order.
        With v_recPosList
            For i As Integer = 0 To .Count - 1 Step 1
                Dim recPos As Mdl.Pos.CFigure = .GetElm(i)
                Me.pnlBoxView.OverlapChk(recPos.DispItem)
            Next
        End With
    End Sub

    Protected Sub pOverlapChkLinkDir(ByVal v_recArea As Mdl.Pos.CRect)
        ' Rechecks the arrows entering the block and then those leaving it.
        Me.pOverlapChk(v_recArea.PosDirInList)
        Me.pOverlapChk(v_recArea.PosDirOutList)
    End Sub

    Public Sub CorrectPosLink(ByVal v_acsAreaList As Mdl.Pos.CRectList, _
                                ByVal v_acsDirList As Mdl.Pos.CLineList)
        ' Block links are corrected against the arrow list first, then arrow links against the
        ' block list.
        v_acsAreaList.CorrectPosLink(v_acsDirList)
        v_acsDirList.CorrectPosLink(v_acsAreaList)
    End Sub

    '変数強調
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        ' The base class highlights first, then the same target text is passed to the panel.
        MyBase.HighlightText(v_sTarget)
        Me.pnlBoxView.HighlightText = v_sTarget
    End Sub

    'Region "BOXVIEW Events"
    Private Sub bcpnlChartPanel_ItemSelected(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.ItemSelected
        ' Memo boxes raise no selection event. Blocks and arrows raise their own event with the
        ' linked record, and other kinds raise nothing.
        If v_oItem.IsMemoItem Then Return
        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                RaiseEvent BlockSelected(v_oItem.LinkObj)
            Case BoxView.CElm.EItemKind.ARROW
                RaiseEvent ArrowSelected(v_oItem.LinkObj)
        End Select
    End Sub
    ''' <summary>
    ''' Items without a record are ignored, except a group, which has none of its own. For a group,
    ''' the arrows listed in LinkFroms and LinkTos are updated as well as the members.
    ''' </summary>
    Private Sub bcpnlChartPanel_ItemMoved(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.ItemMoved
        If IsNothing(v_oItem.LinkObj) AndAlso v_oItem.ItemKind <> BoxView.CElm.EItemKind.GROUP Then Return
        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                Me.pBlkPosUpdate(v_oItem)
            Case BoxView.CElm.EItemKind.ARROW
                Me.pArwPosUpdate(v_oItem)
            Case BoxView.CElm.EItemKind.GROUP
                ' Each group member is updated by its kind, and kinds other than block and arrow
                ' are skipped.
                Dim oItemGrp As BoxView.CElmGrp = v_oItem
                For Each itm As BoxView.CElm In oItemGrp.Items
                    Select Case itm.ItemKind
                        Case BoxView.CElm.EItemKind.BLOCK
                            Me.pBlkPosUpdate(itm)
                        Case BoxView.CElm.EItemKind.ARROW
                            Me.pArwPosUpdate(itm)
                    End Select
                Next
                For Each itm As BoxView.CElm In oItemGrp.LinkFroms
                    Me.pArwPosUpdate(itm)
                Next
                For Each itm As BoxView.CElm In oItemGrp.LinkTos
                    Me.pArwPosUpdate(itm)
                Next
            Case Else
                Return
        End Select
    End Sub
    Private Sub bcpnlChartPanel_ItemResized(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.ItemResized
        ' A resized memo box is mapped to its owning arrow's record (RelParent), so the arrow and
        ' memo are pushed to the view together. A memo with no parent uses its own record. Kinds
        ' other than block and group only trigger the repaint.
        Dim recPos As Mdl.Pos.CFigure = Nothing
        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                If v_oItem.IsMemoItem Then
                    If Not IsNothing(v_oItem.RelParent) Then
                        recPos = v_oItem.RelParent.LinkObj
                    Else
                        recPos = v_oItem.LinkObj
                    End If
                Else
                    recPos = v_oItem.LinkObj
                End If
                recPos.ReflectToDispObj()
            Case BoxView.CElm.EItemKind.GROUP
                Dim oItemGrp As BoxView.CElmGrp = v_oItem
                For Each itm As BoxView.CElm In oItemGrp.Items
                    recPos = itm.LinkObj
                    recPos.ReflectToDispObj()
                Next
        End Select
        Me.pnlBoxView.Refresh()
    End Sub
    Private Sub pBlkPosUpdate(ByVal v_itmBlk As CComBoxviewItemBox)
        ' Copies the view rectangle into the record, then recurses into children so contained
        ' blocks and arrows follow. ArrowMove fires for each child arrow and BlockMove for each
        ' block after its children. An outer block therefore reports last.
        If IsNothing(v_itmBlk.LinkObj) Then Return

        Dim recPosArea As Mdl.Pos.CRect = v_itmBlk.LinkObj
        recPosArea.Area = v_itmBlk.Rect

        With v_itmBlk
            For i As Integer = 0 To .ChildItemCnt - 1 Step 1
                Dim itmChild As BoxView.CElm = .ChildItemGet(i)
                If itmChild.ItemKind = BoxView.CElm.EItemKind.BLOCK Then
                    Me.pBlkPosUpdate(itmChild)
                Else
                    Dim itmArw As BoxView.CElmLine = itmChild
                    Dim recPosDir As Mdl.Pos.CLine = itmChild.LinkObj
                    recPosDir.UpdatePos(itmArw.GetPos)
                    RaiseEvent ArrowMove(recPosDir)
                End If
            Next
        End With
        RaiseEvent BlockMove(recPosArea)
    End Sub
    Private Sub pArwPosUpdate(ByVal v_oArw As CComBoxviewItemArrow)
        ' Arrows without a record are ignored. Otherwise the record takes the view's points and
        ' ArrowMove is raised.
        If IsNothing(v_oArw.LinkObj) Then Return

        Dim recPosDir As Mdl.Pos.CLine = v_oArw.LinkObj
        recPosDir.UpdatePos(v_oArw.GetPos)

        RaiseEvent ArrowMove(recPosDir)
    End Sub

    Private Function pMakePosListByItemGrp(ByVal v_oGrp As BoxView.CElmGrp) As Mdl.Pos.CFigureList
        ' Records are listed in the group's member order.
        Dim acsPosList As New Mdl.Pos.CFigureList()
        For Each itm As BoxView.CElm In v_oGrp.Items
            acsPosList.AddRecordWithoutKey(itm.LinkObj)
        Next
        Return acsPosList
    End Function

    'BoxView
    '関連している項目が重なっていると
    Private Sub bcpnlChartPanel_ItemOverlapUpdate(ByVal v_blkUnit As BoxView.CElmBox) Handles pnlBoxView.ItemOverlapUpdate
        ' Relinks the block record from the view, notifies listeners, then redraws. Blocks without
        ' a record are ignored.
        If Not IsNothing(v_blkUnit.LinkObj) Then
            Me.pSetPosLinkOnBlock(v_blkUnit)
            RaiseEvent LinkChangeOnBlock(v_blkUnit.LinkObj)
            Me.pUpdateItemView(v_blkUnit.LinkObj)
        End If
    End Sub
    '関連している項目が重なっていないと
    Private Sub bcpnlChartPanel_ItemOverlapBroken(ByVal v_blkUnit As BoxView.CElmBox, _
                        ByVal v_arwUnit As BoxView.CElmLine, ByVal v_eLinkPos As BoxView.TField.EArrowLinkEdge) _
                        Handles pnlBoxView.ItemOverlapBroken
        Dim recPosArea As Mdl.Pos.CRect = v_blkUnit.LinkObj
        Dim recPosDir As Mdl.Pos.CLine = v_arwUnit.LinkObj
        ' A StartOfArrow edge removes the arrow from the block's outgoing list and clears its From
        ' block. The other edge uses the incoming list and the To block. Either way LinkChange
        ' reports False for the broken link.
        If IsNothing(recPosArea) Or IsNothing(recPosDir) Then Return

        If v_eLinkPos = BoxView.TField.EArrowLinkEdge.StartOfArrow Then
            recPosArea.PosDirOutList.RemoveRecByObj(recPosDir)
            recPosDir.PosAreaFrom = Nothing
            RaiseEvent LinkChange(recPosArea, recPosDir, v_eLinkPos, False)
        Else
            recPosArea.PosDirInList.RemoveRecByObj(recPosDir)
            recPosDir.PosAreaTo = Nothing
            RaiseEvent LinkChange(recPosArea, recPosDir, v_eLinkPos, False)
        End If
    End Sub

    Private Sub bcpnlChartPanel_ItemRightClick(ByVal v_oItem As BoxView.CElm, ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlBoxView.ItemRightClick
        ' Stored before any event is raised, so handlers can read it through TmpElm.
        Me.m_oTmpElm = v_oItem
        Dim pntRClick As New Point(v_iX, v_iY)

        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                ' A right click on a memo box is reported as a right click on the arrow that owns
                ' it.
                If v_oItem.IsMemoItem Then
                    RaiseEvent ArrowRightClick(v_oItem.RelParent.LinkObj, pntRClick)
                Else
                    RaiseEvent BlockRightClick(v_oItem.LinkObj, pntRClick)
                End If
            Case BoxView.CElm.EItemKind.ARROW
                RaiseEvent ArrowRightClick(v_oItem.LinkObj, pntRClick)
            Case BoxView.CElm.EItemKind.GROUP
                ' A group is reported as its member records plus the group's location as the base
                ' point. Tables are ignored.
                Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
                Dim itmGrp As BoxView.CElmGrp = v_oItem
                RaiseEvent GrpRightClick(acsPosList, pntRClick, itmGrp.Location)
            Case BoxView.CElm.EItemKind.TABLE
                Return
        End Select
    End Sub

    Private Sub bcpnlChartPanel_ItemDblClick(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.ItemDblClick, pnlBoxView.ItemEnter
        ' Double click and ItemEnter share this handler. A memo box with an owner opens its arrow,
        ' and one without an owner is reported as a block with its own record.
        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                If v_oItem.IsMemoItem Then
                    If Not IsNothing(v_oItem.RelParent) Then
                        RaiseEvent ArrowDblClick(v_oItem.RelParent.LinkObj)
                    Else
                        '幽霊メモ
                        RaiseEvent BlockDblClick(v_oItem.LinkObj)

                        Return
                    End If
                Else
                    RaiseEvent BlockDblClick(v_oItem.LinkObj)
                End If
            Case BoxView.CElm.EItemKind.ARROW
                RaiseEvent ArrowDblClick(v_oItem.LinkObj)
        End Select
    End Sub
    Private Sub bcpnlChartPanel_ItemAdded(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.ItemAdded
        ' Creates records for items drawn in the panel. Each record and item are linked both ways,
        ' geometry is copied into the record, and then links and parent are set. Tables and groups
        ' return before ItemAdded is raised, so only the other kinds reach that event.
        Select Case v_oItem.ItemKind
            Case BoxView.CElm.EItemKind.BLOCK
                'Viewにはblkが
                Dim itmBlk As CComBoxviewItemBox = v_oItem
                Dim recPosArea As Mdl.Pos.CRect = Me.pMakeNewPosArea
                itmBlk.LinkObj = recPosArea
                recPosArea.DispItem = itmBlk
                recPosArea.Area = itmBlk.Rect

                Me.pSetPosLinkOnBlock(itmBlk)
                RaiseEvent BlockAdd(itmBlk.LinkObj)
            Case BoxView.CElm.EItemKind.ARROW
                Dim itmArw As CComBoxviewItemArrow = v_oItem
                Dim recPosDir As Mdl.Pos.CLine = Me.pMakeNewPosDir
                itmArw.LinkObj = recPosDir
                recPosDir.DispItem = itmArw
                recPosDir.UpdatePos(itmArw.GetPos)
                With itmArw
                    ' The arrow's end block is linked before its start block. A side with no block
                    ' stays unlinked.
                    If Not IsNothing(.LinkBlockEnd) Then Me.pSetPosLink(CType(.LinkBlockEnd.LinkObj, Mdl.Pos.CRect), recPosDir, BoxView.TField.EArrowLinkEdge.EndOfArrow)
                    If Not IsNothing(.LinkBlockStart) Then Me.pSetPosLink(CType(.LinkBlockStart.LinkObj, Mdl.Pos.CRect), recPosDir, BoxView.TField.EArrowLinkEdge.StartOfArrow)
                End With
                If Not IsNothing(v_oItem.ParentItem) Then
                    Dim recPosParent As Mdl.Pos.CFigure = v_oItem.ParentItem.LinkObj
                    recPosDir.ParentPosArea = recPosParent
                End If
                RaiseEvent ArrowAdd(recPosDir)
            Case BoxView.CElm.EItemKind.TABLE
                Return
            Case BoxView.CElm.EItemKind.GROUP
                Return
        End Select

        RaiseEvent ItemAdded(v_oItem)
    End Sub
    Private Sub bcpnlChartPanel_BlockContain(ByVal v_oParentBlock As BoxView.CElmBox, ByVal v_oBlock As BoxView.CElmBox) Handles pnlBoxView.BlockContain
        ' Containment is recorded only when both the child and the parent have records.
        If IsNothing(v_oBlock.LinkObj) Then Return
        If IsNothing(v_oParentBlock.LinkObj) Then Return

        Dim recPos As Mdl.Pos.CFigure = v_oBlock.LinkObj
        recPos.ParentPosArea = CType(v_oParentBlock.LinkObj, Mdl.Pos.CFigure)

        RaiseEvent BlockContainChange(v_oParentBlock.LinkObj, recPos, True)
    End Sub

    Private Sub bcpnlChartPanel_BlockContainBroken(ByVal v_oParentBlock As BoxView.CElmBox, ByVal v_oBlock As BoxView.CElmBox) Handles pnlBoxView.BlockContainBroken
        ' Clears the block's parent and reports the break with the old parent's record.
        Dim recPos As Mdl.Pos.CFigure = v_oBlock.LinkObj
        recPos.ParentPosArea = Nothing

        RaiseEvent BlockContainChange(v_oParentBlock.LinkObj, recPos, False)
    End Sub

    Private Sub bcpnlChartPanel_ArrowContain(ByVal v_oParentBlock As BoxView.CElmBox, ByVal v_oArrow As BoxView.CElmLine) Handles pnlBoxView.ArrowContain
        ' Requires both records, as for blocks. The arrow then gets the block as its parent area.
        If IsNothing(v_oArrow.LinkObj) Then Return
        If IsNothing(v_oParentBlock.LinkObj) Then Return

        Dim recPos As Mdl.Pos.CLine = v_oArrow.LinkObj
        recPos.ParentPosArea = CType(v_oParentBlock.LinkObj, Mdl.Pos.CRect)

        RaiseEvent ArrowContainChange(v_oParentBlock.LinkObj, recPos, True)
    End Sub
    Private Sub bcpnlChartPanel_ArrowContainBroken(ByVal v_oParentBlock As BoxView.CElmBox, ByVal v_oArrow As BoxView.CElmLine) Handles pnlBoxView.ArrowContainBroken
        ' Clears the arrow's parent and reports the break with the old parent's record.
        Dim recPos As Mdl.Pos.CLine = v_oArrow.LinkObj
        recPos.ParentPosArea = Nothing

        RaiseEvent ArrowContainChange(v_oParentBlock.LinkObj, recPos, False)
    End Sub


    Private Sub pChart_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the panel the same size as this control.
        Me.pnlBoxView.Width = Me.Width
        Me.pnlBoxView.Height = Me.Height
    End Sub

    'エディタの操作定義
    Private Sub bcpnlChartPanel_RightClick(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlBoxView.RightClick
        '右クリックは全体を範囲として扱う
        Dim pntRClick As New Point(v_iX, v_iY)
        RaiseEvent RightClick(pntRClick)
    End Sub

    Private Sub bcpnlChartPanel_DelKeyDn(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.DelKeyDn
        ' Groups are reported as their member records plus the group location. Any other item is
        ' reported with its own record.
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.GROUP Then
            Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
            RaiseEvent ItemGrpDelKeyDn(acsPosList, v_oItem.Location)
        Else
            RaiseEvent ItemDelKeyDn(v_oItem.LinkObj)
        End If
    End Sub

    Private Sub bcpnlChartPanel_KeyCtrlC(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.KeyCtrlC
        ' Copy is routed the same way as delete, with groups reported as a record list and a base
        ' point.
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.GROUP Then
            Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
            RaiseEvent KeyCtrlCForGrp(acsPosList, v_oItem.Location)
        Else
            RaiseEvent KeyCtrlC(v_oItem.LinkObj)
        End If
    End Sub

    Private Sub bcpnlChartPanel_KeyCtrlX(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.KeyCtrlX
        ' Cut is routed the same way as copy.
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.GROUP Then
            Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
            RaiseEvent KeyCtrlXForGrp(acsPosList, v_oItem.Location)
        Else
            RaiseEvent KeyCtrlX(v_oItem.LinkObj)
        End If
    End Sub

    Private Sub bcpnlChartPanel_KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlBoxView.KeyCtrlV
        RaiseEvent KeyCtrlV(v_iX, v_iY)
    End Sub

    Private Sub bcpnlChartPanel_KeyCtrlZ() Handles pnlBoxView.KeyCtrlZ
        ' Ctrl+Z from the panel runs this control's undo.
        Me.pUndoOprt()
    End Sub

    Private Sub bcpnlChartPanel_KeyCtrlY() Handles pnlBoxView.KeyCtrlY
        ' Ctrl+Y from the panel runs this control's redo.
        Me.pRedoOprt()
    End Sub

    Private Sub bcpnlChartPanel_MoveStart(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.MoveStart
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.GROUP Then
            Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
            RaiseEvent MoveStartForGrp(acsPosList, v_oItem.Location)
        Else
            ' An item without its own record, such as a memo box, reports its RelParent's record,
            ' so the arrow is treated as the moving figure.
            Dim posItem As Mdl.Pos.CFigure = v_oItem.LinkObj
            If IsNothing(posItem) Then posItem = v_oItem.RelParent.LinkObj
            RaiseEvent MoveStart(posItem)
        End If
    End Sub

    Private Sub bcpnlChartPanel_MoveEnd(ByVal v_oItem As BoxView.CElm) Handles pnlBoxView.MoveEnd
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.GROUP Then
            Dim acsPosList As Mdl.Pos.CFigureList = Me.pMakePosListByItemGrp(v_oItem)
            RaiseEvent MoveEndForGrp(acsPosList, v_oItem.Location)
        Else
            ' Uses the same fallback to RelParent as MoveStart, so the start and end events name
            ' the same figure.
            Dim posItem As Mdl.Pos.CFigure = v_oItem.LinkObj
            If IsNothing(posItem) Then posItem = v_oItem.RelParent.LinkObj
            RaiseEvent MoveEnd(posItem)
        End If
    End Sub

    Private Sub pnlBoxView_KeyCtrlPlus(v_oKeyCode As Keys, ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlBoxView.KeyCtrlPlus
        ' Passes the key code and the panel coordinates through unchanged.
        RaiseEvent KeyCtrlPlus(v_oKeyCode, v_iX, v_iY)
    End Sub
End Class
