''' <summary>
''' A scrollable user control that hosts the chart panel pnlChrt and exposes its settings, items and
''' events to callers. Most properties and methods pass straight through to pnlChrt or to its
''' ItemMgr. Panel events are raised again on this control. Mouse positions are shifted by the
''' panel's Left/Top so handlers get this control's client coordinates, and paste positions go
''' through CalcRealPos. pUpdatePanelArea keeps pnlChrt at least as large as both the item area from
''' GetCurArea and this control's client size, so AutoScroll shows scrollbars whenever the items
''' overflow. Extra child controls are placed relative to the panel's current offset and
''' repositioned after scaling, and while IsPanelMove is set a drag on the panel background scrolls
''' the view.
''' </summary>
Public Class TField

    '----------------------------------------------------------------------
    '　定数/構造体/Enum　宣言部
    '----------------------------------------------------------------------
    Public Enum EOverlapChkMode
        ''' <summary>
        ''' Stored on the current ItemMgr through the OverlapChkMode property; how each mode is
        ''' checked is decided there, not in this control.
        ''' </summary>
        NO_CHK
        NO_CONTAIN
        LINK_AND_CONTAIN
    End Enum
    ''' <summary>
    ''' Passed unchanged to pnlChrt.ItemResizeMode.
    ''' </summary>
    Public Enum EItemResizeMode
        ANY
        VERTICAL_ONLY
        HORIZONTAL_ONLY
    End Enum
    ''' <summary>
    ''' Read and written through the EditMode property, which hands the value straight to pnlChrt.
    ''' </summary>
    Public Enum EEditMode
        Fix
        Move
        MoveBlockWithLine
        MoveBlockWithFixLine
        Block
        ArwLine
        ArwCurv
        Memo
    End Enum
    ''' <summary>
    ''' Identifies the end of a line in the overlap events and in IsOverlaped.
    ''' </summary>
    Public Enum EArrowLinkEdge
        StartOfArrow
        EndOfArrow
    End Enum
    ''' <summary>
    ''' Given to pnlChrt.MoveZOder as the direction of a z-order change.
    ''' </summary>
    Public Enum EZorderMode
        TO_FRONT
        TO_BACK
    End Enum

    '----------------------------------------------------------------------
    '　イベント定義
    '----------------------------------------------------------------------
    Public Event ItemDblClick(ByVal v_oItem As CElm)
    ''' <summary>
    ''' Each item event is raised again from a pnlChrt handler in the region below, with the same
    ''' arguments unless that handler converts them.
    ''' </summary>
    Public Event ItemClick(ByVal v_oItem As CElm)
    Public Event ItemEnter(ByVal v_oItem As CElm)
    ''' <summary>
    ''' The MouseEventArgs arriving here have already been shifted into this control's client
    ''' coordinates by pnlChrt_ItemDown.
    ''' </summary>
    Public Event ItemDown(ByVal v_oItem As CElm, ByVal v_eargEventArg As MouseEventArgs)
    Public Event ItemAdded(ByVal v_oItem As CElm)
    Public Event ItemSelected(ByVal v_oItem As CElm)
    Public Event MoveStart(ByVal v_oItem As CElm)
    Public Event MoveEnd(ByVal v_oItem As CElm)
    Public Event ItemMoved(ByVal v_oItem As CElm)
    Public Event ItemResized(ByVal v_oItem As CElm)
    Public Event ItemOverlapUpdate(ByVal v_blkUnit As CElmBox)
    Public Event ItemOverlap(ByVal v_blkUnit As CElmBox, ByVal v_arwUnit As CElmLine, ByVal v_eLinkPos As EArrowLinkEdge)
    Public Event ItemOverlapBroken(ByVal v_blkUnit As CElmBox, ByVal v_arwUnit As CElmLine, ByVal v_eLinkPos As EArrowLinkEdge)
    ''' <summary>
    ''' The four contain events are split from the panel's two events, ItemContain and
    ''' ItemContainBroken, by the item's kind.
    ''' </summary>
    Public Event BlockContain(ByVal v_oParentBlock As CElmBox, ByVal v_oBlock As CElmBox)
    Public Event ArrowContain(ByVal v_oParentBlock As CElmBox, ByVal v_oArrow As CElmLine)
    Public Event BlockContainBroken(ByVal v_oParentBlock As CElmBox, ByVal v_oBlock As CElmBox)
    Public Event ArrowContainBroken(ByVal v_oParentBlock As CElmBox, ByVal v_oArrow As CElmLine)
    ''' <summary>
    ''' RightClick and ItemRightClick positions are offset by the panel's Left/Top through
    ''' GetScrolledPos.
    ''' </summary>
    Public Event RightClick(ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event ItemRightClick(ByVal v_oItem As CElm, ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event DelKeyDn(ByVal v_oCurItem As CElm)
    Public Event KeyCtrlC(ByVal v_oItem As CElm)
    Public Event KeyCtrlX(ByVal v_oItem As CElm)
    ''' <summary>
    ''' KeyCtrlV positions are converted through pnlChrt.CalcRealPos instead of being offset like
    ''' the right-click positions.
    ''' </summary>
    Public Event KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer)
    ''' <summary>
    ''' KeyCtrlPlus coordinates are passed on unchanged.
    ''' </summary>
    Public Event KeyCtrlPlus(ByVal v_oKeyCode As Keys, ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event KeyCtrlZ()
    Public Event KeyCtrlY()

    '----------------------------------------------------------------------
    '　プロパティ定義
    '----------------------------------------------------------------------
    Public Property ItemMgr() As CElmMgr
        Get
            ' The manager belongs to pnlChrt; this control keeps no reference of its own, so every
            ' member here that uses ItemMgr follows the current one.
            Return pnlChrt.ItemMgr
        End Get
        Set(ByVal value As CElmMgr)
            ' The selection is cleared before the swap, so the panel does not keep an item of the
            ' outgoing manager selected.
            pnlChrt.Unselect()
            pnlChrt.ItemMgr = value
        End Set
    End Property
    Public Property IsPanelMove() As Boolean
        Get
            ' Besides the panel's own use, this flag gates drag-scrolling in the MouseDownOnBase
            ' and MouseMoveOnBase handlers below.
            Return pnlChrt.IsPanelMove
        End Get
        Set(ByVal value As Boolean)
            pnlChrt.IsPanelMove = value
        End Set
    End Property
    Public Property BaseFont() As Font
        Get
            ' The font and colour settings live on pnlChrt; unlike HighlightText, setting them
            ' does not repaint here.
            Return pnlChrt.BaseFont
        End Get
        Set(ByVal v_fntNewFont As Font)
            pnlChrt.BaseFont = v_fntNewFont
        End Set
    End Property
    Public Property BaseBlkFont() As Font
        Get
            Return pnlChrt.BaseBlkFont
        End Get
        Set(ByVal v_fntNewFont As Font)
            pnlChrt.BaseBlkFont = v_fntNewFont
        End Set
    End Property
    Public Property BaseArwFont() As Font
        Get
            Return pnlChrt.BaseArwFont
        End Get
        Set(ByVal v_fntNewFont As Font)
            pnlChrt.BaseArwFont = v_fntNewFont
        End Set
    End Property
    Public Property FontColor() As Color
        Get
            Return pnlChrt.FontColor
        End Get
        Set(ByVal value As Color)
            pnlChrt.FontColor = value
        End Set
    End Property
    Public Property Txt() As String
        Get
            Return pnlChrt.Txt
        End Get
        Set(ByVal value As String)
            pnlChrt.Txt = value
        End Set
    End Property
    Public Property EditMode() As EEditMode
        Get
            Return pnlChrt.EditMode
        End Get
        Set(ByVal value As EEditMode)
            pnlChrt.EditMode = value
        End Set
    End Property
    Public Property CanMoveChild() As Boolean
        Get
            Return pnlChrt.CanMoveChild
        End Get
        Set(ByVal value As Boolean)
            pnlChrt.CanMoveChild = value
        End Set
    End Property
    Public Property Resizable() As Boolean
        Get
            Return pnlChrt.Resizable
        End Get
        Set(ByVal value As Boolean)
            pnlChrt.Resizable = value
        End Set
    End Property
    Public Property HighlightText() As String
        Get
            Return pnlChrt.HighlightText
        End Get
        Set(ByVal value As String)
            pnlChrt.HighlightText = value
            ' Refresh repaints at once so the new highlight shows without waiting for another
            ' invalidation.
            pnlChrt.Refresh()
        End Set
    End Property
    Public Property OverlapChkMode() As EOverlapChkMode
        Get
            ' Reads from pnlChrt.ItemMgr, so after ItemMgr is replaced the value comes from the
            ' new manager rather than carrying over.
            Return pnlChrt.ItemMgr.OverlapChkMode
        End Get
        Set(ByVal value As EOverlapChkMode)
            pnlChrt.ItemMgr.OverlapChkMode = value
        End Set
    End Property
    Public Property ItemResizeMode() As EItemResizeMode
        Get
            Return pnlChrt.ItemResizeMode
        End Get
        Set(ByVal value As EItemResizeMode)
            pnlChrt.ItemResizeMode = value
        End Set
    End Property
    Public Property CanGrouping() As Boolean
        Get
            Return pnlChrt.CanGrouping
        End Get
        Set(ByVal value As Boolean)
            pnlChrt.CanGrouping = value
        End Set
    End Property
    '----------------------------------------------------------------------
    '　メソッド定義
    '----------------------------------------------------------------------
    Public Sub SetScale(ByVal v_iPercent As Integer)
        ' Called as a statement, so any result is not used here. The panel is then refitted to the
        ' area at the new scale.
        pnlChrt.GetScaledArea(v_iPercent)
        Call pUpdatePanelArea()

        ' Every child other than pnlChrt is placed again through UpdateControlPos so it follows
        ' the panel's new size and offset.
        For Each ctrlChild As Control In Me.Controls
            If Not ctrlChild.Equals(pnlChrt) Then
                Call UpdateControlPos(ctrlChild)
            End If
        Next

        'area全体よりscrollarea大きい場合残るのでリフレッシュ
        Me.Refresh()
    End Sub
    Public Sub SetFocus()
        pnlChrt.Focus()
    End Sub
    Public Sub SetNewItemOprt(ByVal v_oNewItemObj As CElmCreator)
        pnlChrt.SetNewItemOprt(v_oNewItemObj)
    End Sub
    Public Sub OverlapChk()
        pnlChrt.ItemMgr.OverlapChk()
    End Sub
    Public Sub OverlapChk(ByVal v_oItem As CElm)
        pnlChrt.ItemMgr.OverlapChk(v_oItem)
    End Sub
    ''' <summary>
    ''' Returning the current AutoScrollPosition stops the container from jumping to a child when
    ''' that child gets focus, for example when SetFocus focuses pnlChrt.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal v_oActiveCtrl As System.Windows.Forms.Control) As System.Drawing.Point
        Return Me.AutoScrollPosition
    End Function

    '機能：要素の追加
    Public Sub AddItem(ByVal v_oItem As CElm)
        pnlChrt.AddItem(v_oItem)
        ' After an item is added, the panel is grown if the item area now exceeds it, so the
        ' scroll range covers the new item.
        Call pUpdatePanelArea()
    End Sub
    '機能：要素の削除
    Public Sub DelItem(ByVal v_oItem As CElm)
        ' Unlike AddItem, this does not refit the panel size; that waits for the next AreaUpdated,
        ' resize or scale change.
        pnlChrt.DelItem(v_oItem)
    End Sub
    '機能：要素のリムーブ
    Public Sub RemoveItem(ByVal v_oItem As CElm)
        pnlChrt.RemoveItem(v_oItem)
    End Sub
    Public Sub AddControl(ByVal v_oCtrl As Control)

        ' The control's Left/Top are taken as panel-relative and offset before it is added.
        ' BringToFront then keeps it above pnlChrt.
        UpdateControlPos(v_oCtrl)
        Me.Controls.Add(v_oCtrl)
        v_oCtrl.BringToFront()

    End Sub
    Public Sub RemoveControl(ByVal v_oCtrl As Control)
        Me.Controls.Remove(v_oCtrl)
    End Sub
    Public Sub UpdateControlPos(ByVal v_oCtrl As Control)
        ' With AutoScroll the panel sits at a negative offset when scrolled. For example, Left 50
        ' with pnlChrt.Left at -200 gives a Location.X of -150.
        v_oCtrl.Location = Me.GetScrolledPos(v_oCtrl.Left, v_oCtrl.Top)
        Me.pnlChrt.UpdateControlPos(v_oCtrl)
    End Sub
    Public Function IsOverlaped(ByVal v_oBlk As CElmBox, ByVal v_oArw As CElmLine, ByVal v_eLinkPos As EArrowLinkEdge) As Boolean
        Return pnlChrt.ItemMgr.IsOverlaped(v_oBlk, v_oArw, v_eLinkPos)
    End Function

    '機能：すでにある要素を取得する
    Public Function GetItem(ByVal v_oLinkItem As Object) As CElm
        Return pnlChrt.GetItem(v_oLinkItem)
    End Function
    '機能：要素の選択
    Public Sub SelectItem(ByVal v_oItem As CElm)
        pnlChrt.SelectItem(v_oItem)
        ' Focus moves to pnlChrt so the panel receives the keys that raise DelKeyDn, KeyCtrlC and
        ' the other key events.
        Me.SetFocus()
    End Sub
    '機能：要素の選択と表示
    Public Sub SelectAndViewItem(ByVal v_oItem As CElm)
        pnlChrt.SelectItem(v_oItem)

        ' The item location is scaled to view pixels and scrolled to, 10 pixels short on each
        ' axis, so the item is not flush against the top-left edge. An item at view (300,200)
        ' scrolls to (290,190).
        Dim v_pntPos As Point = pnlChrt.CalcViewPos(v_oItem.Location)
        v_pntPos.X = v_pntPos.X - 10
        v_pntPos.Y = v_pntPos.Y - 10

        ' AutoScrollPosition is written with positive values even though it reads back negative,
        ' as WinForms expects.
        Me.AutoScrollPosition = v_pntPos

        Me.SetFocus()
    End Sub
    Public Sub SelectItemByGroup(ByVal v_colItemList As Collection)
        pnlChrt.SelectItemByGroup(v_colItemList)
        Me.SetFocus()
    End Sub
    Public Sub MoveZOder(ByVal v_oItem As CElm, ByVal v_eZOrder As EZorderMode)
        pnlChrt.MoveZOder(v_oItem, v_eZOrder)
    End Sub
    Public Sub ChangeZOder(ByVal v_oItem As CElm, ByVal v_iZOrder As Integer)
        pnlChrt.ChangeZOder(v_oItem, v_iZOrder)
    End Sub
    Public Sub ResetScrollPos()
        ' The panel is refitted first, then AutoScroll is switched off and on so the container
        ' recomputes its scroll range and position from the new panel size.
        Call pUpdatePanelArea()

        Me.AutoScroll = False
        Me.AutoScroll = True

    End Sub
    Public Function GetScrolledPos(ByVal v_iX As Integer, ByVal v_iY As Integer) As Point
        ' Panel pixels become this control's client pixels by adding the panel offset, with no
        ' scaling. GetRealPos is the inverse.
        With pnlChrt
            Return New Point(v_iX + .Left, v_iY + .Top)
        End With
    End Function
    Public Function GetScrolledPosWithScale(ByVal v_pntPos As Point) As Point
        With pnlChrt
            ' The model position is scaled to view pixels first, because the panel offset is
            ' already in view pixels and must be added after scaling.
            Dim v_pntview As Point = .CalcViewPos(v_pntPos)
            Return New Point(v_pntview.X + .Left, v_pntview.Y + .Top)
        End With
    End Function
    Public Function GetScrolledAreaWithScale(ByVal v_rctArea As Rectangle) As Rectangle
        Dim v_rctResult As Rectangle
        Dim v_pntPos As Point

        v_rctResult = v_rctArea
        v_rctResult.Location = GetScrolledPosWithScale(v_rctResult.Location)
        ' The size is scaled by passing width and height to CalcViewPos as a Point. The location
        ' is scaled and offset separately above.
        v_pntPos = pnlChrt.CalcViewPos(New Point(v_rctResult.Width, v_rctResult.Height))
        v_rctResult.Size = New Size(v_pntPos.X, v_pntPos.Y)

        Return v_rctResult
    End Function
    Public Function GetRealPos(ByVal v_pntDispPos As Point) As Point
        With pnlChrt
            Return New Point(v_pntDispPos.X - .Left, v_pntDispPos.Y - .Top)
        End With
    End Function
    Public Function GetRealPosWithScale(ByVal v_pntPos As Point) As Point
        With pnlChrt
            ' This is the inverse of GetScrolledPosWithScale. The offset is removed while still in
            ' view pixels, and only then is the point unscaled with CalcRealPos.
            Dim v_pntview As New Point(v_pntPos.X - .Left, v_pntPos.Y - .Top)
            Return .CalcRealPos(v_pntview)
        End With
    End Function
    Public Function GetRealAreaWithScale(ByVal v_rctArea As Rectangle) As Rectangle
        Dim v_rctResult As Rectangle
        Dim v_pntPos As Point

        v_rctResult = v_rctArea
        v_rctResult.Location = GetRealPosWithScale(v_rctResult.Location)
        ' The size is unscaled the same way, as a Point through CalcRealPos, without any offset.
        v_pntPos = pnlChrt.CalcRealPos(New Point(v_rctResult.Width, v_rctResult.Height))
        v_rctResult.Size = New Size(v_pntPos.X, v_pntPos.Y)

        Return v_rctResult
    End Function
    '----------------------------------------------------------------------
    '　コントロールイベント定義
    '----------------------------------------------------------------------
#Region "　コントロールイベント"
    Private Sub pnlChrt_AreaUpdated() Handles pnlChrt.AreaUpdated
        ' When the panel reports an area change, its size is refitted so the scroll range follows
        ' the items.
        Call pUpdatePanelArea()
    End Sub
    Private Sub pnlChrt_ItemAdded(ByVal v_oItem As CElm) Handles pnlChrt.ItemAdded
        RaiseEvent ItemAdded(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemSelected(ByVal v_oItem As CElm) Handles pnlChrt.ItemSelected
        RaiseEvent ItemSelected(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemContain(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm) Handles pnlChrt.ItemContain
        ' Anything not of kind ARROW is cast to CElmBox. A kind that is neither a line nor a box
        ' would make DirectCast throw here.
        If v_oItem.ItemKind = CElm.EItemKind.ARROW Then
            RaiseEvent ArrowContain(v_oParentBlock, DirectCast(v_oItem, CElmLine))
        Else
            RaiseEvent BlockContain(v_oParentBlock, DirectCast(v_oItem, CElmBox))
        End If
    End Sub
    Private Sub pnlChrt_ItemContainBroken(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm) Handles pnlChrt.ItemContainBroken
        If v_oItem.ItemKind = CElm.EItemKind.ARROW Then
            RaiseEvent ArrowContainBroken(v_oParentBlock, DirectCast(v_oItem, CElmLine))
        Else
            RaiseEvent BlockContainBroken(v_oParentBlock, DirectCast(v_oItem, CElmBox))
        End If
    End Sub
    Private Sub pnlChrt_ItemClick(ByVal v_oItem As CElm) Handles pnlChrt.ItemClick
        RaiseEvent ItemClick(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemDblClick(ByVal v_oItem As CElm) Handles pnlChrt.ItemDblClick
        RaiseEvent ItemDblClick(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemEnter(ByVal v_oItem As CElm) Handles pnlChrt.ItemEnter
        RaiseEvent ItemEnter(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemDown(ByVal v_oItem As CElm, ByVal v_eargEventArg As System.Windows.Forms.MouseEventArgs) Handles pnlChrt.ItemDown

        ' The panel reports positions relative to itself. Adding its Left/Top gives this control's
        ' client coordinates, so a click at panel X 400 with the panel Left at -150 is reported as
        ' X 250. Button, click count and wheel delta are copied unchanged.
        Dim v_iPanelLeft As Integer = pnlChrt.Left
        Dim v_iPanelTop As Integer = pnlChrt.Top
        With v_eargEventArg
            Dim v_eargWithScroll As New MouseEventArgs(.Button, .Clicks, .X + v_iPanelLeft, .Y + v_iPanelTop, .Delta)
            RaiseEvent ItemDown(v_oItem, v_eargWithScroll)
        End With

    End Sub
    Private Sub pnlChrt_ItemMoved(ByVal v_oItem As CElm) Handles pnlChrt.ItemMoved
        RaiseEvent ItemMoved(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemOverlap(ByVal v_blkUnit As CElmBox, ByVal v_arwUnit As CElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos) Handles pnlChrt.ItemOverlap
        RaiseEvent ItemOverlap(v_blkUnit, v_arwUnit, v_eLinkPos)
    End Sub
    Private Sub pnlChrt_ItemOverlapBroken(ByVal v_blkUnit As CElmBox, ByVal v_arwUnit As CElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos) Handles pnlChrt.ItemOverlapBroken
        RaiseEvent ItemOverlapBroken(v_blkUnit, v_arwUnit, v_eLinkPos)
    End Sub
    Private Sub pnlChrt_ItemOverlapUpdate(ByVal v_blkUnit As CElmBox) Handles pnlChrt.ItemOverlapUpdate
        RaiseEvent ItemOverlapUpdate(v_blkUnit)
    End Sub
    Private Sub pnlChrt_RightClick(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlChrt.RightClick
        ' Same conversion as ItemDown, done through GetScrolledPos.
        Dim v_pntPos As Point = GetScrolledPos(v_iX, v_iY)
        RaiseEvent RightClick(v_pntPos.X, v_pntPos.Y)
    End Sub
    Private Sub pnlChrt_DelKeyDn(ByVal v_oCurItem As CElm) Handles pnlChrt.DelKeyDn
        RaiseEvent DelKeyDn(v_oCurItem)
    End Sub
    Private Sub pnlChrt_KeyCtrlC(ByVal v_oItem As CElm) Handles pnlChrt.KeyCtrlC
        RaiseEvent KeyCtrlC(v_oItem)
    End Sub
    Private Sub pnlChrt_KeyCtrlX(ByVal v_oItem As CElm) Handles pnlChrt.KeyCtrlX
        RaiseEvent KeyCtrlX(v_oItem)
    End Sub
    Private Sub pnlChrt_KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlChrt.KeyCtrlV
        ' The paste position goes through CalcRealPos as given, with no panel offset removed, so
        ' subscribers receive unscaled coordinates.
        Dim v_pntPos As Point = pnlChrt.CalcRealPos(New Point(v_iX, v_iY))
        RaiseEvent KeyCtrlV(v_pntPos.X, v_pntPos.Y)
    End Sub
    Private Sub pnlChrt_KeyCtrlZ() Handles pnlChrt.KeyCtrlZ
        RaiseEvent KeyCtrlZ()
    End Sub
    Private Sub pnlChrt_KeyCtrlY() Handles pnlChrt.KeyCtrlY
        RaiseEvent KeyCtrlY()
    End Sub
    Private Sub pnlChrt_ItemRightClick(ByVal v_oItem As CElm, ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlChrt.ItemRightClick
        Dim v_pntPos As Point = GetScrolledPos(v_iX, v_iY)
        RaiseEvent ItemRightClick(v_oItem, v_pntPos.X, v_pntPos.Y)
    End Sub
    Private Sub pnlChrt_MoveStart(ByVal v_oItem As CElm) Handles pnlChrt.MoveStart
        RaiseEvent MoveStart(v_oItem)
    End Sub
    Private Sub pnlChrt_MoveEnd(ByVal v_oItem As CElm) Handles pnlChrt.MoveEnd
        RaiseEvent MoveEnd(v_oItem)
    End Sub
    Private Sub pnlChrt_ItemResized(ByVal v_oItem As CElm) Handles pnlChrt.ItemResized
        RaiseEvent ItemResized(v_oItem)
    End Sub
    'スクロール開始点
    Private m_pntPanelPos As Point
    ''' <summary>
    ''' m_pntPanelPos holds the panel-relative point of the last mouse-down on the background.
    ''' m_pntWinPos holds its screen position and is read only by the _Tmp variant. Both keep their
    ''' last values, starting at (0,0), whenever IsPanelMove is off.
    ''' </summary>
    Private m_pntWinPos As Point
    Private Sub pnlChrt_MouseMoveOnBase(ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlChrt.MouseMoveOnBase
        If Me.IsPanelMove Then
            ' The drag is measured from the down point in panel coordinates. Scrolling moves the
            ' panel under the cursor, so the grabbed point returns to the same panel coordinate
            ' and the start point never needs updating.
            Dim v_pntMovedPoint As New Point(e.X - m_pntPanelPos.X, e.Y - m_pntPanelPos.Y)

            ' Zero movement is skipped, which includes the move reported just after the panel
            ' shifts under a still cursor.
            If v_pntMovedPoint.X <> 0 Or v_pntMovedPoint.Y <> 0 Then
                Dim v_pntOrgScrollPos As Point = Me.AutoScrollPosition
                ' AutoScrollPosition reads negative, so it is negated before the move is
                ' subtracted. For example, a read of (-100,0) with the mouse 30 right gives a
                ' write of (70,0), and the content follows the cursor.
                v_pntOrgScrollPos.X = v_pntOrgScrollPos.X * -1
                v_pntOrgScrollPos.Y = v_pntOrgScrollPos.Y * -1
                v_pntOrgScrollPos = v_pntOrgScrollPos - v_pntMovedPoint
                Me.AutoScrollPosition = v_pntOrgScrollPos
            End If
        End If
    End Sub
    Private Sub pnlChrt_MouseDownOnBase(ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlChrt.MouseDownOnBase
        If Me.IsPanelMove Then
            m_pntPanelPos = e.Location
            m_pntWinPos = Me.PointToScreen(e.Location)
        End If
    End Sub
    ''' <summary>
    ''' This variant has the same signature but no Handles clause. It drops moves whose screen
    ''' position equals the last one seen. Then, on each axis, it moves pnlChrt itself while the
    ''' panel's offset is zero or positive, and otherwise changes the scroll position.
    ''' </summary>
    Private Sub pnlChrt_MouseMoveOnBase_Tmp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.IsPanelMove Then

            Dim v_pntWinPos As Point = Me.PointToScreen(e.Location)
            If v_pntWinPos = m_pntWinPos Then
                Exit Sub
            Else
                m_pntWinPos = v_pntWinPos
            End If

            Dim v_pntMovedPoint As New Point(e.X - m_pntPanelPos.X, e.Y - m_pntPanelPos.Y)
            If v_pntMovedPoint.X <> 0 Or v_pntMovedPoint.Y <> 0 Then

                Dim v_pntOrgPanelPos As Point = pnlChrt.Location
                Dim v_pntOrgScrollPos As Point = Me.AutoScrollPosition
                v_pntOrgScrollPos.X = v_pntOrgScrollPos.X * -1
                v_pntOrgScrollPos.Y = v_pntOrgScrollPos.Y * -1

                ' At offset 0, a positive drag pushes the panel away from the edge, while a
                ' negative drag scrolls instead.
                If pnlChrt.Left = 0 Then
                    If v_pntMovedPoint.X > 0 Then
                        v_pntOrgPanelPos.X = v_pntOrgPanelPos.X + v_pntMovedPoint.X
                    Else
                        v_pntOrgScrollPos.X = v_pntOrgScrollPos.X - v_pntMovedPoint.X
                    End If
                ElseIf pnlChrt.Left > 0 Then
                    v_pntOrgPanelPos.X = v_pntOrgPanelPos.X + v_pntMovedPoint.X
                    ' A panel pushed back past 0 is clamped to 0, and the scroll on that axis is
                    ' reset to 0.
                    If v_pntOrgPanelPos.X < 0 Then
                        v_pntOrgPanelPos.X = 0
                        v_pntOrgScrollPos.X = 0
                    End If
                Else
                    v_pntOrgScrollPos.X = v_pntOrgScrollPos.X - v_pntMovedPoint.X
                End If
                If pnlChrt.Top = 0 Then
                    If v_pntMovedPoint.Y > 0 Then
                        v_pntOrgPanelPos.Y = v_pntOrgPanelPos.Y + v_pntMovedPoint.Y
                    Else
                        v_pntOrgScrollPos.Y = v_pntOrgScrollPos.Y - v_pntMovedPoint.Y
                    End If
                ElseIf pnlChrt.Top > 0 Then
                    v_pntOrgPanelPos.Y = v_pntOrgPanelPos.Y + v_pntMovedPoint.Y
                    If v_pntOrgPanelPos.Y < 0 Then
                        v_pntOrgPanelPos.Y = 0
                        v_pntOrgScrollPos.Y = 0
                    End If
                Else
                    v_pntOrgScrollPos.Y = v_pntOrgScrollPos.Y - v_pntMovedPoint.Y
                End If



                ' The panel is moved when its new offset is zero or positive, otherwise only the
                ' scroll is set; at exactly 0 both are written. The Y block can write
                ' AutoScrollPosition a second time with the same value.
                If v_pntOrgPanelPos.X = 0 Then
                    pnlChrt.Left = v_pntOrgPanelPos.X
                    Me.AutoScrollPosition = v_pntOrgScrollPos
                ElseIf v_pntOrgPanelPos.X > 0 Then
                    pnlChrt.Left = v_pntOrgPanelPos.X
                Else
                    Me.AutoScrollPosition = v_pntOrgScrollPos
                End If
                If v_pntOrgPanelPos.Y = 0 Then
                    pnlChrt.Top = v_pntOrgPanelPos.Y
                    Me.AutoScrollPosition = v_pntOrgScrollPos
                Else
                    If v_pntOrgPanelPos.Y > 0 Then
                        pnlChrt.Top = v_pntOrgPanelPos.Y
                    Else
                        Me.AutoScrollPosition = v_pntOrgScrollPos
                    End If
                End If

            End If
        End If
    End Sub
#End Region
    '----------------------------------------------------------------------
    '　ヘルパークラス
    '----------------------------------------------------------------------
    Private Sub pUpdatePanelArea()

        '機能：パネル上の要素の配置され得る最大領域のパネルサイズへの反映
        Dim v_rctArea As Rectangle = pnlChrt.GetCurArea

        'パネルの大きさよりarea大きい場合
        With pnlChrt
            ' This step only grows the panel. An item area 1200 wide on an 800-wide panel makes
            ' the panel 1200 wide.
            If .Width < v_rctArea.Width Then
                .Width = v_rctArea.Width
            End If
            If .Height < v_rctArea.Height Then
                .Height = v_rctArea.Height
            End If
        End With

        '初期表示時にパネルを上書きする
        Dim v_sizePanel As Size = Me.ClientSize
        ' This step keeps the panel at least the client size, and it also shrinks the panel back
        ' to the client size once the item area fits. With the panel at 1200, the area at 500 and
        ' the client at 700, the panel becomes 700.
        If pnlChrt.Width < v_sizePanel.Width Then
            pnlChrt.Width = v_sizePanel.Width
        Else
            If v_rctArea.Width < v_sizePanel.Width Then
                'areaがパネルより小さければパネルを広げる
                pnlChrt.Width = v_sizePanel.Width
            End If
        End If
        ' Height follows the same two rules as width.
        If pnlChrt.Height < v_sizePanel.Height Then
            pnlChrt.Height = v_sizePanel.Height
        Else
            If v_rctArea.Height < v_sizePanel.Height Then
                'areaがパネルより小さければパネルを広げる
                pnlChrt.Height = v_sizePanel.Height
            End If
        End If

    End Sub

    Private Sub TField_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub TBlkchrtPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With pnlChrt
            ' With no items the panel simply matches the client size, which can shrink it.
            ' Otherwise pUpdatePanelArea keeps it large enough for the items.
            If .ItemMgr.ItemCnt = 0 Then
                .Size = Me.ClientSize
            Else
                Call pUpdatePanelArea()
            End If
        End With
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()

    End Sub

    Private Sub pnlChrt_KeyCtrlPlus(ByVal v_oKeyCode As Keys, ByVal v_iX As Integer, ByVal v_iY As Integer) Handles pnlChrt.KeyCtrlPlus
        RaiseEvent KeyCtrlPlus(v_oKeyCode, v_iX, v_iY)
    End Sub
End Class
