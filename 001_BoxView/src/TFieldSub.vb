' A drawing surface for a diagram of blocks, arrows, memos and groups, all owned by the CElmMgr in
' m_oItemMgr, which turns mouse and keyboard input into selection, creation, dragging and resizing
' and reports the results as events. Every mouse handler first divides the view point by
' m_pnfScale through CalcRealPos. pMouseDown then picks the action in m_eCurActState, pMouseMove
' advances it using the position trace kept by m_oSub, and pMouseUp finishes it and resets the
' state to NONE. Painting applies the same scale, has the manager draw the items, and then draws
' the rubber band or the item being built and the resize handles of the current item. The current
' item (m_oCurItem) and m_bGroupSelecting are shared by all these paths, and when the flag is set
' the current item is a CElmGrp. Containment and overlap notifications from the manager and from
' added blocks are raised again on this control.
Imports System.Drawing.Drawing2D

Partial Public Class TFieldSub : Inherits UserControl

    ''' <summary>
    ''' These events carry editing results to the host. The overlap and containment ones below are
    ''' raised again from the item manager's handlers near the end of the class, and from blocks
    ''' that AddItem subscribes.
    ''' </summary>
    Friend Delegate Sub AreaUpdatedEventHandler()
    Friend Event AreaUpdated As AreaUpdatedEventHandler
    Friend Delegate Sub ItemOverlapUpdateEventHandler(ByVal v_itmBlock As CElmBox)
    Friend Event ItemOverlapUpdate As ItemOverlapUpdateEventHandler
    Friend Delegate Sub ItemOverlapEventHandler(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As cElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos)
    Friend Event ItemOverlap As ItemOverlapEventHandler
    Friend Delegate Sub ItemOverlapBrokenEventHandler(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As cElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos)
    Friend Event ItemOverlapBroken As ItemOverlapBrokenEventHandler
    Public Delegate Sub ItemContainEventHandler(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm)
    Public Event ItemContain As ItemContainEventHandler
    Public Delegate Sub ItemContainBrokenEventHandler(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm)
    Public Event ItemContainBroken As ItemContainBrokenEventHandler
    Public Delegate Sub ItemDblClickEventHandler(ByVal v_oItem As CElm)
    Public Event ItemDblClick As ItemDblClickEventHandler
    Public Delegate Sub ItemClickEventHandler(ByVal v_oItem As CElm)
    Public Event ItemClick As ItemClickEventHandler
    Public Delegate Sub ItemEnterEventHandler(ByVal v_oItem As CElm)
    Public Event ItemEnter As ItemEnterEventHandler
    Public Delegate Sub ItemDownEventHandler(ByVal v_oItem As CElm, ByVal v_eargEventArg As MouseEventArgs)
    Public Event ItemDown As ItemDownEventHandler
    Public Delegate Sub ItemAddedEventHandler(ByVal v_oItem As CElm)
    Public Event ItemAdded As ItemAddedEventHandler
    Public Delegate Sub ItemSelectedEventHandler(ByVal v_oItem As CElm)
    Public Event ItemSelected As ItemSelectedEventHandler
    Public Delegate Sub MoveStartEventHandler(ByVal v_oItem As CElm)
    Public Event MoveStart As MoveStartEventHandler
    Public Delegate Sub MoveEndEventHandler(ByVal v_oItem As CElm)
    Public Event MoveEnd As MoveEndEventHandler
    Public Delegate Sub ItemMovedEventHandler(ByVal v_oItem As CElm)
    Public Event ItemMoved As ItemMovedEventHandler
    Public Delegate Sub ItemResizedEventHandler(ByVal v_oItem As CElm)
    Public Event ItemResized As ItemResizedEventHandler
    Public Delegate Sub DelKeyDnEventHandler(ByVal v_oUnit As CElm)
    Public Event DelKeyDn As DelKeyDnEventHandler
    Public Delegate Sub KeyCtrlCEventHandler(ByVal v_oItem As CElm)
    Public Event KeyCtrlC As KeyCtrlCEventHandler
    Public Delegate Sub KeyCtrlXEventHandler(ByVal v_oItem As CElm)
    Public Event KeyCtrlX As KeyCtrlXEventHandler
    ''' <summary>
    ''' Carries m_pntLastPos, the client coordinates of the last mouse-up. They are not divided by
    ''' the scale, unlike the positions used for hit testing.
    ''' </summary>
    Public Delegate Sub KeyCtrlVEventHandler(ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event KeyCtrlV As KeyCtrlVEventHandler
    ''' <summary>
    ''' pKeyDownOprt raises this for any Ctrl combination except Ctrl pressed alone. That includes
    ''' C, X, V, Z and Y, after their own specific events.
    ''' </summary>
    Public Delegate Sub KeyCtrlPlusEventHandler(ByVal v_oKeyCode As System.Windows.Forms.Keys, ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event KeyCtrlPlus As KeyCtrlPlusEventHandler
    Public Delegate Sub KeyCtrlZEventHandler()
    Public Event KeyCtrlZ As KeyCtrlZEventHandler
    Public Delegate Sub KeyCtrlYEventHandler()
    Public Event KeyCtrlY As KeyCtrlYEventHandler
    ''' <summary>
    ''' Raised from MouseClick with client coordinates, only when a right click finds no current
    ''' item.
    ''' </summary>
    Public Delegate Sub RightClickEventHandler(ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event RightClick As RightClickEventHandler
    Public Delegate Sub ItemRightClickEventHandler(ByVal v_oItem As CElm, ByVal v_iX As Integer, ByVal v_iY As Integer)
    Public Event ItemRightClick As ItemRightClickEventHandler
    Public Delegate Sub MouseDownOnBaseEventHandler(ByVal e As MouseEventArgs)
    Public Event MouseDownOnBase As MouseDownOnBaseEventHandler
    Public Delegate Sub MouseMoveOnBaseEventHandler(ByVal e As MouseEventArgs)
    Public Event MouseMoveOnBase As MouseMoveOnBaseEventHandler


    ''' <summary>
    ''' Holds the item list and does hit testing, drawing and overlap checks. Because the field is
    ''' WithEvents, assigning a new manager through ItemMgr moves the Handles bindings below to the
    ''' new instance.
    ''' </summary>
    Private WithEvents m_oItemMgr As New CElmMgr
    ''' <summary>
    ''' Tracks the drag trace: the start point, a moving stamp for per-move deltas, the offsets from
    ''' the start and the stamp, and the rubber-band rectangle.
    ''' </summary>
    Private m_oSub As New CMoveLib

    Private m_clrBgColor As Color = Color.Coral
    Private m_clrBrdrColor As Color = Color.Gray
    Private m_clrFontColor As Color = Color.Gray
    Private m_sText As String = "BlockChart"

    ''' <summary>
    ''' Fix stops the mouse from creating, moving or resizing items, though clicks still select.
    ''' Block, ArwLine, ArwCurv and Memo are the add modes checked by IsItemAddMode.
    ''' </summary>
    Friend m_eEditMode As TField.EEditMode = TField.EEditMode.Fix
    Friend m_bCanMoveChild As Boolean = True
    ''' <summary>
    ''' Limits resizing through m_oResizeCtrl and also limits which axes the arrow keys move in
    ''' pMoveItemWithCursor.
    ''' </summary>
    Friend m_eItemResizeMode As EItemResizeMode = EItemResizeMode.ANY
    Private m_bResizable As Boolean = True

    Private m_bArwEdgeLink As Boolean = True
    ''' <summary>
    ''' Factory for new items in pMakeItem, and the judge in pItemAddOprt of whether a finished item
    ''' is kept.
    ''' </summary>
    Private m_oNewItemObj As New CElmCreator

    Private m_oCurItem As CElm = Nothing
    ''' <summary>
    ''' The mouse action in progress. pMouseDown sets it, pMouseMove switches on it, and pMouseUp
    ''' acts on it before resetting it to NONE.
    ''' </summary>
    Private m_eCurActState As ECurItemState
    ''' <summary>
    ''' A 1-based Collection of CElm.ResizePnt, rebuilt on each paint by pGetResizePoints. Their
    ''' areas are in model coordinates, the same space as the CalcRealPos points that
    ''' pChkHitResizePoint tests.
    ''' </summary>
    Private m_colResizePointList As New Collection
    ''' <summary>
    ''' Set by pResizeItemChk when the pointer is over a handle. A non-null value at mouse-down
    ''' sends pMouseDown into the resize path instead of selection.
    ''' </summary>
    Private m_oResizingPnt As CElm.ResizePnt = Nothing
    Private m_oResizeCtrl As New CResizeLib
    ''' <summary>
    ''' The item being created in MAKING state. It stays Nothing until the drag trace holds two
    ''' points, or until mouse-up creates it for a plain click.
    ''' </summary>
    Private m_oDrawingItem As CElm = Nothing

    ''' <summary>
    ''' When True, pCurItem holds a CElmGrp. pCurItemUpdate casts on that basis, so the flag must be
    ''' cleared whenever a non-group becomes current.
    ''' </summary>
    Private m_bGroupSelecting As Boolean = False
    Private m_bCanGrouping As Boolean = True

    ''' <summary>
    ''' Client coordinates of the last mouse-up, used as the position for the Ctrl+V and Ctrl-key
    ''' events.
    ''' </summary>
    Private m_pntLastPos As Point = Nothing
    ''' <summary>
    ''' Scale from model to view coordinates, 1.0 by default. GetScaledArea sets both axes to the
    ''' same value.
    ''' </summary>
    Private m_pnfScale As New PointF(1.0F, 1.0F)
    ''' <summary>
    ''' GetCurArea overwrites only the Size. The Location is returned as it is stored.
    ''' </summary>
    Private m_rctItemMaxArea As Rectangle
    ''' <summary>
    ''' Restricts resizing and arrow-key moves: VERTICAL_ONLY drops the X delta and HORIZONTAL_ONLY
    ''' drops the Y delta.
    ''' </summary>
    Friend Enum EItemResizeMode
        ANY = 0
        VERTICAL_ONLY = 1
        HORIZONTAL_ONLY = 2
    End Enum
    Private m_sHighlightText As String = ""
    Private m_bIsPanelMove As Boolean = False
    Private WithEvents m_oToolTip As New ToolTip
    Private WithEvents m_oTimer As New Timer

    Public Sub New()

        InitializeComponent()

        CBlkchrtLog.Init()
        ' Binds the manager back to this panel and turns on double-buffered painting before any
        ' input arrives.
        pInitCtrl()

    End Sub
#Region "メンバー変数定義"
    Private Enum ECurSelectMode
        NONE
        MOVE
        RESIZE
    End Enum
    Private Enum EActMode
        NONE
        MAKING
        MOVING
        RESIZING
    End Enum
    ''' <summary>
    ''' The values of m_eCurActState. SELECTING marks a hit that did not start a drag, for example
    ''' in Fix mode.
    ''' </summary>
    Private Enum ECurItemState
        NONE = 0
        SELECTING = 1
        RESIZING = 2
        MOVING = 3
        MAKING = 4
    End Enum
    ''' <summary>
    ''' Raw client position of the last mouse move. It is only written out by the debug overlay in
    ''' pDrawItem.
    ''' </summary>
    Private m_pntTrace As Point = Nothing
    Private m_pntLast As Point = Nothing
    Protected m_oLastItem As CElm = Nothing
    Private m_oToolTipedItem As CElm = Nothing
    ''' <summary>
    ''' When True, pDrawItem writes m_rect, m_pntTrace and m_str at fixed positions near (400,400)
    ''' for inspection.
    ''' </summary>
    Private m_bDbg As Boolean = False
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' The setter replaces the WithEvents manager and points its PanelBase at this control, the
    ''' same link that pInitCtrl makes for the initial manager.
    ''' </summary>
    Public Property ItemMgr() As CElmMgr
        Get
            Return m_oItemMgr
        End Get
        Set(ByVal Value As CElmMgr)
            m_oItemMgr = Value
            m_oItemMgr.PanelBase = Me
        End Set
    End Property

    Public Property IsPanelMove() As Boolean
        Get
            Return m_bIsPanelMove
        End Get
        Set(ByVal value As Boolean)
            m_bIsPanelMove = value
        End Set
    End Property

    ''' <summary>ブロックチャート用のフォント</summary>
    Public Property BaseFont() As System.Drawing.Font
        Get
            Return m_oItemMgr.BaseFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            m_oItemMgr.BaseFont = Value
            Refresh()
        End Set
    End Property
    ''' <summary>Blockのテキストを描画するフォント</summary>
    Public Property BaseBlkFont() As System.Drawing.Font
        Get
            Return m_oItemMgr.BaseBlkFont
        End Get
        Set(ByVal value As System.Drawing.Font)
            m_oItemMgr.BaseBlkFont = value
        End Set
    End Property
    ''' <summary>矢印のテキストを描画するフォント</summary>
    Public Property BaseArwFont() As System.Drawing.Font
        Get
            Return m_oItemMgr.BaseArwFont
        End Get
        Set(ByVal value As System.Drawing.Font)
            m_oItemMgr.BaseArwFont = value
        End Set
    End Property
    ''' <summary>ブロックチャートのテキストの色</summary>
    Public Property FontColor() As Color
        Get
            Return m_clrFontColor
        End Get
        Set(ByVal Value As Color)
            m_clrFontColor = Value
            Refresh()
        End Set
    End Property

    ''' <summary>ブロックチャートに表示する全景文字</summary>
    Public Property Txt() As String
        Get
            Return m_sText
        End Get
        Set(ByVal Value As String)
            m_sText = Value
            Refresh()
        End Set
    End Property

    ''' <summary>編集モード</summary>
    ''' <remarks>
    ''' 通常のBlockChartについてと、グループ項目を操作するとき
    ''' </remarks>
    Public Property EditMode() As TField.EEditMode
        Get
            Return m_eEditMode
        End Get
        Set(ByVal Value As TField.EEditMode)
            m_eEditMode = Value
        End Set
    End Property

    ''' <summary>子項目を移動できるフラグ</summary>
    Public Property CanMoveChild() As Boolean
        Get
            Return m_bCanMoveChild
        End Get
        Set(ByVal linflag As Boolean)
            m_bCanMoveChild = linflag
        End Set
    End Property

    ''' <summary>項目をリサイズできるフラグ</summary>
    Public Property Resizable() As Boolean
        Get
            Return m_bResizable
        End Get
        Set(ByVal linflag As Boolean)
            m_bResizable = linflag
        End Set
    End Property

    ''' <summary>
    ''' Only stored here. Nothing in this class draws or uses it.
    ''' </summary>
    Public Property HighlightText() As String
        Get
            Return m_sHighlightText
        End Get
        Set(ByVal linflag As String)
            m_sHighlightText = linflag
        End Set
    End Property

    Friend Property ItemResizeMode() As EItemResizeMode
        Get
            Return m_eItemResizeMode
        End Get
        Set(ByVal v_eMode As EItemResizeMode)
            m_eItemResizeMode = v_eMode
        End Set
    End Property

    Friend Property ArwEdgeLink() As Boolean
        Get
            Return m_bArwEdgeLink
        End Get
        Set(ByVal newValue As Boolean)
            m_bArwEdgeLink = newValue
        End Set
    End Property

    Friend Property CanGrouping() As Boolean
        Get
            Return m_bCanGrouping
        End Get
        Set(ByVal newValue As Boolean)
            m_bCanGrouping = newValue
        End Set
    End Property

    ''' <summary>
    ''' Sets both scale axes and returns the scaled extent. The division is floating-point, so 150
    ''' gives a scale of 1.5 and 75 gives 0.75. Painting and CalcRealPos use the new scale from then
    ''' on.
    ''' </summary>
    Public Function GetScaledArea(ByVal v_iPercent As Integer) As Rectangle
        Dim lin_Scale As Single = v_iPercent / 100
        m_pnfScale.X = lin_Scale
        m_pnfScale.Y = lin_Scale
        Return GetCurArea()
    End Function

    ''' <summary>
    ''' Takes the manager's item extent, scales it and adds a 20-pixel margin. For example, a
    ''' 400x300 area at scale 1.5 becomes 600x450 and then 620x470.
    ''' </summary>
    Public Function GetCurArea() As Rectangle
        Dim lin_rctArea As Rectangle
        lin_rctArea = m_oItemMgr.AreaUpdate
        lin_rctArea.Width = CInt(lin_rctArea.Width * m_pnfScale.X)
        lin_rctArea.Height = CInt(lin_rctArea.Height * m_pnfScale.Y)
        lin_rctArea.Width += 20
        lin_rctArea.Height += 20

        m_rctItemMaxArea.Size = lin_rctArea.Size
        Return m_rctItemMaxArea
    End Function

#End Region

    ''' <summary>
    ''' Replaces the factory that creates new items and approves them in pItemAddOprt.
    ''' </summary>
    Public Sub SetNewItemOprt(ByVal v_oNewItemObj As CElmCreator)
        m_oNewItemObj = v_oNewItemObj
    End Sub


    ''' <summary>
    ''' Besides registering the item, subscribes non-memo blocks to their arrow-link and
    ''' contain-broken notifications, so these come out as ItemOverlapUpdate and ItemContainBroken.
    ''' RemoveItem undoes the subscription.
    ''' </summary>
    Public Sub AddItem(ByVal v_oItem As CElm)
        m_oItemMgr.AddItem(v_oItem)
        If v_oItem.ItemKind = CElm.EItemKind.BLOCK Then
            Dim lin_oBlk As CElmBox = CType(CType(v_oItem, Object), CElmBox)
            If lin_oBlk.IsMemo = False Then
                AddHandler lin_oBlk.ArwLinkUpdate, AddressOf pBlockArwLinkUpdate
                AddHandler lin_oBlk.ContainLinkBroken, AddressOf pBlockContainLinkBroken
            End If
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Clears RelItems after removal. RemoveItem alone keeps the relations, which is what
    ''' pItemAddOprt uses to roll back a rejected new item.
    ''' </summary>
    Public Sub DelItem(ByVal v_oItem As CElm)
        RemoveItem(v_oItem)
        v_oItem.RelItems.Clear()
    End Sub

    ''' <summary>
    ''' Clears the selection first when it refers to the item, to any item related to it, or to a
    ''' group containing it. This leaves no current item or handles pointing at a removed item.
    ''' Group membership is looked up by the item's Nm key.
    ''' </summary>
    Public Sub RemoveItem(ByVal v_oItem As CElm)
        Dim lin_oRelItem As CElm
        For Each lin_oRelItem In v_oItem.RelItems
            If IsSelected(lin_oRelItem) Then
                Unselect()
                Exit For
            End If
        Next
        If IsSelected(v_oItem) = True Then
            Unselect()
        End If
        If pHasCurItem() AndAlso pCurItem.ItemKind = CElm.EItemKind.GROUP Then
            Dim lin_oGrpList As CElmGrp = CType(CType(pCurItem, Object), CElmGrp)
            If (lin_oGrpList.Items.Contains(v_oItem.Nm)) Then
                Unselect()
            End If
        End If

        If v_oItem.ItemKind = CElm.EItemKind.BLOCK Then
            Dim lin_oBlk As CElmBox = CType(CType(v_oItem, Object), CElmBox)
            ' Runs for every block, including memos that AddItem never subscribed. RemoveHandler
            ' on a handler that is not attached does nothing.
            RemoveHandler lin_oBlk.ArwLinkUpdate, AddressOf pBlockArwLinkUpdate
            RemoveHandler lin_oBlk.ContainLinkBroken, AddressOf pBlockContainLinkBroken
        End If

        m_oItemMgr.RemoveItem(v_oItem)
        RaiseEvent AreaUpdated()
        Refresh()
    End Sub

    ''' <summary>対象項目は選択状態か</summary>
    Public Function IsSelected(ByVal v_oItem As CElm) As Boolean
        If pHasCurItem() = False Then
            Return False
        End If
        If v_oItem.Equals(pCurItem.GetBaseItemIfGrp()) = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Resets selection, handles and action state but does not repaint. Callers such as RemoveItem
    ''' repaint afterwards.
    ''' </summary>
    Public Sub Unselect()
        m_colResizePointList.Clear()
        pCurItem = Nothing
        m_eCurActState = ECurItemState.NONE
        m_bGroupSelecting = False
    End Sub

    ''' <summary>
    ''' Multiplies the control's current location by the scale. Calling it twice on the same control
    ''' applies the scale twice.
    ''' </summary>
    Public Sub UpdateControlPos(ByVal v_oCtrl As Control)
        Dim lin_pntPos As Point = v_oCtrl.Location
        v_oCtrl.Location = New Point(CInt(lin_pntPos.X * m_pnfScale.X), CInt(lin_pntPos.Y * m_pnfScale.Y))
    End Sub

    Public Sub RemoveControl(ByVal v_oCtrl As Control)
        Me.Controls.Remove(v_oCtrl)
    End Sub

    ''' <summary>
    ''' Linear search that returns the first item whose LinkObj equals the given object, or Nothing.
    ''' </summary>
    Public Function GetItem(ByVal v_oLinkItem As Object) As CElm
        Dim lin_oItem As CElm
        If v_oLinkItem Is Nothing Then
            Return Nothing
        End If
        For Each lin_oItem In m_oItemMgr.ItemList
            If v_oLinkItem.Equals(lin_oItem.LinkObj) = True Then
                Return lin_oItem
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps m_bGroupSelecting only when the new item is a group, so the flag and the item's kind
    ''' stay consistent.
    ''' </summary>
    Public Sub SelectItem(ByVal v_oItem As CElm)
        pCurItem = v_oItem
        If m_bGroupSelecting Then
            If pCurItem.ItemKind <> CElm.EItemKind.GROUP Then
                m_bGroupSelecting = False
            End If
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' From a group, jumps to its first member (index 1, since Collection is 1-based). An empty
    ''' group or an empty selection falls back to the manager's first item. ItemSelected is raised
    ''' only when an item is current afterwards.
    ''' </summary>
    Public Sub SelectNextItem()
        Dim lin_oItem As CElm = Nothing
        If pHasCurItem() Then
            If pCurItem.ItemKind = CElm.EItemKind.GROUP Then
                Dim lin_oGrpItm As CElmGrp = CType(CType(pCurItem, Object), CElmGrp)
                If lin_oGrpItm.Items.Count > 0 Then
                    lin_oItem = CType(lin_oGrpItm.Items(1), CElm)
                Else
                    lin_oItem = m_oItemMgr.GetFirstItem()
                End If
            Else
                lin_oItem = m_oItemMgr.GetNextItem(pCurItem)
            End If
        Else
            lin_oItem = m_oItemMgr.GetFirstItem
        End If
        SelectItem(lin_oItem)
        If pHasCurItem() Then
            RaiseEvent ItemSelected(lin_oItem)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of SelectNextItem: a group yields its last member at index Count. Otherwise it uses
    ''' the manager's previous item, or its last item when nothing is selected.
    ''' </summary>
    Public Sub SelectPrevItem()
        Dim lin_oItem As CElm = Nothing
        If pHasCurItem() Then
            If pCurItem.ItemKind = CElm.EItemKind.GROUP Then
                Dim lin_oGrpItm As CElmGrp = CType(CType(pCurItem, Object), CElmGrp)
                If lin_oGrpItm.Items.Count > 0 Then
                    lin_oItem = CType(lin_oGrpItm.Items(lin_oGrpItm.Items.Count), CElm)
                Else
                    lin_oItem = m_oItemMgr.GetLastItem()
                End If
            Else
                lin_oItem = m_oItemMgr.GetPrevItem(pCurItem)
            End If
        Else
            lin_oItem = m_oItemMgr.GetLastItem()
        End If

        SelectItem(lin_oItem)
        If pHasCurItem() Then
            RaiseEvent ItemSelected(lin_oItem)
        End If
    End Sub

    ''' <summary>
    ''' Builds a group item from the collection through the manager and makes it current with the
    ''' group flag set.
    ''' </summary>
    Public Sub SelectItemByGroup(ByVal v_colItemList As Collection)
        pCurItem = m_oItemMgr.MakeItemGrp(v_colItemList)
        m_bGroupSelecting = True
        Refresh()
    End Sub

    ''' <summary>
    ''' pCurItemUpdate runs while the old group flag still applies, so a hit on a member of the
    ''' selected group keeps the group as current. The flag is then cleared in every case.
    ''' </summary>
    Public Sub SelectItemByPos(ByVal v_pntPos As Point)
        pCurItemUpdate(v_pntPos)
        m_bGroupSelecting = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Unlike ChangeZOder below, this repaints after reordering.
    ''' </summary>
    Public Sub MoveZOder(ByVal v_oItem As CElm, ByVal v_eZOrder As TField.EZorderMode)
        m_oItemMgr.MoveZOder(v_oItem, v_eZOrder)
        Refresh()
    End Sub

    ''' <summary>項目の奥行きを変更する</summary>
    Public Sub ChangeZOder(ByVal v_oItem As CElm, ByVal v_iZOrder As Integer)

        m_oItemMgr.ChangeZOder(v_oItem, v_iZOrder)

    End Sub

    ''' <summary>
    ''' True only for the four modes that create items on a press. pMouseDown enters MAKING only
    ''' then.
    ''' </summary>
    Public Function IsItemAddMode() As Boolean
        Select Case m_eEditMode
            Case TField.EEditMode.Block, TField.EEditMode.ArwLine, TField.EEditMode.ArwCurv, TField.EEditMode.Memo
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Converts a view point to model coordinates by dividing by the scale. At scale 1.5, view
    ''' (150,75) gives (100,50). CInt rounds halves to even.
    ''' </summary>
    Public Function CalcRealPos(ByVal v_pntMousePos As Point) As Point
        With m_pnfScale
            Return New Point(CInt(v_pntMousePos.X / .X), CInt(v_pntMousePos.Y / .Y))
        End With

    End Function

    ''' <summary>
    ''' Inverse of CalcRealPos: model (100,50) at scale 1.5 gives view (150,75).
    ''' </summary>
    Public Function CalcViewPos(ByVal v_pntMousePos As Point) As Point
        With m_pnfScale
            Return New Point(CInt(v_pntMousePos.X * .X), CInt(v_pntMousePos.Y * .Y))
        End With
    End Function

    'アイテムがマウスオーバーしている時にツールチップを表示する
    Private Sub pViewToolTip(ByVal v_pntPos As Point)

        ' The hit test takes a model-space point, as the mouse handlers pass it after CalcRealPos.
        Dim lin_oItem As CElm = m_oItemMgr.HitTest(v_pntPos)

        If IsNothing(lin_oItem) = False Then
            ' Tooltip text is set again only when the hovered item changes. Over empty space it is
            ' cleared on every move.
            If lin_oItem.Equals(m_oToolTipedItem) = False Then
                m_oToolTip.SetToolTip(Me, lin_oItem.ToolTipText)
            End If
        Else
            m_oToolTip.SetToolTip(Me, "")
        End If

        m_oToolTipedItem = lin_oItem

    End Sub

    Private Property pCurItem() As CElm
        Get
            Return m_oCurItem
        End Get
        Set(ByVal newValue As CElm)
            m_oCurItem = newValue
        End Set
    End Property

    Private Function pHasCurItem() As Boolean
        If IsNothing(m_oCurItem) = False Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The scale transform comes first, so the manager, the selection overlay and the handles all
    ''' draw in model coordinates.
    ''' </summary>
    Private Sub pDrawItem(ByVal v_oGraphics As Graphics)
        With m_pnfScale
            v_oGraphics.ScaleTransform(.X, .Y)
        End With
        m_oItemMgr.DrawItem(v_oGraphics)
        Select Case m_eCurActState
            Case ECurItemState.NONE
                ' In Fix mode with panel moving enabled, a left drag scrolls the panel, so no
                ' rubber band is drawn.
                If Me.EditMode = TField.EEditMode.Fix And IsPanelMove Then
                    Exit Select
                End If
                m_oSub.DrawSelectingArea(v_oGraphics, Me.EditMode)
            Case ECurItemState.MAKING
                ' Until the dragged item exists, the selection area still shows the extent being
                ' swept.
                If IsNothing(m_oDrawingItem) = False Then
                    m_oDrawingItem.DrawUpdate(v_oGraphics)
                Else
                    m_oSub.DrawSelectingArea(v_oGraphics, Me.EditMode)
                End If
        End Select

        If pHasCurItem() Then
            '選択中項目の描画
            pGetResizePoints()
            pDrawSelectedPoint(v_oGraphics)
        End If

        If m_bDbg Then
            If IsNothing(m_rect) = False Then
                v_oGraphics.DrawString(m_rect.Location.ToString() & ":" & m_rect.Size.ToString, Me.Font, Brushes.Black, 400, 400)
            End If
            If IsNothing(m_pntTrace) = False Then
                v_oGraphics.DrawString(m_pntTrace.ToString, Me.Font, Brushes.Black, 400, 420)
            End If
            If m_str.Length > 0 Then
                v_oGraphics.DrawString(m_str, Me.Font, Brushes.Black, 400, 430)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True on a hit. A miss clears the current item. During group selection, a hit on a
    ''' group member keeps the group current, so a drag moves the whole group. The cast relies on
    ''' the group flag meaning that pCurItem is a CElmGrp.
    ''' </summary>
    Private Function pCurItemUpdate(ByVal v_pntPos As Point) As Boolean
        Dim lin_bIsUpdated As Boolean = False
        Dim lin_oHitItem As CElm = m_oItemMgr.HitTest(v_pntPos)

        If IsNothing(lin_oHitItem) = False Then
            If m_bGroupSelecting = True Then
                Dim linF As CElmGrp = CType(DirectCast(pCurItem, Object), CElmGrp)
                If linF.HasThisItem(lin_oHitItem) = True Then
                Else
                    pCurItem = lin_oHitItem
                End If
            Else
                pCurItem = lin_oHitItem
            End If
            lin_bIsUpdated = True
        Else
            pCurItem = Nothing
        End If
        Return lin_bIsUpdated
    End Function

    ''' <summary>
    ''' ItemSelected and ItemDown carry the item that was hit, before any promotion to a group. When
    ''' the hit item has children and the manager checks links and containment, it is replaced by a
    ''' group from MakeGrpItem, so that dragging carries the children along.
    ''' </summary>
    Private Sub pHitChkAndSelectItem(ByVal v_pntPos As Point, ByVal e As System.Windows.Forms.MouseEventArgs)
        If pCurItemUpdate(v_pntPos) Then
            RaiseEvent ItemSelected(pCurItem)
            RaiseEvent ItemDown(pCurItem, e)
            m_eCurActState = ECurItemState.SELECTING
            If pCurItem.ItemKind <> CElm.EItemKind.GROUP Then
                m_bGroupSelecting = False
            End If
            If pCurItem.ChildItemCnt > 0 Then
                If m_oItemMgr.OverlapChkMode = CElmMgr.EOverlapChkMode.LINK_AND_CONTAIN Then
                    pCurItem = pCurItem.MakeGrpItem()
                    m_bGroupSelecting = True
                End If
            End If
        Else
            m_bGroupSelecting = False
        End If
    End Sub


    ''' <summary>
    ''' Handles all mouse buttons. Only the left button starts a trace and can start an action,
    ''' while other buttons only change the selection.
    ''' </summary>
    Private Sub pMouseDown(ByVal v_pntPos As Point, ByVal e As System.Windows.Forms.MouseEventArgs)

        m_eCurActState = ECurItemState.NONE
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            m_oSub.PosTraceStart(v_pntPos)
        End If

        ' m_oResizingPnt was left by pResizeItemChk during the last buttonless move, so a press on
        ' a handle resizes without changing the selection by hit test.
        If IsNothing(m_oResizingPnt) = False Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If pResizeItemChk(v_pntPos) Then
                    '選択中リサイズ点上 => リサイズ
                    pResizeItemStart()
                    m_eCurActState = ECurItemState.RESIZING
                Else
                    '過剰にリサイズ点を表示しているので、マウスがぬけたら消す
                End If
            End If
        Else
            ' The hit test runs before the mode checks, so even Fix mode and the add modes select
            ' what is under the pointer.
            pHitChkAndSelectItem(v_pntPos, e)
            Me.Refresh()
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If m_eEditMode = TField.EEditMode.Fix Then
                    Exit Sub
                End If
                ' In add modes, creation starts even when the press hit an existing item.
                If IsItemAddMode() Then
                    '項目追加モード
                    '項目作成開始
                    m_eCurActState = ECurItemState.MAKING
                    m_oDrawingItem = Nothing
                ElseIf Not IsNothing(pCurItem) Then
                    '項目移動モード
                    '選択されている項目をドラッグ開始 => 移動
                    pMoveItemStart()
                    m_eCurActState = ECurItemState.MOVING
                End If
            End If
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Repaints only when a left drag moved the point. Buttonless moves update the handle hover
    ''' state and cursor but return before Refresh.
    ''' </summary>
    Private Sub pMouseMove(ByVal v_pntPos As Point, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim lin_bDoRefresh As Boolean = True

        pViewToolTip(v_pntPos)

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                Dim lin_aryPos As Point() = m_oSub.PosTraceNext(v_pntPos)
                Dim lin_pntMoveDiff As Point = m_oSub.DiffFromStamp
                ' Abs(...) <= 0 holds only for a zero delta. An unchanged point returns at once,
                ' leaving the stamp and the display as they were.
                If Math.Abs(lin_pntMoveDiff.X) <= 0 And Math.Abs(lin_pntMoveDiff.Y) <= 0 Then
                    lin_bDoRefresh = False
                    Exit Sub
                End If

                ' Moving the stamp here makes the next m_oSub.MoveDiff relative to this point, so
                ' pMoveItemNext applies small increments, not the total offset.
                m_oSub.SetStamp(v_pntPos)
                If m_eEditMode <> TField.EEditMode.Fix Then
                    Select Case m_eCurActState
                        Case ECurItemState.MAKING
                            If IsNothing(m_oDrawingItem) Then
                                '作成中項目がまだ作成されていない！
                                If lin_aryPos.Length > 1 Then
                                    m_oDrawingItem = pMakeItem(lin_aryPos)
                                    pMakeItemSub(m_oDrawingItem, lin_aryPos)
                                End If
                            Else
                                pMakeItemSub(m_oDrawingItem, lin_aryPos)
                            End If
                        Case ECurItemState.MOVING
                            pMoveItemNext()
                        Case ECurItemState.RESIZING
                            pResizeItemNext(v_pntPos)
                    End Select
                End If
            Case System.Windows.Forms.MouseButtons.None
                If m_eEditMode = TField.EEditMode.Fix Then Exit Sub
                ' Called for its side effects on m_oResizingPnt and the cursor. The Boolean result
                ' is not used.
                Dim lin_bIsResizable As Boolean = pResizeItemChk(v_pntPos)
                Exit Sub
            Case Else
                Exit Sub
        End Select
        If lin_bDoRefresh = True Then
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Reacts to the left button only. The rubber-band branch runs only when the press started no
    ''' action, which means the press missed every item, so an empty selection is replaced here.
    ''' </summary>
    Private Sub pMouseUp(ByVal v_pntPos As Point, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub

        Dim lin_bMultiSelect As Boolean = False

        If m_bCanGrouping Then
            'Block範囲選択とグループ化
            If m_eCurActState = ECurItemState.NONE AndAlso Me.IsItemAddMode = False AndAlso m_oSub.IsArea Then
                Dim lin_rctSelect As Rectangle
                lin_rctSelect = m_oSub.GetSelectedArea
                Dim lin_oGrp As CElmGrp
                lin_oGrp = m_oItemMgr.GetContainGrp(lin_rctSelect)
                '囲まれたBlockブロックが２つ以上ある？
                If lin_oGrp.Items.Count > 1 Then
                    pCurItem = CType(CType(lin_oGrp, Object), CElm)
                    m_bGroupSelecting = True
                    lin_bMultiSelect = True
                ElseIf lin_oGrp.Items.Count = 1 Then
                    pCurItem = CType(CType(lin_oGrp.Items(1), Object), CElm)
                End If
            End If
        End If
        Dim lin_aryPos As Point()
        ' The full trace, including this release point, decides below whether a click or a drag
        ' took place.
        lin_aryPos = m_oSub.PosTraceEnd(v_pntPos)

        If m_eEditMode <> TField.EEditMode.Fix Then
            Select Case m_eCurActState
                Case ECurItemState.MAKING
                    If IsNothing(m_oDrawingItem) Then
                        m_oDrawingItem = pMakeItem(lin_aryPos)
                    End If
                    Dim lin_sItmSize As Size = m_oDrawingItem.DefSize
                    ' Factory items that start larger than 1x1 are always placed at the press
                    ' point with their default size. A drag extent for such an item is replaced as
                    ' well.
                    If lin_sItmSize.Width > 1 And lin_sItmSize.Height > 1 Then
                        m_oDrawingItem.SetDefSize() '押して、クリックがない項目について、ここでデフォルトサイズをセットする
                        m_oDrawingItem.MoveItemTo(lin_aryPos(0))
                    Else
                        '項目作成実行
                        pMakeItemSub(m_oDrawingItem, lin_aryPos)
                        If m_oDrawingItem.MakeByClick Then
                            '一度ｸﾘｯｸしたら作成する場合
                            m_oDrawingItem.SetDefSize()
                        Else
                            '押して離す必要がある
                            If lin_aryPos.Length < 2 Then
                                '作成されていない：ユーザーの気が変わった
                                m_oDrawingItem = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    pItemAddOprt(m_oDrawingItem)
                    m_oDrawingItem = Nothing
                Case ECurItemState.MOVING
                    ' A trace of more than one point means a drag. A plain click on a selected
                    ' group instead re-runs the hit test without the group flag, selecting the
                    ' single member under the pointer.
                    If lin_aryPos.Length > 1 Then
                        pMoveItemEnd()
                    Else
                        '一度ｸﾘｯｸしたら移動可能な項目の場合
                        If lin_bMultiSelect = False Then
                            If pHasCurItem() AndAlso pCurItem.ItemKind = CElm.EItemKind.GROUP Then
                                m_bGroupSelecting = False
                                pHitChkAndSelectItem(v_pntPos, e)
                            End If
                        End If
                    End If

                ' Ends a resize begun in pMouseDown over a handle.
                Case ECurItemState.RESIZING
                    pResizeItemEnd()
            End Select
        Else
            ' In Fix mode the same click drills down from a group to the member under the pointer,
            ' unless this release has just formed a new group.
            If lin_bMultiSelect = False Then
                If pHasCurItem() AndAlso pCurItem.ItemKind = CElm.EItemKind.GROUP Then
                    m_bGroupSelecting = False
                    pHitChkAndSelectItem(v_pntPos, e)
                End If
            End If
        End If

        m_eCurActState = ECurItemState.NONE
        Refresh()
    End Sub

    ''' <summary>項目移動・リサイズ時の処理</summary>
    Private Sub pMovedOprt()
        pMovedOprt(True)
    End Sub

    ''' <summary>
    ''' Runs the overlap check, optionally snaps arrow ends, and raises ItemMoved for each arrow
    ''' linked at either end of a moved block before raising it for the item itself. MoveEnd and
    ''' AreaUpdated come last. pMoveItemWithCursor passes False to skip snapping.
    ''' </summary>
    Private Sub pMovedOprt(ByVal v_bArwMod As Boolean)
        If pCanMoveThisItem(pCurItem) = False Then Exit Sub

        m_oItemMgr.OverlapChk(pCurItem)
        If v_bArwMod Then
            pCorrectArwPosIfNeed(pCurItem)
        End If

        Select Case pCurItem.ItemKind
            Case CElm.EItemKind.BLOCK
                Dim lin_itmBlock As CElmBox = CType(CType(pCurItem, Object), CElmBox)
                Dim lin_oArw As cElmLine
                For Each lin_oArw In lin_itmBlock.StartLinkArrows
                    RaiseEvent ItemMoved(lin_oArw)
                Next
                For Each lin_oArw In lin_itmBlock.EndLinkArrows
                    RaiseEvent ItemMoved(lin_oArw)
                Next
                lin_itmBlock = Nothing
        End Select
        RaiseEvent ItemMoved(pCurItem)
        RaiseEvent MoveEnd(pCurItem)
        RaiseEvent AreaUpdated()
    End Sub

    ''' <summary>
    ''' Acts only on arrows and only while edge linking is on. It repaints only when CorrectLinkPos
    ''' reports that it changed something.
    ''' </summary>
    Private Sub pCorrectArwPosIfNeed(ByVal v_oItem As CElm)
        If ArwEdgeLink Then
            If v_oItem.ItemKind = CElm.EItemKind.ARROW Then
                If CType(CType(v_oItem, Object), CElmLine).CorrectLinkPos = True Then
                    Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A group contributes only its own handles. Other items also add handles of their related
    ''' items, and the OwnerItem of each handle lets pResizeItemStart switch to that item.
    ''' </summary>
    Private Sub pGetResizePoints()
        m_colResizePointList.Clear()

        If pHasCurItem() Then
            With pCurItem
                .GetResizePoints(m_colResizePointList)
                If .ItemKind <> CElm.EItemKind.GROUP Then
                    .GetResizePointsOfRelItem(m_colResizePointList)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Handles are drawn as white circles with a black outline, with anti-aliasing. The previous
    ''' smoothing and pixel offset modes are restored afterwards so the rest of the paint is not
    ''' affected.
    ''' </summary>
    Private Sub pDrawSelectedPoint(ByVal v_oGraphics As Graphics)

        Dim linSmoothModeTemp As SmoothingMode = v_oGraphics.SmoothingMode
        Dim linPixelOffsetModeTemp As PixelOffsetMode = v_oGraphics.PixelOffsetMode
        v_oGraphics.SmoothingMode = SmoothingMode.AntiAlias
        v_oGraphics.PixelOffsetMode = PixelOffsetMode.HighQuality

        Dim linBrush As Brush = New SolidBrush(Color.White)
        Dim linPen As New Pen(Color.Black, 1)

        With m_colResizePointList
            Dim lin_oPos As CElm.ResizePnt
            Dim lin_i As Integer
            For lin_i = 1 To .Count
                lin_oPos = CType(.Item(lin_i), CElm.ResizePnt)
                v_oGraphics.FillEllipse(linBrush, lin_oPos.Area)
                v_oGraphics.DrawEllipse(linPen, lin_oPos.Area)
            Next
        End With

        linBrush.Dispose()
        linPen.Dispose()
        v_oGraphics.SmoothingMode = linSmoothModeTemp
        v_oGraphics.PixelOffsetMode = linPixelOffsetModeTemp
    End Sub

    ''' <summary>マウスのあたった項目がリサイズ点かをチェックする</summary>
    Private Function pChkHitResizePoint(ByVal v_pntPos As Point) As CElm.ResizePnt
        If m_colResizePointList.Count = 0 Then
            Return Nothing
        End If

        With m_colResizePointList
            Dim lin_oPos As CElm.ResizePnt
            Dim lin_i As Integer
            For lin_i = 1 To .Count
                lin_oPos = CType(.Item(lin_i), CElm.ResizePnt)
                If lin_oPos.Area.Contains(v_pntPos.X, v_pntPos.Y) Then
                    Return lin_oPos
                End If
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Exceptions thrown while drawing are swallowed, so a failing item does not escape the paint
    ''' handler.
    ''' </summary>
    Private Sub CtlChartPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            pDrawItem(e.Graphics)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only with panel moving enabled, the left button and Fix mode. In that case the raw
    ''' event is also passed to the host so it can scroll the panel.
    ''' </summary>
    Private Function pIsBaseMoving(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        'ブロックチャートが移動できる設定？
        If m_bIsPanelMove = False Then
            Return False
        End If
        If e.Button = MouseButtons.Left Then
            If Me.EditMode = TField.EEditMode.Fix Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Normal processing runs first with the model-space point, and the base event is then raised
    ''' with the original client-coordinate arguments.
    ''' </summary>
    Private Sub CtlChartPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            Dim pntPos As Point = CalcRealPos(e.Location)
            pMouseDown(pntPos, e)
            If pIsBaseMoving(e) Then
                RaiseEvent MouseDownOnBase(e)
            End If
        Catch ex As Exception
            Dim str As String = ex.Message
        End Try
    End Sub

    Private Sub CtlChartPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            ' Records the raw client point before scaling, for the debug overlay.
            m_pntTrace.X = e.X
            m_pntTrace.Y = e.Y
            Dim lin_pntPos As Point = CalcRealPos(e.Location)
            pMouseMove(lin_pntPos, e)
            If pIsBaseMoving(e) Then
                RaiseEvent MouseMoveOnBase(e)
            End If
        Catch ex As Exception
            Dim str As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' The client point is saved unscaled for the paste and Ctrl-key events. Unlike the down and
    ''' move handlers, this one has no exception guard.
    ''' </summary>
    Private Sub CtlChartPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        'ポップアップする時に表示位置に生成する為座標取得用に保持
        m_pntLastPos.X = e.X
        m_pntLastPos.Y = e.Y

        Dim pntPos As Point = CalcRealPos(e.Location)
        pMouseUp(pntPos, e)
    End Sub

#Region "項目に対するイベント"

    ''' <summary>
    ''' Works from the current item left by the preceding MouseDown processing, without hit testing
    ''' again. Any click on an item raises ItemClick, and a right click adds ItemRightClick.
    ''' </summary>
    Private Sub CtlBlkchrtPanelBase_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick

        If pHasCurItem() = False Then
            '何にもない背景をクリックしました
            If e.Button = Windows.Forms.MouseButtons.Right Then
                RaiseEvent RightClick(e.X, e.Y)
            End If
            Exit Sub
        End If

        '項目をクリックしました
        RaiseEvent ItemClick(pCurItem)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent ItemRightClick(pCurItem, e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' By this point the second press of the double click has already run pMouseDown, so in add
    ''' modes the state is MAKING. The hit test then picks the item the first click created. With a
    ''' group selected, it picks the member under the pointer.
    ''' </summary>
    Private Sub CtlBlkchrtPanelBase_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        If m_eCurActState = ECurItemState.MAKING Then
            '項目作成中に押下されたとしたら、かならず１度のClickで１項目作成だから、
            '新しく作成されたものを選択する
            pCurItem = m_oItemMgr.HitTest(CalcRealPos(e.Location))
        ElseIf m_bGroupSelecting = True Then
            m_bGroupSelecting = False
            pCurItem = m_oItemMgr.HitTest(CalcRealPos(e.Location))
        End If

        If pHasCurItem() = False Then
            Exit Sub
        End If
        RaiseEvent ItemDblClick(pCurItem)
    End Sub

#End Region

    ''' <summary>位置を指定して作成方法を変える</summary>
    Private Function pMakeItem(ByVal v_pntaPos As Point()) As CElm
        Dim lin_oItem As CElm = Nothing
        Select Case EditMode

            Case TField.EEditMode.Block
                lin_oItem = m_oNewItemObj.GetNewBlock()

            Case TField.EEditMode.ArwLine, TField.EEditMode.ArwCurv
                lin_oItem = m_oNewItemObj.GetNewArrow()

            Case TField.EEditMode.Memo
                lin_oItem = m_oNewItemObj.GetNewMemo()
        End Select
        lin_oItem.Mgr = m_oItemMgr
        With lin_oItem
            .DefSize = .Rect.Size
        End With
        Return lin_oItem
    End Function

    ''' <summary>
    ''' A block takes its rectangle from the trace. A new arrow, with no points yet, takes the whole
    ''' trace. An existing arrow moves its end to the latest point with correction, and a three-line
    ''' arrow is rebuilt between the first and last points.
    ''' </summary>
    Private Sub pMakeItemSub(ByVal v_oItem As CElm, ByVal v_pntaPos As Point())
        Select Case v_oItem.ItemKind
            Case CElm.EItemKind.BLOCK
                Dim lin_oBlk As CElmBox = CType(CType(v_oItem, Object), CElmBox)
                Dim lin_rctNew As Rectangle = m_oSub.ChangePntToRect(v_pntaPos)
                lin_oBlk.Rect = lin_rctNew

            Case CElm.EItemKind.ARROW
                Dim lin_oArw As CElmLine = CType(CType(v_oItem, Object), CElmLine)
                lin_oArw.GetPos()
                If IsNothing(lin_oArw.GetPos) Then
                    lin_oArw.PointUpdate(v_pntaPos)
                Else
                    lin_oArw.EdgeMoveWithCorrect(v_pntaPos(v_pntaPos.Length - 1), CElmLine.EArrowEdge.EndOfArrow, EItemResizeMode.ANY)
                    If lin_oArw.CurveMode = CElmLine.ECurveMode.ThreeLines Then
                        lin_oArw.ChangePntToThreeLines(v_pntaPos(0), v_pntaPos(v_pntaPos.Length - 1))
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The item is added before the overlap check so the check can see it, and memos skip that
    ''' check. If the factory rejects it, RemoveItem undoes the addition and the previous selection
    ''' is restored. Focus is taken so the key handling applies next.
    ''' </summary>
    Private Sub pItemAddOprt(ByVal v_oItem As CElm)
        Dim lin_oCurItemBk As CElm = pCurItem
        pCurItem = v_oItem
        AddItem(pCurItem)

        If pCurItem.IsMemoItem = False Then
            m_oItemMgr.OverlapChk(pCurItem)
        End If
        pCorrectArwPosIfNeed(pCurItem)

        If m_oNewItemObj.CanAddThisItem(m_oDrawingItem) = True Then
            SelectItem(pCurItem)
            RaiseEvent ItemAdded(pCurItem)
            RaiseEvent AreaUpdated()
        Else
            RemoveItem(pCurItem)
            SelectItem(lin_oCurItemBk)
        End If
        Focus()
    End Sub

#Region "項目移動に関するイベント＆内部プロセス"

    ''' <summary>
    ''' SaveCurPos stores the position before the drag starts, before MoveStart is raised.
    ''' </summary>
    Private Sub pMoveItemStart()
        If pCanMoveThisItem(pCurItem) = False Then Exit Sub
        pCurItem.SaveCurPos()
        RaiseEvent MoveStart(pCurItem)
    End Sub

    ''' <summary>
    ''' Applies the movement since the last stamp. An axis whose step would take the item's location
    ''' below zero is dropped entirely. From (3,10), a step of (-5,-2) becomes (0,-2), so the item
    ''' stays at X=3 and does not stop at 0.
    ''' </summary>
    Private Sub pMoveItemNext()
        If pCanMoveThisItem(pCurItem) = False Then Exit Sub
        Dim linDiff As Point = m_oSub.MoveDiff
        '項目移動による、子項目へ移動という連鎖処理を本処理内で行う
        Dim lin_oItmLoc As Point = pCurItem.Location
        If lin_oItmLoc.X + linDiff.X < 0 Then
            linDiff.X = 0
        End If
        If lin_oItmLoc.Y + linDiff.Y < 0 Then
            linDiff.Y = 0
        End If
        If linDiff.X <> 0 OrElse linDiff.Y <> 0 Then
            pCurItem.MoveItemWithChild(linDiff)
        End If
    End Sub

    ''' <summary>
    ''' A total displacement under 5 pixels on both axes counts as a click. The item is moved back
    ''' by the negated offset and no moved events are raised. A drag of (3,-2) is undone by (-3,2).
    ''' </summary>
    Private Sub pMoveItemEnd()

        If IsNothing(m_oSub) Then Exit Sub
        If pCanMoveThisItem(pCurItem) = False Then Exit Sub
        Dim lin_bIsMove As Boolean = True
        Dim lin_pntTemp As Point = m_oSub.DiffFromStart
        If Math.Abs(lin_pntTemp.X) < 5 And Math.Abs(lin_pntTemp.Y) < 5 Then
            Dim lin_pntOffset As Point
            lin_pntOffset.X = lin_pntTemp.X * -1
            lin_pntOffset.Y = lin_pntTemp.Y * -1
            pCurItem.MoveItemWith(lin_pntOffset)
            lin_bIsMove = False
        End If

        If lin_bIsMove Then
            pMovedOprt()
        End If
    End Sub
    ''' <summary>
    ''' Moves the current item 2 pixels per arrow key in the move and add modes. Arrows are excluded
    ''' in MoveBlockWithFixLine. The resize mode masks the X or Y step, and arrow snapping is
    ''' skipped when the move is reported.
    ''' </summary>
    Private Sub pMoveItemWithCursor(ByVal v_eKey As System.Windows.Forms.Keys)
        If Not pHasCurItem() Then Exit Sub
        Select Case EditMode
            Case TField.EEditMode.Move, TField.EEditMode.MoveBlockWithLine
            Case TField.EEditMode.MoveBlockWithFixLine
                If pCurItem.ItemKind = CElm.EItemKind.ARROW Then Exit Sub
            Case TField.EEditMode.Block, TField.EEditMode.ArwLine, TField.EEditMode.ArwCurv
            Case Else
                Exit Sub
        End Select

        Dim lin_intMv_X As Integer = 0
        Dim lin_intMv_Y As Integer = 0
        Select Case v_eKey
            Case System.Windows.Forms.Keys.Up
                lin_intMv_Y = -2
            Case System.Windows.Forms.Keys.Down
                lin_intMv_Y = +2
            Case System.Windows.Forms.Keys.Right
                lin_intMv_X = +2
            Case System.Windows.Forms.Keys.Left
                lin_intMv_X = -2
        End Select

        Dim lin_pntMv As Point
        If m_eItemResizeMode <> EItemResizeMode.HORIZONTAL_ONLY Then
            lin_pntMv.Y = lin_intMv_Y
        End If
        If m_eItemResizeMode <> EItemResizeMode.VERTICAL_ONLY Then
            lin_pntMv.X = lin_intMv_X
        End If

        pCurItem.MoveItemWith(lin_pntMv)
        pMovedOprt(False)
        Refresh()

    End Sub

#End Region

#Region "項目サイズ変更に関するイベント＆内部プロセス"

    ''' <summary>
    ''' Clears the remembered handle first, so a stale handle cannot start a resize. On a hit it
    ''' sets the cursor through the handle's owner and stores the handle.
    ''' </summary>
    Private Function pResizeItemChk(ByVal v_pntPos As Point) As Boolean
        m_oResizingPnt = Nothing

        If m_bResizable = False Then
            '項目のサイズ変更は禁止されている
            Return False
        End If

        If IsNothing(pCurItem) Then
            'リサイズ対象項目がない
            Return False
        End If

        If pCanMoveThisItem(pCurItem) = False Then
            Return False
        End If

        Dim lin_oHitPt As CElm.ResizePnt = pChkHitResizePoint(v_pntPos)

        If IsNothing(lin_oHitPt) = False Then
            lin_oHitPt.OwnerItem.UpdateCurSor(lin_oHitPt)
            m_oResizingPnt = lin_oHitPt
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A handle may belong to an item related to the current one, so its owner becomes current
    ''' before its position is saved.
    ''' </summary>
    Private Sub pResizeItemStart()
        If m_oResizingPnt.OwnerItem.Equals(pCurItem) Then
        Else
            pCurItem = m_oResizingPnt.OwnerItem
        End If
        pCurItem.SaveCurPos()
        RaiseEvent MoveStart(pCurItem)
    End Sub

    ''' <summary>
    ''' The resize mode is passed to the resize control on every step, so a change made during a
    ''' drag applies at once. The return value is not used by pMouseMove.
    ''' </summary>
    Private Function pResizeItemNext(ByVal v_pntPos As Point) As Boolean
        If IsNothing(pCurItem) Then
            Return False
        End If

        If pCanMoveThisItem(pCurItem) = False Then
            Return False
        End If

        m_oResizingPnt.OwnerItem.UpdateCurSor(m_oResizingPnt)
        m_oResizeCtrl.SetResizeMode(ItemResizeMode)
        pCurItem.ResizeItem(v_pntPos, m_oResizingPnt, m_oResizeCtrl)

        Return True

    End Function

    ''' <summary>
    ''' Reports ItemResized after the common moved handling, which has already raised ItemMoved and
    ''' MoveEnd.
    ''' </summary>
    Private Sub pResizeItemEnd()
        If pCanMoveThisItem(pCurItem) = False Then Exit Sub
        pMovedOprt()
        RaiseEvent ItemResized(m_oCurItem)
    End Sub

#End Region

    ''' <summary>
    ''' An item cannot move or resize when it is Nothing, when it is an arrow in
    ''' MoveBlockWithFixLine mode, or when it is a child while child moving is off.
    ''' </summary>
    Private Function pCanMoveThisItem(ByVal v_oItem As CElm) As Boolean
        If IsNothing(v_oItem) Then
            Return False
        End If
        If v_oItem.ItemKind = CElm.EItemKind.ARROW AndAlso m_eEditMode = TField.EEditMode.MoveBlockWithFixLine Then
            Return False
        End If
        If Not v_oItem.ParentItem Is Nothing AndAlso m_bCanMoveChild = False Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Double buffering with all painting in WM_PAINT limits flicker, since mouse moves call
    ''' Refresh often. ResizeRedraw repaints the whole surface when the control is resized.
    ''' </summary>
    Private Sub pInitCtrl()

        m_oItemMgr.PanelBase = Me
        m_pntTrace = Nothing
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.BackColor = Color.Blue

    End Sub

    ''' <summary>
    ''' Ctrl combinations raise their events and then KeyCtrlPlus, and return before any other key
    ''' handling. Ctrl+C and Ctrl+X need a non-memo current item. Ctrl+V uses the last mouse-up
    ''' position. Ctrl+W has no action here.
    ''' </summary>
    Private Sub pKeyDownOprt(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim lin_oItem As CElm = pCurItem

        If e.Control Then
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.C
                    If pIsEventItem(lin_oItem) Then
                        RaiseEvent KeyCtrlC(lin_oItem)
                    End If
                Case System.Windows.Forms.Keys.X
                    If pIsEventItem(lin_oItem) Then
                        RaiseEvent KeyCtrlX(lin_oItem)
                    End If
                Case System.Windows.Forms.Keys.V
                    With m_pntLastPos
                        RaiseEvent KeyCtrlV(.X, .Y)
                    End With
                Case System.Windows.Forms.Keys.Z
                    RaiseEvent KeyCtrlZ()
                Case System.Windows.Forms.Keys.Y
                    RaiseEvent KeyCtrlY()
                Case System.Windows.Forms.Keys.W
            End Select

            If e.KeyCode <> Keys.ControlKey Then
                With m_pntLastPos
                    RaiseEvent KeyCtrlPlus(e.KeyCode, .X, .Y)
                End With
            End If

            Exit Sub
        End If


        ' Tab cycles the selection, with Shift going backwards. Return on a group reports its base
        ' item. Arrow keys change the selection in Fix mode and move the item in the other modes.
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Tab
                If e.Shift Then
                    SelectPrevItem()
                Else
                    SelectNextItem()
                End If
            Case System.Windows.Forms.Keys.Return
                If pIsEventItem(lin_oItem) Then
                    If lin_oItem.ItemKind = CElm.EItemKind.GROUP Then
                        Dim lin_oGrp As CElmGrp = CType(CType(lin_oItem, Object), CElmGrp)
                        If IsNothing(lin_oGrp.BaseItem) = False Then
                            RaiseEvent ItemEnter(lin_oGrp.BaseItem)
                        End If
                    Else
                        RaiseEvent ItemEnter(lin_oItem)
                    End If
                End If
            Case System.Windows.Forms.Keys.Delete
                If pIsEventItem(lin_oItem) Then
                    RaiseEvent DelKeyDn(lin_oItem)
                End If
            Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Left
                If Me.EditMode = TField.EEditMode.Fix Then
                    Select Case e.KeyCode
                        Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Left
                            SelectPrevItem()
                        Case System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Right
                            SelectNextItem()
                    End Select
                Else
                    pMoveItemWithCursor(e.KeyCode)
                End If
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Checks the control's current item, not the argument. Memo items are excluded from the copy,
    ''' cut, enter and delete events.
    ''' </summary>
    Private Function pIsEventItem(ByVal v_oItem As CElm) As Boolean
        If pHasCurItem() = False Then
            Return False
        End If

        If pCurItem.IsMemoItem Then
            Return False
        End If

        Return True
    End Function

    Private Sub CtlBlkchrtPanelBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        pKeyDownOprt(sender, e)

    End Sub

    ''' <summary>
    ''' WinForms treats arrows and Tab as navigation keys and does not pass them to KeyDown. Marking
    ''' them as input keys keeps them here. Arrows are claimed only while an item is selected, so
    ''' focus navigation still works otherwise.
    ''' </summary>
    Private Sub TPanelBase_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

        Select Case e.KeyCode
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                If pHasCurItem() Then
                    e.IsInputKey = True
                End If
            Case Keys.Tab
                e.IsInputKey = True
        End Select

    End Sub

    ''' <summary>
    ''' The whole surface is repainted after scrolling because drawing uses scaled absolute
    ''' positions.
    ''' </summary>
    Private Sub TBlkchrtPanelBase_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles MyBase.Scroll
        Refresh()
    End Sub

#Region "項目マネージャーからのBlockの親子関係に対するイベント"

    ''' <summary>
    ''' This handler and the next four pass the manager's notifications on unchanged through the
    ''' matching events of this control.
    ''' </summary>
    Private Sub m_oItemMgr_ItemContain(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm) Handles m_oItemMgr.ItemContain
        RaiseEvent ItemContain(v_oParentBlock, v_oItem)
    End Sub

    Private Sub m_oItemMgr_ItemContainBroken(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm) Handles m_oItemMgr.ItemContainBroken
        RaiseEvent ItemContainBroken(v_oParentBlock, v_oItem)
    End Sub

    Private Sub m_oItemMgr_ItemOverlap(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As cElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos) Handles m_oItemMgr.ItemOverlap
        RaiseEvent ItemOverlap(v_itmBlock, v_itmArw, v_eLinkPos)
    End Sub

    Private Sub m_oItemMgr_ItemOverlapBroken(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As cElmLine, ByVal v_eLinkPos As CElmMgr.EArrowLinkPos) Handles m_oItemMgr.ItemOverlapBroken
        RaiseEvent ItemOverlapBroken(v_itmBlock, v_itmArw, v_eLinkPos)
    End Sub

    Private Sub m_oItemMgr_ItemOverlapUpdate(ByVal v_itmBlock As CElmBox) Handles m_oItemMgr.ItemOverlapUpdate
        RaiseEvent ItemOverlapUpdate(v_itmBlock)
    End Sub

    ''' <summary>
    ''' Connected by AddItem for non-memo blocks, so a block's own arrow-link update is reported
    ''' like a manager overlap update.
    ''' </summary>
    Private Sub pBlockArwLinkUpdate(ByVal v_oBlk As CElmBox)
        RaiseEvent ItemOverlapUpdate(v_oBlk)
    End Sub

    Private Sub pBlockContainLinkBroken(ByVal v_oBlk As CElmBox, ByVal v_oChild As CElm)
        RaiseEvent ItemContainBroken(v_oBlk, v_oChild)
    End Sub

#End Region

#Region "マウスイベントや、項目の選択、移動などに対し反応する為の変数"
    ''' <summary>
    ''' m_rect and m_str are read only by the debug overlay in pDrawItem.
    ''' </summary>
    Private m_rect As Rectangle
    Private m_str As String = ""
#End Region

End Class
