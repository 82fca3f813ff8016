' Models one box element on a diagram: its shape, position, size and text layout, how it is
' painted, and the arrows whose ends are attached to it. Arrows attach in two keyed collections,
' one for arrows that start at the box and one for arrows that end at it, and the box also sets
' the matching back-reference on each arrow. Moving, resizing and saving the position all walk
' these collections so attached arrow ends follow the box. Painting runs the background pass and
' then the foreground pass; the foreground pass lays out the title and label areas that TitleArea
' and LabelArea return. Any change to Size or Location clears those areas again.
Option Explicit On
Option Strict On

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' 要素箱を表すクラス
''' </summary>
''' <remarks></remarks>
Public Class CElmBox
    Inherits CElm

    ''' <summary>
    ''' 要素箱の形
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ShapeMode As Integer
        ''' <summary>
        ''' Drawn as a plain filled rectangle with a frame; it also gets a rectangular shadow.
        ''' </summary>
        RECTANGLE

        ''' <summary>
        ''' Corners are quarter arcs sized by RoundArcW and RoundArcH; this is the shape a new box
        ''' starts with.
        ''' </summary>
        ROUNDED_RECT

        ''' <summary>
        ''' An ellipse inscribed in the box rectangle.
        ''' </summary>
        OVAL

        ''' <summary>
        ''' Filled like a rectangle, but only the top and bottom edges are stroked, and no shadow is
        ''' drawn for this shape.
        ''' </summary>
        HORI_LINE

        ''' <summary>
        ''' 四角枠の両横部が半円になっている
        ''' </summary>
        ''' <remarks></remarks>
        SIDE_ARC

    End Enum

    ''' <summary>要素箱の上下左右のどちら側に矢印をリンクさせるか</summary>
    ''' <remarks></remarks>
    Public Enum EArwLinkSide As Integer
        ''' <summary>
        ''' LinkWithArrowByFixPos turns each side into a connection point 2 pixels inside the middle
        ''' of that edge.
        ''' </summary>
        UP
        DOWN
        LEFT
        RIGHT
    End Enum

    ''' <summary>要素箱へのリンク矢印がリンクを解除した時に呼ばれるイベント</summary>
    ''' <remarks></remarks>
    Public Event ArwLinkUpdate(ByVal v_oBlk As CElmBox)

    Public Event ContainLinked(ByVal v_oBlk As CElmBox, ByVal v_oChild As CElm)

    '******************************************************************
    '**  Const
    '******************************************************************

    '******************************************************************
    '**  Private
    '******************************************************************

    '----------------------
    '   Style Proerty
    '----------------------
    Private m_eShapeMode As ShapeMode
    ''' <summary>
    ''' Inset used on every side for ClientArea, and as the gap between title and label in pSetArea;
    ''' the constructor sets it to 5.
    ''' </summary>
    Private m_iTextMargin As Integer

    '----------------------
    '   Rect Proerty
    '----------------------
    Private m_szSize As Size
    ''' <summary>
    ''' Kept apart from the base Location because the Location getter reads this field, while the
    ''' setter also pushes the value to the base.
    ''' </summary>
    Private m_pntPos As Point
    ''' <summary>
    ''' Corner arc width for ROUNDED_RECT and the width of each side half-ellipse for SIDE_ARC.
    ''' </summary>
    Private m_iRoundArcW As Integer
    ''' <summary>
    ''' Corner arc height, used only by ROUNDED_RECT.
    ''' </summary>
    Private m_iRoundArcH As Integer

    '----------------------
    '   Arw Link Proerty
    '----------------------
    Private m_colStartLinkArrows As New Collection
    ''' <summary>
    ''' Arrows whose end is attached here, keyed the same way as the start collection.
    ''' </summary>
    Private m_colEndLinkArrows As New Collection

    '----------------------
    '   State Proerty
    '----------------------
    Private m_rctLastRect As Rectangle
    ''' <summary>
    ''' A zero-sized rectangle here (Width + Height = 0) means no position has been saved yet.
    ''' </summary>
    Private m_bLabelTxtAutoSize As Boolean = True
    ''' <summary>
    ''' When True the label is shrunk to its measured text size in pSetArea; when False it fills the
    ''' space below the title.
    ''' </summary>
    Private m_bIsMemo As Boolean = False
    Private m_bAutoSize As Boolean = False
    ''' <summary>
    ''' Both areas are cleared by pInitArea whenever the box moves or is resized, and are filled
    ''' again only by pSetArea during the foreground paint.
    ''' </summary>
    Private m_rctTitleArea As Rectangle '       文字領域
    Private m_rctLabelArea As Rectangle
    ''' <summary>
    ''' Adds a second outline 2 pixels inside the first, for ROUNDED_RECT and OVAL only.
    ''' </summary>
    Private m_bIsDoubleFrame As Boolean = False

    '----------------------
    '   Debug
    '----------------------
    Private m_Dbg As Boolean = False
    Private m_DbgDefX As Integer = 0
    Private m_DbgDefArwX As Integer = 0
    Private m_DbgDivX As Integer = 0
    Private m_DbgDefArwBefX As Integer = 0

    '******************************************************************
    '**  Property
    '******************************************************************

    Public Property Shape() As ShapeMode
        Get
            Shape = m_eShapeMode
        End Get
        Set(ByVal Value As ShapeMode)
            m_eShapeMode = Value
        End Set
    End Property

    Public Property Size() As Size
        Get
            Size = m_szSize
        End Get
        Set(ByVal Value As Size)
            m_szSize = Value
            ' The cached title and label areas no longer fit the new size, so they are emptied
            ' until the next paint.
            pInitArea()
        End Set
    End Property
    Public Overrides Property Location() As Point
        Get
            Location = m_pntPos
        End Get
        Set(ByVal Value As Point)
            m_pntPos = Value
            ' Both the field and the base property are updated, so code in CElm that reads its own
            ' Location sees the same point.
            MyBase.Location = Value
            pInitArea()
        End Set
    End Property
    Public Overrides Property Rect() As Rectangle
        Get
            ' Built fresh on each call from Location and Size, so changing the returned rectangle
            ' does not move the box.
            Rect = New Rectangle(Me.Location, Me.Size)
        End Get
        Set(ByVal v_rctSet As Rectangle)
            ' Location is applied before Size; each setter clears the text areas, so they end up
            ' empty either way.
            Me.Location = v_rctSet.Location
            Me.Size = v_rctSet.Size
        End Set
    End Property

    Public Property IsMemo() As Boolean
        Get
            IsMemo = m_bIsMemo
        End Get
        Set(ByVal v_bCheck As Boolean)
            ' In this class the flag only changes how ResizeItem asks CResizeLib for the new
            ' rectangle.
            m_bIsMemo = v_bCheck
        End Set
    End Property

    Public Property TextMargin() As Integer
        Get
            TextMargin = m_iTextMargin
        End Get
        Set(ByVal Value As Integer)
            m_iTextMargin = Value
        End Set
    End Property

    Public Property RoundArcW() As Integer
        Get
            RoundArcW = m_iRoundArcW
        End Get
        Set(ByVal Value As Integer)
            m_iRoundArcW = Value
        End Set
    End Property

    Public Property RoundArcH() As Integer
        Get
            RoundArcH = m_iRoundArcH
        End Get
        Set(ByVal Value As Integer)
            m_iRoundArcH = Value
        End Set
    End Property

    ''' <summary>MEMOの時、要素に合わせてサイズ設定するかどうか</summary>
    Public Property AutoSize() As Boolean
        Get
            AutoSize = m_bAutoSize
        End Get
        Set(ByVal v_bSet As Boolean)
            m_bAutoSize = v_bSet
        End Set
    End Property

    Public Property LabelTxtAutoSize() As Boolean
        Get
            LabelTxtAutoSize = m_bLabelTxtAutoSize
        End Get
        Set(ByVal v_bSet As Boolean)
            m_bLabelTxtAutoSize = v_bSet
        End Set
    End Property

    Public Property IsDoubleFrame() As Boolean
        Get
            IsDoubleFrame = m_bIsDoubleFrame
        End Get
        Set(ByVal v_bSet As Boolean)
            m_bIsDoubleFrame = v_bSet
        End Set
    End Property

    Public ReadOnly Property ClientArea() As Rectangle
        Get
            ClientArea = Rect
            ' Inset on every side by the text margin, e.g. Rect (10,20,100,60) with margin 5 gives
            ' (15,25,90,50); a margin larger than half the size gives a negative width or height.
            ClientArea.X += m_iTextMargin
            ClientArea.Y += m_iTextMargin
            ClientArea.Width -= (m_iTextMargin * 2)
            ClientArea.Height -= (m_iTextMargin * 2)
        End Get
    End Property
    Public ReadOnly Property ClientRelArea() As Rectangle
        Get
            ClientRelArea = ClientArea
            ' Same size as ClientArea, but placed relative to the box's own top-left, so the
            ' location is always (margin, margin).
            ClientRelArea.Location = New Point(m_iTextMargin, m_iTextMargin)
        End Get
    End Property

    ''' <summary>頭部分の文字を囲う枠を返す</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property TitleArea() As Rectangle
        Get
            Return m_rctTitleArea
        End Get
    End Property
    ''' <summary>ラベルの文字を囲う枠を返す</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property LabelArea() As Rectangle
        Get
            Return m_rctLabelArea
        End Get
    End Property

    ''' <summary>要素箱の左右上下のどこかに矢印の片方がつながっているかの情報コレクション</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property StartLinkArrows() As Collection
        Get
            StartLinkArrows = m_colStartLinkArrows
        End Get
    End Property
    Public ReadOnly Property EndLinkArrows() As Collection
        Get
            EndLinkArrows = m_colEndLinkArrows
        End Get
    End Property
    Default Public ReadOnly Property LinkArrows(ByVal v_eArrowLinkPos As TField.EArrowLinkEdge) As Collection
        Get
            ' StartOfArrow selects the start collection; any other edge value selects the end
            ' collection.
            If v_eArrowLinkPos = TField.EArrowLinkEdge.StartOfArrow Then
                LinkArrows = m_colStartLinkArrows
            Else
                LinkArrows = m_colEndLinkArrows
            End If
        End Get
    End Property

    '******************************************************************
    '**  Protected function
    '******************************************************************

#Region "Protected function"
    ''' <summary>
    ''' オブジェクトの基本サイズをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetDefSize()
        ' A usable default needs both sides larger than 1 pixel; otherwise the current size is
        ' only raised where it is too small.
        If DefSize.Width > 1 And DefSize.Height > 1 Then
            Size = DefSize
        Else
            Dim szCalc As Size = Me.Size
            ' The checks use lower limits that differ from the values set: e.g. a 40x40 box
            ' becomes 70x40, while a 60x20 box becomes 60x50.
            If (szCalc.Width) < 50 Then
                szCalc = New Size(70, szCalc.Height)
            End If
            If (szCalc.Height) < 30 Then
                szCalc = New Size(szCalc.Width, 50)
            End If

            Me.Size = szCalc
        End If
    End Sub

    Public Function GetLastPos() As Rectangle
        With m_rctLastRect
            ' With no saved rectangle yet, the current one is saved first, which also saves the
            ' positions of all attached arrows.
            If (.Width + .Height) = 0 Then
                SaveCurPos()
            End If
        End With
        GetLastPos = m_rctLastRect
    End Function
    ''' <summary>過去の矩形情報を持っているなら true を返す</summary>
    ''' <remarks></remarks>
    Public Overrides Function HasLastPos() As Boolean
        With m_rctLastRect
            ' Uses the same Width + Height = 0 test as GetLastPos to tell that no rectangle has
            ' been saved.
            If (.Width + .Height) = 0 Then
                HasLastPos = False
            Else
                HasLastPos = True
            End If
        End With
    End Function

    ''' <summary>
    ''' 与えられた座標が枠内にあればtrueを返す
    ''' </summary>
    ''' <param name="v_pntPos">チェックする座標</param>
    ''' <returns>与えられた座標が枠内にあればtrue</returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal v_pntPos As Point) As Boolean
        Dim rct As Rectangle
        Dim rctFra As Rectangle

        rct = Me.Rect
        ' The hit rectangle is widened by one pixel on each side, e.g. Rect (10,10,20,20) becomes
        ' (9,9,22,22) and accepts x from 9 to 30; ChkHit uses the plain Rect instead.
        rctFra = New Rectangle(rct.Left - 1, rct.Top - 1, rct.Width + 2, rct.Height + 2)
        Return rctFra.Contains(v_pntPos)
    End Function

#End Region

    '******************************************************************
    '**  Public function
    '******************************************************************

#Region "Public Function"
    Public Overrides Sub ClrFullLink(ByVal v_bRaiseEvent As Boolean)
        Dim bChange As Boolean = False

        ' Every attached arrow has its back-reference to this box cleared before the collection
        ' itself is emptied.
        For Each spnLine As CElmLine In m_colStartLinkArrows
            spnLine.LinkBlockStart = Nothing
            bChange = True
        Next
        m_colStartLinkArrows.Clear()

        For Each spnLine As CElmLine In m_colEndLinkArrows
            spnLine.LinkBlockEnd = Nothing
            bChange = True
        Next
        m_colEndLinkArrows.Clear()

        ' The event fires at most once, and only when the caller asked for events and at least one
        ' arrow was actually detached.
        If v_bRaiseEvent And bChange Then
            RaiseEvent ArwLinkUpdate(Me)
        End If

        MyBase.ClrFullLink(v_bRaiseEvent)
        ' Always takes the first child; the loop ends only when ChildItemRemove lowers
        ' ChildItemCnt, and each child's parent link is cleared before it is removed.
        Do While ChildItemCnt > 0
            Dim oItem As CElm = ChildItemGet(0)
            oItem.ParentItem = Nothing
            ChildItemRemove(oItem)
            If v_bRaiseEvent Then
                pRaiseContainLinkBroken(Me, oItem)
            End If
        Loop

    End Sub

    ''' <summary>
    ''' x軸,y軸ともにオーバーラップしている場合trueを返す
    ''' </summary>
    ''' <param name="v_oBlk">もう一つの要素箱</param>
    ''' <returns>オーバーラップしている場合true</returns>
    ''' <remarks></remarks>
    Public Function IsOverLapped(ByVal v_oBlk As CElmBox) As Boolean

        ' The edges are tested differently: this box's left may equal the other box's right edge,
        ' while the other box's left must lie strictly left of this box's right edge; the vertical
        ' test repeats this pattern.
        If (Rect.X <= v_oBlk.Rect.Right) And (v_oBlk.Rect.X < Rect.Right) Then

            If (Rect.Y <= v_oBlk.Rect.Bottom) And (v_oBlk.Rect.Y < Rect.Bottom) Then

                Return True

            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 矢印と箱を連結する
    ''' </summary>
    ''' <param name="v_oArw">矢印オブジェクト</param>
    ''' <param name="v_eLinkEdge">連結する場所</param>
    ''' <remarks></remarks>
    Public Sub LinkWithArrow(ByVal v_oArw As CElmLine, ByVal v_eLinkEdge As TField.EArrowLinkEdge)
        ' Collection.Add raises an error when the key already exists, so linking the same arrow
        ' twice to the same edge fails before the arrow's back-reference is set.
        LinkArrowAdd(v_oArw, v_eLinkEdge)
        If v_eLinkEdge = TField.EArrowLinkEdge.StartOfArrow Then
            v_oArw.LinkBlockStart = Me
        Else
            v_oArw.LinkBlockEnd = Me
        End If
    End Sub

    ''' <summary>
    ''' 要素箱の指定点を経由する矢印を追加する
    ''' </summary>
    ''' <param name="v_oArw">矢印オブジェクト</param>
    ''' <param name="v_eLinkEdge">連結する場所</param>
    ''' <param name="v_eLinkSide">箱の上下左右の位置を指定</param>
    ''' <remarks></remarks>
    Public Sub LinkWithArrowByFixPos(ByVal v_oArw As CElmLine, ByVal v_eLinkEdge As TField.EArrowLinkEdge, ByVal v_eLinkSide As EArwLinkSide)
        Dim pntConnectPos As Point
        Const iMargin As Integer = 2
        Dim rctRect As Rectangle = Me.Rect

        Select Case v_eLinkSide
            Case EArwLinkSide.UP
                ' The connection point is the middle of the chosen edge, moved 2 pixels inward;
                ' e.g. Rect (100,50,80,40) with UP gives (140,52). With an odd width of 81, 100 +
                ' 40.5 is rounded by CInt to the even value 140.
                pntConnectPos.X = CInt(rctRect.Left + rctRect.Width / 2)
                pntConnectPos.Y = rctRect.Top + iMargin

            Case EArwLinkSide.DOWN
                pntConnectPos.X = CInt(rctRect.Left + rctRect.Width / 2)
                pntConnectPos.Y = rctRect.Bottom - iMargin

            Case EArwLinkSide.LEFT
                pntConnectPos.X = rctRect.Left + iMargin
                pntConnectPos.Y = CInt(rctRect.Top + rctRect.Height / 2)

            Case EArwLinkSide.RIGHT
                pntConnectPos.X = rctRect.Right - iMargin
                pntConnectPos.Y = CInt(rctRect.Top + rctRect.Height / 2)

        End Select

        ' The box edge value is cast straight to the arrow's edge enum, so both enums must keep
        ' matching numeric values. The arrow end is moved before it is linked.
        v_oArw.EdgeMove(pntConnectPos, CType(v_eLinkEdge, CElmLine.EArrowEdge))
        LinkWithArrow(v_oArw, v_eLinkEdge)

    End Sub

    ''' <summary>
    ''' このブロックから指定ブロックに繋が矢印を引く
    ''' </summary>
    ''' <param name="v_oArw">矢印オブジェクト</param>
    ''' <param name="v_oToBlk">指定ブロック</param>
    ''' <param name="v_eLinkSide">箱の上下左右の位置を指定</param>
    ''' <remarks></remarks>
    Public Sub SetArrowLinkByFixPos(ByVal v_oArw As CElmLine, ByVal v_oToBlk As CElmBox, ByVal v_eLinkSide As EArwLinkSide)

        Select Case v_eLinkSide
            ' The side only selects the axis: UP and DOWN both give an arrow from this box's
            ' bottom to the target's top, and LEFT and RIGHT both give one from this box's right
            ' side to the target's left side.
            Case EArwLinkSide.UP, EArwLinkSide.DOWN
                LinkWithArrowByFixPos(v_oArw, TField.EArrowLinkEdge.StartOfArrow, EArwLinkSide.DOWN)
                v_oToBlk.LinkWithArrowByFixPos(v_oArw, TField.EArrowLinkEdge.EndOfArrow, EArwLinkSide.UP)

            Case EArwLinkSide.LEFT, EArwLinkSide.RIGHT
                LinkWithArrowByFixPos(v_oArw, TField.EArrowLinkEdge.StartOfArrow, EArwLinkSide.RIGHT)
                v_oToBlk.LinkWithArrowByFixPos(v_oArw, TField.EArrowLinkEdge.EndOfArrow, EArwLinkSide.LEFT)

        End Select
    End Sub

    ''' <summary>
    ''' 矢印と箱をリンクを解除する
    ''' </summary>
    ''' <param name="v_oArw">矢印オブジェクト</param>
    ''' <param name="v_eLinkEdge">連結する場所</param>
    ''' <remarks></remarks>
    Public Sub LinkBreakWithArrow(ByVal v_oArw As CElmLine, ByVal v_eLinkEdge As TField.EArrowLinkEdge)
        ' The removal looks the arrow up by its key first, so an arrow that is not linked at that
        ' edge raises an error and its back-reference is left unchanged.
        LinkArrowRemove(v_oArw.Nm, v_eLinkEdge)
        If v_eLinkEdge = TField.EArrowLinkEdge.StartOfArrow Then
            v_oArw.LinkBlockStart = Nothing
        Else
            v_oArw.LinkBlockEnd = Nothing
        End If
    End Sub
    ''' <summary>
    ''' リンク矢印を追加する
    ''' </summary>
    ''' <param name="v_arwAdd">追加するリンク矢印</param>
    ''' <remarks></remarks>
    Public Sub LinkArrowAdd(ByVal v_arwAdd As CElmLine, ByVal v_eArrowLinkPos As TField.EArrowLinkEdge)
        LinkArrows(v_eArrowLinkPos).Add(v_arwAdd, v_arwAdd.Nm)
    End Sub

    ''' <summary>
    ''' リンク矢印を削除する
    ''' </summary>
    ''' <param name="v_sKey">削除する矢印の名前</param>
    ''' <remarks></remarks>
    Public Function LinkArrowRemove(ByVal v_sKey As String, ByVal v_eArrowLinkPos As TField.EArrowLinkEdge) As CElmLine
        Dim colData As Collection

        colData = LinkArrows(v_eArrowLinkPos)
        ' Collection.Item raises an error for a missing key, so this works only when the arrow is
        ' known to be linked at that edge; LinkArrowChk can be used to test that first.
        LinkArrowRemove = CType(colData.Item(v_sKey), CElmLine)
        colData.Remove(v_sKey)
    End Function
    ''' <summary>
    ''' リンク矢印を削除する
    ''' </summary>
    ''' <param name="v_arwAdd">削除する矢印</param>
    ''' <remarks></remarks>
    Public Function LinkArrowRemove(ByVal v_arwAdd As CElmLine, ByVal v_eArrowLinkPos As TField.EArrowLinkEdge) As CElmLine
        ' Uses the arrow's Nm as the key, the same key that LinkArrowAdd stores.
        LinkArrowRemove = LinkArrowRemove(v_arwAdd.Nm, v_eArrowLinkPos)
    End Function

    ''' <summary>
    ''' 指定された矢印がリンクされているか調べる
    ''' </summary>
    ''' <param name="v_sKey">調べる矢印の名前</param>
    ''' <remarks></remarks>
    Public Function LinkArrowChk(ByVal v_sKey As String, ByVal v_eArrowLinkPos As TField.EArrowLinkEdge) As Boolean
        LinkArrowChk = LinkArrows(v_eArrowLinkPos).Contains(v_sKey)
    End Function

    ''' <summary>指定された座標が Rect 内かどうかを調べる</summary>
    ''' <remarks></remarks>
    Public Overrides Function ChkHit(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
        ' Unlike Contains, this does not add the one-pixel border.
        Return Rect.Contains(v_iX, v_iY)
    End Function
    ''' <summary>メモ要素の描画で使った文字余白分をエリアサイズに加える。</summary>
    ''' <remarks></remarks>
    Public Sub ModAreaForMemo()
        ' Adds four margins to the width and two to the height, e.g. margin 5 turns 150x40 into
        ' 170x50; assigning Size also clears the text areas.
        Me.Size = New Size(Me.Size.Width + m_iTextMargin * 4, Me.Size.Height + m_iTextMargin * 2)
    End Sub

    ''' <summary>
    ''' 指定座標からの移動量を計算して移動する
    ''' </summary>
    ''' <param name="v_pntFr">移動前座標</param>
    ''' <param name="v_pntTo">移動後座標</param>
    ''' <param name="v_pntFix">固定座標</param>
    ''' <remarks></remarks>
    Public Sub MoveByPointTrans(ByVal v_pntFr As Point, ByVal v_pntTo As Point, ByVal v_pntFix As Point)
        ' Each axis is worked out separately by pCalcMovePos from the fixed, start and end
        ' coordinates and the box's current edge, and the result is applied as one Location
        ' assignment.
        Dim iPosX As Integer = pCalcMovePos(v_pntFix.X, v_pntFr.X, v_pntTo.X, Me.Left)
        Dim iPosY As Integer = pCalcMovePos(v_pntFix.Y, v_pntFr.Y, v_pntTo.Y, Me.Top)

        Me.Location = New Point(iPosX, iPosY)
    End Sub

#End Region

    '******************************************************************
    '**  Protected function
    '******************************************************************

#Region "Protected function"

    Protected Overrides Sub pDrawBackGround(ByVal g As Graphics)
        Dim penFrame As Pen
        Dim backBrush As Brush
        Dim blend As Blend
        Dim grandLenerBrush As LinearGradientBrush
        Dim iPenWidth As Integer
        Dim rctArea As Rectangle, rctShadow As Rectangle

        MyBase.pDrawBackGround(g)

        iPenWidth = 3
        penFrame = New Pen(Me.BgColor, iPenWidth)
        ' Vertical gradient from white at the top of the box to BgColor at the bottom.
        grandLenerBrush = New LinearGradientBrush(Me.Rect, Color.White, Me.BgColor, LinearGradientMode.Vertical)
        blend = grandLenerBrush.Blend
        ' The brush's default blend is read here only to take its first factor, raised by 0.9.
        blend.Factors(0) = CSng(blend.Factors(0) + 0.9)
        ' Mono takes only blends that run from position 0 to 1, so the raised factor of this
        ' one-point blend is given at the bottom end of such a blend.
        grandLenerBrush.Blend = New Blend(2) With {.Factors = {0, blend.Factors(0)}, .Positions = {0, 1}}
        backBrush = grandLenerBrush
        rctArea = pCalcModArea()
        ' The text is measured at a width of at least 150 pixels, and the box is resized to the
        ' measured size plus margins. rctArea was computed before the resize, so the shape in this
        ' pass still uses the earlier size.
        If m_bAutoSize Then
            Dim iWidth As Integer = rctArea.Width
            If iWidth < 150 Then
                iWidth = 150
            End If
            Dim szdCalc As SizeF = pCalcStringSize(g, Me.Txt, iWidth, Me.ViewFont)
            Me.Size = szdCalc.ToSize()
            ModAreaForMemo()
        End If

        '----------------------------------------------------
        '  影を描画するかどうか
        '----------------------------------------------------
        rctShadow = rctArea
        ' The shadow is the body shape moved 3 pixels right and 2 down. It is painted before the
        ' body so the body covers most of it.
        rctShadow.X += 3
        rctShadow.Y += 2

        Dim colFramePen As Pen = New Pen(Me.BorderColor)
        Dim colShadow As Color = Color.LightGray
        Dim brushShadow As SolidBrush = New SolidBrush(colShadow)
        Dim penShadow As Pen = New Pen(colShadow)

        If m_bHasShadow Then
            ' HORI_LINE has no case here, so it never gets a shadow.
            Select Case Me.Shape
                Case ShapeMode.RECTANGLE
                    Me.pFillRect(g, brushShadow, penShadow, rctShadow)
                Case ShapeMode.ROUNDED_RECT
                    Me.pFillRoundedRect(g, brushShadow, penShadow, rctShadow)
                Case ShapeMode.OVAL
                    Me.pFillOval(g, brushShadow, penShadow, rctShadow)
                Case ShapeMode.SIDE_ARC
                    Me.pFillSideArc(g, brushShadow, penShadow, rctShadow)
            End Select
        End If

        '----------------------------------------------------
        '  本体を描画する
        '----------------------------------------------------
        Select Case Me.Shape
            Case ShapeMode.RECTANGLE
                Me.pFillRect(g, backBrush, colFramePen, rctArea)
            Case ShapeMode.ROUNDED_RECT
                Me.pFillRoundedRect(g, backBrush, colFramePen, rctArea)
            Case ShapeMode.OVAL
                Me.pFillOval(g, backBrush, colFramePen, rctArea)
            Case ShapeMode.HORI_LINE
                ' For this shape only the BgColor fill and the BorderColor top and bottom lines
                ' appear.
                Me.pFillHoriLine(g, penFrame, backBrush, rctArea)
            Case ShapeMode.SIDE_ARC
                Me.pFillSideArc(g, backBrush, colFramePen, rctArea)
        End Select

        ' backBrush is the same object as grandLenerBrush, so disposing grandLenerBrush releases
        ' the body fill as well.
        penShadow.Dispose()
        brushShadow.Dispose()
        colFramePen.Dispose()
        grandLenerBrush.Dispose()
        penFrame.Dispose()


    End Sub

    Protected Overrides Sub pDrawForeGround(ByVal g As Graphics)
        MyBase.pDrawForeGround(g)

        ' Without title text neither the title nor the label is drawn, even if LabelTxt is set.
        If (Txt.Length > 0) Then
            pPutTitle(g)
        End If
    End Sub

#End Region

    '******************************************************************
    '**  Public function
    '******************************************************************

#Region "Public Function"

    Public Overrides Sub MoveItemWith(ByVal v_pntDiff As Point)
        Me.Left += v_pntDiff.X
        Me.Top += v_pntDiff.Y
        ' The areas are cleared because the box moved. The arrow ends are shifted before the base
        ' class moves the rest.
        pInitArea()
        pMoveArwEdge(v_pntDiff)
        MyBase.MoveItemWith(v_pntDiff)
    End Sub

    ''' <summary>
    ''' Unlike MoveItemWith, this leaves the attached arrow ends where they are.
    ''' </summary>
    Public Overrides Sub MoveItemWithOwn(ByVal v_pntDiff As Point)
        Me.Left += v_pntDiff.X
        Me.Top += v_pntDiff.Y
        pInitArea()
        MyBase.MoveItemWithOwn(v_pntDiff)
    End Sub

    Public Overrides Sub SaveCurPos()
        MyBase.SaveCurPos()
        ' Built from the fields rather than the properties; a non-empty result is what HasLastPos
        ' and GetLastPos test for.
        m_rctLastRect = New Rectangle(m_pntPos, m_szSize)
        With m_colStartLinkArrows
            Dim iMax As Integer = .Count
            ' Collection indexes run from 1 to Count, so every attached arrow saves its own
            ' position along with the box.
            For iIdx As Integer = 1 To iMax
                CType(.Item(iIdx), CElmLine).SaveCurPos()
            Next
        End With
        With m_colEndLinkArrows
            Dim iMax As Integer = .Count
            For iIdx As Integer = 1 To iMax
                CType(.Item(iIdx), CElmLine).SaveCurPos()
            Next
        End With
    End Sub

#End Region
    '******************************************************************
    '**  Dbg function(非公開)
    '******************************************************************
#Region "Dbg function(非公開)"
#End Region

    '******************************************************************
    '**  Private function
    '******************************************************************
#Region "Private function"

    Private Sub pMoveArwEdge(ByVal v_pntDiff As Point)

        For Each ArwData As CElmLine In m_colStartLinkArrows
            ' Arrows that lie inside this box, directly or through a chain of ParentItem links,
            ' are skipped, so their ends are not shifted here.
            If Not ChkParentBlock(ArwData, Me) Then
                ArwData.EdgeMoveWith(v_pntDiff, CElmLine.EArrowEdge.StartOfArrow)
            End If
        Next

        For Each ArwData As CElmLine In m_colEndLinkArrows
            If Not ChkParentBlock(ArwData, Me) Then
                ArwData.EdgeMoveWith(v_pntDiff, CElmLine.EArrowEdge.EndOfArrow)
            End If
        Next
    End Sub
    Public Function ChkParentBlock(ByVal v_oTarget As CElm, ByVal v_oParentBlk As CElmBox) As Boolean

        ' Checks the target itself first, then climbs one ParentItem at a time. It returns False
        ' once a link is Nothing, so the chain must end rather than loop back on itself.
        If v_oTarget.Equals(v_oParentBlk) Then
            Return True

        ElseIf Not IsNothing(v_oTarget.ParentItem) Then
            Return ChkParentBlock(v_oTarget.ParentItem, v_oParentBlk)

        Else
            Return False

        End If

    End Function

    Friend Overrides Sub ResizeItem(ByVal v_pntMousePos As Point, ByVal v_oResizePnt As ResizePnt, ByVal v_oResizeCtrl As CResizeLib)

        ' A memo box passes the ANY resize mode; other boxes use CResizeLib's default mode.
        If Not m_bIsMemo Then
            v_oResizeCtrl.MakeInfo(Me.Rect, v_oResizePnt, v_pntMousePos)
        Else
            v_oResizeCtrl.MakeInfo(Me.Rect, v_oResizePnt, v_pntMousePos, TFieldSub.EItemResizeMode.ANY)
        End If
        ' Going through the Rect setter applies Location and then Size, which clears the text
        ' areas for the next paint.
        Me.Rect = v_oResizeCtrl.NewRect()

        '要素のリサイズに連動して矢印の位置を更新する
        For Each ArwData As CElmLine In m_colStartLinkArrows
            ' An arrow whose other end is also on this box is skipped here; the arrow ends that
            ' are moved follow CalcNewPos for the new rectangle.
            If Not Me.Equals(ArwData.LinkBlockEnd) Then
                ArwData.EdgeMove(v_oResizeCtrl.CalcNewPos(ArwData.StartPnt), CElmLine.EArrowEdge.StartOfArrow)
            End If
        Next
        For Each ArwData As CElmLine In m_colEndLinkArrows
            If Not Me.Equals(ArwData.LinkBlockStart) Then
                ArwData.EdgeMove(v_oResizeCtrl.CalcNewPos(ArwData.EndPnt), CElmLine.EArrowEdge.EndOfArrow)
            End If
        Next
    End Sub

    ''' <summary>
    ''' カーソル情報を更新する
    ''' </summary>
    ''' <param name="v_oResizePnt"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateCurSor(ByVal v_oResizePnt As ResizePnt)
        ' A new CResizeLib is created on each call, so no cursor state is kept in the box.
        Dim oCtrl As New CResizeLib
        oCtrl.UpdateCurSor(v_oResizePnt)
    End Sub

#End Region

    '******************************************************************
    '**  Protected function
    '******************************************************************

#Region "Protected function"
#End Region

    '******************************************************************
    '**  Private function
    '******************************************************************

#Region "Private function"

    Private Sub pFillRect(ByVal g As Graphics, ByVal backBrush As Brush, ByVal pen As Pen, ByVal rect As Rectangle)
        ' NoBg and NoFrame act separately, so a shape can show only its fill, only its outline, or
        ' neither.
        If Not Me.NoBg Then
            g.FillRectangle(backBrush, rect)
        End If
        If Not Me.NoFrame Then
            g.DrawRectangle(pen, rect)
        End If
    End Sub

    Private Sub pFillHoriLine(ByVal g As Graphics, ByVal pen As Pen, ByVal backBrush As Brush, ByVal rect As Rectangle)
        If Not Me.NoBg Then
            g.FillRectangle(backBrush, rect)
        End If
        If Not Me.NoFrame Then
            Using penBorder As New Pen(Me.BorderColor)
                ' Only the top and bottom edges are stroked, each as a full-width horizontal line
                ' in BorderColor.
                g.DrawLine(penBorder, New Point(rect.Left, rect.Top), New Point(rect.Right, rect.Top))
                g.DrawLine(penBorder, New Point(rect.Left, rect.Bottom), New Point(rect.Right, rect.Bottom))
            End Using
        End If
    End Sub

    Private Sub pFillRoundedRect(ByVal g As Graphics, ByVal backBrush As Brush, ByVal pen As Pen, ByVal rect As Rectangle)
        Dim aPath As GraphicsPath

        aPath = New GraphicsPath
        ' The path starts with the Winding fill mode, and the fill is drawn before the outline.
        aPath.FillMode = FillMode.Winding

        pMakeRoundedRect(aPath, rect, Me.m_iRoundArcW, Me.m_iRoundArcH)
        If Not Me.NoBg Then
            g.FillPath(backBrush, aPath)
        End If
        If Not Me.NoFrame Then
            g.DrawPath(pen, aPath)
            If m_bIsDoubleFrame Then
                Dim iMargin As Integer = 2
                ' The inner frame is inset 2 pixels on each side but keeps the same arc sizes,
                ' e.g. (0,0,100,60) gives an inner frame of (2,2,96,56).
                Dim rctTemp As Rectangle = New Rectangle(rect.Left + iMargin, rect.Top + iMargin, rect.Width - iMargin * 2, rect.Height - iMargin * 2)
                aPath.Dispose()
                aPath = New GraphicsPath
                pMakeRoundedRect(aPath, rctTemp, Me.m_iRoundArcW, Me.m_iRoundArcH)
                g.DrawPath(pen, aPath)
            End If
        End If
        aPath.Dispose()
    End Sub

    Private Sub pMakeRoundedRect(ByVal graphicPath As GraphicsPath, ByVal rect As Rectangle, ByVal iArcW As Integer, ByVal iArcH As Integer)
        Dim c_iOneRound As Integer = 90

        ' The corners run clockwise from the top-right: the 270° arc is the top-right corner, then
        ' bottom-right, bottom-left and top-left. AddArc joins each arc to the previous one with a
        ' straight line, which forms the sides. Adding the top-right arc again draws the final top
        ' edge.
        graphicPath.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, c_iOneRound)
        graphicPath.AddArc(rect.Right - iArcW, rect.Bottom - iArcH, iArcW, iArcH, 0, c_iOneRound)
        graphicPath.AddArc(rect.Left, rect.Bottom - iArcH, iArcW, iArcH, 90, c_iOneRound)
        graphicPath.AddArc(rect.Left, rect.Top, iArcW, iArcH, 180, c_iOneRound)
        graphicPath.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, c_iOneRound)
    End Sub

    Private Sub pFillSideArc(ByVal g As Graphics, ByVal backBrush As Brush, ByVal pen As Pen, ByVal rect As Rectangle)
        Dim c_iOneRound As Integer = 180
        Dim aPath As GraphicsPath
        Dim iArcW As Integer

        ' Only RoundArcW applies; each end is half an ellipse that is RoundArcW wide and as tall
        ' as the box.
        iArcW = m_iRoundArcW

        aPath = New GraphicsPath
        aPath.FillMode = FillMode.Winding
        ' The right half starts at 270° and sweeps 180° from top through right to bottom. The left
        ' half starts at 90° and sweeps from bottom through left to top. The repeated right half
        ' joins the top edge back to the start.
        aPath.AddArc(rect.Right - iArcW, rect.Top, iArcW, rect.Height, 270, c_iOneRound)
        aPath.AddArc(rect.Left, rect.Top, iArcW, rect.Height, 90, c_iOneRound)
        aPath.AddArc(rect.Right - iArcW, rect.Top, iArcW, rect.Height, 270, c_iOneRound)
        If Not Me.NoBg Then
            g.FillPath(backBrush, aPath)
        End If
        If Not Me.NoFrame Then
            g.DrawPath(pen, aPath)
        End If
        aPath.Dispose()
    End Sub

    Private Sub pFillOval(ByVal g As Graphics, ByVal backBrush As Brush, ByVal pen As Pen, ByVal rect As Rectangle)
        If Not Me.NoBg Then
            ' The ellipse fills the whole rectangle, touching the middle of each edge.
            g.FillEllipse(backBrush, rect.Left, rect.Top, rect.Width, rect.Height)
        End If
        If Not Me.NoFrame Then
            g.DrawEllipse(pen, rect.Left, rect.Top, rect.Width, rect.Height)
            If m_bIsDoubleFrame Then
                Dim iMargin As Integer = 2
                ' Same 2-pixel inset as the double frame of ROUNDED_RECT.
                g.DrawEllipse(pen, rect.Left + iMargin, rect.Top + iMargin, rect.Width - iMargin * 2, rect.Height - iMargin * 2)
            End If
        End If
    End Sub


#End Region

    '******************************************************************
    '**  Friend function
    '******************************************************************

#Region "Friend function"

    ''' <summary>
    ''' リサイズ用のポイントを作成する
    ''' </summary>
    ''' <param name="v_colResizePoints">ポイントを格納するコレクション</param>
    ''' <remarks></remarks>
    Friend Overrides Sub GetResizePoints(ByVal v_colResizePoints As Collection)
        Dim oCtrl As New CResizeLib
        ' CResizeLib builds the resize handles from this box and puts them into the caller's
        ' collection.
        oCtrl.MakeResizePoints(Me, v_colResizePoints)
    End Sub

#End Region

    '******************************************************************
    '**  Private function
    '******************************************************************

#Region "Private function"

#End Region

    '******************************************************************
    '**  Initialize
    '******************************************************************

#Region "Initialize"

    Private Sub pInitArea()
        ' Empty rectangles mean no layout yet; TitleArea and LabelArea return these until the next
        ' paint runs pSetArea.
        m_rctTitleArea = New Rectangle
        m_rctLabelArea = New Rectangle
    End Sub
#End Region

    '******************************************************************
    '**  Event Listener
    '******************************************************************

#Region "Event Listener"
#End Region

    '******************************************************************
    '**  Event Handler
    '******************************************************************

#Region "Event Handler"
#End Region

    '******************************************************************
    '**  処理
    '******************************************************************
#Region "処理"

    Protected Sub pPutTitle(ByVal g As Graphics)

        ' The areas are recalculated on every paint, because a move or resize clears them.
        pSetArea(g)

        If Me.Txt.Length > 0 Then
            pDrawTitle(g, m_rctTitleArea)
        End If

        ' The label is drawn in whatever area pSetArea left, either the measured label or the full
        ' remaining space.
        If Me.LabelTxt.Length > 0 Then
            pDrawLabel(g, m_rctLabelArea)
        End If

    End Sub

    Private Sub pSetArea(ByVal g As Graphics)
        Dim rctAreaClientRect As Rectangle
        Dim rctArea As Rectangle
        Dim szdArea As SizeF

        ' The client area is adjusted by pCalcModArea, and the title text is then measured at its
        ' width.
        rctAreaClientRect = pCalcModArea(Me.ClientArea)
        rctArea = rctAreaClientRect
        szdArea = pCalcStringSize(g, Me.Txt, rctArea.Width, Me.ViewFont)

        '---  タイトルエリア設定

        m_rctTitleArea = rctArea
        ' The title area keeps the client-area origin but takes the measured text size, e.g. text
        ' measured at 190x20 in (5,5,190,90) gives (5,5,190,20).
        m_rctTitleArea.Size = szdArea.ToSize()

        '---  ラベルエリア設定

        rctArea.Y = CInt(rctArea.Y + (szdArea.Height + m_iTextMargin))

        ' The label starts one margin below the title. Its height is the full box height minus the
        ' title and three margins, two for the client inset and one for the gap; e.g. a box 100
        ' high gives 100 - 20 - 15 = 65 starting at y 30.
        rctArea.Height = CInt((Me.Rect.Height - szdArea.Height - m_iTextMargin * 3))

        ' When the title takes up all the room, the label still gets a 10-pixel height rather than
        ' zero or a negative one.
        If (rctArea.Height <= 0) Then
            rctArea.Height = 10
        End If

        m_rctLabelArea = rctArea

        Dim szd As SizeF

        If (Me.LabelTxt.Length <> 0) Then

            If m_bLabelTxtAutoSize Then
                ' The label text is measured at the available width and the rectangle takes that
                ' size, e.g. (5,30,120,15).
                szd = pCalcStringSize(g, Me.LabelTxt, rctArea.Width, Me.ViewSubFont)
                rctArea = New Rectangle(rctArea.Location, szd.ToSize())
            End If
            ' The label is pinned to the bottom of the client area and widened to its full width,
            ' e.g. client bottom 95 turns (5,30,120,15) into (5,80,190,15); without auto size a
            ' 65-high label moves to 95 - 65 = 30.
            rctArea.Y = rctAreaClientRect.Bottom - rctArea.Height
            rctArea.Width = rctAreaClientRect.Width
            m_rctLabelArea = rctArea

        End If

    End Sub

#End Region


    '******************************************************************
    '**  construct/Destruct
    '******************************************************************

#Region "construct/Destruct"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        ' These defaults give a rounded rectangle with 20x20 corner arcs and a 5-pixel text
        ' margin; the item kind marks the element as a block for the base class.
        m_iTextMargin = 5

        m_eShapeMode = ShapeMode.ROUNDED_RECT
        m_iRoundArcW = 20
        m_iRoundArcH = 20

        m_eItemKind = EItemKind.BLOCK

    End Sub

#End Region

End Class
