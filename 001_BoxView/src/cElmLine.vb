' Holds an arrow-headed line as a list of points, turns it into a GDI+ path according to a curve
' mode, and draws, hit-tests and reshapes it. Every change to the points ends in PointUpdate(),
' which rebuilds m_grphPath, maps it into m_pathDrawPath and recomputes the bounding area
' m_rctArea that Rect, Left, Top, Location and the coarse hit test read. Moving one point through
' EdgeMove then asks each related box to follow. CorrectLinkPos clips the endpoints to the borders
' of the linked start and end boxes. Painting draws an optional offset shadow, then a wide fill
' pen and a banded frame pen over the same path, and places the title near the line.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Drawing.Drawing2D

''' <summary>
''' m_pntaArrwPos starts as Nothing and the constructor does not fill it. Only PointCnt and the
''' CurveMode setter test for that, so points must be set through PointUpdate(points) before the
''' line is measured, hit-tested, moved or drawn.
''' </summary>
Public Class CElmLine
    Inherits CElm

    ''' <summary>
    ''' Field initializers have already created both pens when pInitLine runs. It pushes the field
    ''' defaults through the property setters so the pens get their style and width.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.m_eItemKind = EItemKind.ARROW
        Me.pInitLine()
    End Sub

    Private Sub pInitLine()
        Me.LineStyle = Me.m_eLineStyle
        Me.LineWidthBase = Me.m_iLineWidthBase
        Me.LineWidthExpand = Me.m_snLineWidthExpand

        With Me.m_penDrawPen
            .StartCap = Drawing2D.LineCap.Round
            ' The arrow-head cap is shared by all lines and built once, on the first construction,
            ' from pMakeArrowCap, unless SetLineCap has already installed one.
            If ms_oDefLineCap Is Nothing Then
                CElmLine.SetLineCap(Me.pMakeArrowCap)
            End If
            .CustomEndCap = CElmLine.ms_oDefLineCap
        End With

        ' As a compound array these pairs give two bands, 0 to 20% and 80 to 100% of the pen
        ' width. The frame pen therefore strokes only the two outer edges, while the fill pen
        ' paints the whole width beneath it.
        Dim snaRate() As Single = New Single() {0.0F, 0.2F, 0.8F, 1.0F}
        With Me.m_penDrawFramePen
            ' The frame pen copies the caps so its edge bands follow the same arrow head as the
            ' fill.
            .StartCap = Me.m_penDrawPen.StartCap
            .CustomEndCap = Me.m_penDrawPen.CustomEndCap
            .CompoundArray = snaRate
        End With
    End Sub

    ''' <summary>
    ''' Both pens always get the same width, base times expand, so the frame bands stay on the edges
    ''' of the fill stroke. For example, base 3 and expand 1.5 give 4.5.
    ''' </summary>
    Private Sub pSetWidth()
        Me.m_penDrawPen.Width = Me.m_iLineWidthBase * Me.m_snLineWidthExpand
        Me.m_penDrawFramePen.Width = Me.m_penDrawPen.Width
    End Sub

    ''' <summary>
    ''' Path in point coordinates; pUpdateDrawPath derives the painted path from it.
    ''' </summary>
    Private m_grphPath As New System.Drawing.Drawing2D.GraphicsPath
    Dim m_eLineStyle As ELineStyle = ELineStyle.Solid
    Dim m_eCurveMode As ECurveMode = ECurveMode.StraightLine
    ''' <summary>
    ''' Arrow points, start first and end last. PointUpdate(points) keeps two of them in
    ''' StraightLine and TwoLines modes. In ThreeLines it keeps four: the start, two elbows sharing
    ''' one X, and the end. Other modes keep whatever list is given.
    ''' </summary>
    Dim m_pntaArrwPos() As Point
    Dim m_oLinkBlockStart As CElmBox = Nothing  'リンク先ブロック
    Dim m_oLinkBlockEnd As CElmBox = Nothing    'リンク先ブロック
    Dim m_iLineWidthBase As Integer = 3
    Dim m_snLineWidthExpand As Single = 1.0F
    ''' <summary>
    ''' Snapshot taken by SaveCurPos. An empty array means no snapshot yet, which HasLastPos and
    ''' GetLastPos test for.
    ''' </summary>
    Dim m_pntaLastPos() As Point = {}
    ''' <summary>
    ''' Bounding box of the points from pAreaUpdate. A level or vertical line gives zero height or
    ''' width here.
    ''' </summary>
    Dim m_rctArea As New Rectangle

    ''' <summary>
    ''' Filled in only while a non-empty title is painted.
    ''' </summary>
    Dim m_rctTitleArea As New Rectangle
    Dim m_penDrawPen As New Pen(Color.Lavender)
    Dim m_penDrawFramePen As New Pen(Color.Navy)
    ''' <summary>
    ''' Mapped copy of m_grphPath, the path actually handed to DrawPath.
    ''' </summary>
    Dim m_pathDrawPath As Drawing2D.GraphicsPath

    Private Shared ms_oDefLineCap As Drawing2D.CustomLineCap = Nothing

    ''' <summary>
    ''' Pixel tolerance for the hit tests, used both to pad the bounding box and as the allowed
    ''' distance from a leg.
    ''' </summary>
    Private Const HIT_CHK_WIDTH As Integer = 7
    ''' <summary>
    ''' Snap distance used by EdgeMoveWithCorrect, and the fallback size for a zero-sized title
    ''' rectangle.
    ''' </summary>
    Private Const POS_MARGIN As Integer = 10

    ''' <summary>
    ''' Directions in screen terms, with Y growing downward: S means the end lies below the start.
    ''' </summary>
    Public Enum EDir
        N
        NE
        E
        SE
        S
        SW
        W
        NW
    End Enum

    Public Enum EArrowEdge
        StartOfArrow
        EndOfArrow
    End Enum

    Public Enum ELineStyle
        Solid
        Dashed
        Dotted
        DashDotted
        DashDotDotted
    End Enum

    ''' <summary>
    ''' Lines, Curve and Bezier have no dedicated hit test; ChkHit treats them as one segment from
    ''' the first to the last point.
    ''' </summary>
    Public Enum ECurveMode
        StraightLine
        TwoLines
        ThreeLines
        Lines
        Curve
        Bezier
    End Enum

    ''' <summary>
    ''' Returns 0 before any points are set.
    ''' </summary>
    Public ReadOnly Property PointCnt() As Integer
        Get
            If Me.m_pntaArrwPos Is Nothing Then
                Return 0
            End If

            Return Me.m_pntaArrwPos.Length
        End Get

    End Property
    ''' <summary>
    ''' Classifies the start-to-end vector. Equal X decides N or S first, so two identical points
    ''' give N; equal Y then decides E or W. For example, (0,0) to (100,-20) is NE, because Y
    ''' shrinks upward.
    ''' </summary>
    Public ReadOnly Property Dir() As EDir
        Get
            Dim pntStart As Point = Me.EdgePos(CElmLine.EArrowEdge.StartOfArrow)
            Dim pntEnd As Point = Me.EdgePos(CElmLine.EArrowEdge.EndOfArrow)

            Dim bTopSideToBottom As Boolean = False
            Dim bLeftSideToRight As Boolean = False
            If pntStart.X < pntEnd.X Then
                bLeftSideToRight = True
            ElseIf pntStart.X = pntEnd.X Then
                If pntStart.Y < pntEnd.Y Then
                    Return EDir.S
                Else
                    Return EDir.N
                End If
            Else
                bLeftSideToRight = False
            End If

            If pntStart.Y < pntEnd.Y Then
                bTopSideToBottom = True
            ElseIf pntStart.Y = pntEnd.Y Then
                If bLeftSideToRight Then
                    Return EDir.E
                Else
                    Return EDir.W
                End If
            Else
                bTopSideToBottom = False
            End If

            If bLeftSideToRight Then
                If bTopSideToBottom Then
                    Return EDir.SE
                Else
                    Return EDir.NE
                End If
            Else
                If bTopSideToBottom Then
                    Return EDir.SW
                Else
                    Return EDir.NW
                End If
            End If
        End Get
    End Property

    Public Property LineWidthBase() As Integer
        Get
            Return Me.m_iLineWidthBase
        End Get
        Set(ByVal Value As Integer)
            ' Each width setter recomputes both pen widths at once through pSetWidth.
            Me.m_iLineWidthBase = Value

            'default width 設定
            Me.pSetWidth()
        End Set
    End Property

    Public Property LineWidthExpand() As Single
        Get
            Return Me.m_snLineWidthExpand
        End Get
        Set(ByVal Value As Single)
            Me.m_snLineWidthExpand = Value

            'default width 設定
            Me.pSetWidth()
        End Set
    End Property
    Public Overrides Property BgColor() As System.Drawing.Color
        Get
            Return MyBase.BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The background color doubles as the fill pen color, just as BorderColor below
            ' doubles as the frame pen color.
            MyBase.BgColor = Value
            Me.m_penDrawPen.Color = Value
        End Set
    End Property

    Public Overrides Property BorderColor() As System.Drawing.Color
        Get
            Return MyBase.BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BorderColor = Value
            Me.m_penDrawFramePen.Color = Value
        End Set
    End Property

    Public Property LineStyle() As ELineStyle
        Get
            Return Me.m_eLineStyle
        End Get
        Set(ByVal Value As ELineStyle)
            ' Maps the style onto the fill pen, then copies it to the frame pen so both break at
            ' the same places. A value outside the five cases leaves the dash style unchanged.
            Me.m_eLineStyle = Value
            With Me.m_penDrawPen
                Select Case Me.m_eLineStyle
                    Case ELineStyle.Solid
                        .DashStyle = Drawing2D.DashStyle.Solid
                    Case ELineStyle.Dashed
                        .DashStyle = Drawing2D.DashStyle.Dash
                    Case ELineStyle.Dotted
                        .DashStyle = Drawing2D.DashStyle.Dot
                    Case ELineStyle.DashDotted
                        .DashStyle = Drawing2D.DashStyle.DashDot
                    Case ELineStyle.DashDotDotted
                        .DashStyle = Drawing2D.DashStyle.DashDotDot
                End Select
            End With

            Me.m_penDrawFramePen.DashStyle = Me.m_penDrawPen.DashStyle
        End Set
    End Property

    Public Property CurveMode() As ECurveMode
        Get
            Return Me.m_eCurveMode
        End Get
        Set(ByVal Value As ECurveMode)
            Dim eCurveModeOld As ECurveMode = Me.m_eCurveMode
            Me.m_eCurveMode = Value
            ' Reshapes only when points exist and there is not exactly one. For StraightLine or
            ' TwoLines a longer list is cut to its two ends. With two or fewer points nothing is
            ' rebuilt here, so the drawing follows the new mode at the next PointUpdate.
            ' ThreeLines rebuilds the elbows unless there are already four points. Lines, Curve
            ' and Bezier keep both the points and the path as they are.
            If Not IsNothing(Me.m_pntaArrwPos) AndAlso Me.m_pntaArrwPos.Length <> 1 Then
                Dim pntFr As Point = Me.m_pntaArrwPos(0)
                Dim pntTo As Point = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
                Select Case Value
                    Case ECurveMode.StraightLine, ECurveMode.TwoLines
                        If Me.m_pntaArrwPos.Length <= 2 Then
                            Exit Select
                        End If
                        Me.m_pntaArrwPos = New Point(1) {}
                        Me.m_pntaArrwPos(0) = pntFr
                        Me.m_pntaArrwPos(1) = pntTo
                        Me.PointUpdate()
                    Case ECurveMode.ThreeLines
                        If Me.m_pntaArrwPos.Length = 4 Then
                        Else
                            Me.ChangePntToThreeLines(pntFr, pntTo)
                        End If
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Installs the polygon as the stroke path of a shared custom cap; lines built afterwards pick
    ''' it up in pInitLine. Cap coordinates are scaled by the pen width.
    ''' </summary>
    Public Shared Sub SetLineCap(ByVal pntfPori() As PointF)
        Dim pathPori As New Drawing2D.GraphicsPath
        pathPori.AddPolygon(pntfPori)
        Dim capLine As New Drawing2D.CustomLineCap(Nothing, pathPori)
        capLine.SetStrokeCaps(Drawing2D.LineCap.Round, Drawing2D.LineCap.Round)
        ms_oDefLineCap = capLine
    End Sub

    ''' <summary>
    ''' Always produces four points, keeping both ends and rebuilding the two elbows from them
    ''' alone, then rebuilds the path.
    ''' </summary>
    Public Sub ChangePntToThreeLines(ByVal v_pntFr As Point, ByVal v_pntTo As Point)
        '折れ線の表示モードをLinesからThreeLinesに変更する。
        Dim iDefPlus, iXDir As Integer
        Me.m_pntaArrwPos = New Point(3) {}

        Me.m_pntaArrwPos(0) = v_pntFr
        Me.m_pntaArrwPos(3) = v_pntTo

        ' Half the horizontal gap between the ends, rounded by CInt, whose halves round to even.
        iDefPlus = CInt(Math.Abs(v_pntFr.X - v_pntTo.X) / 2)

        iXDir = 1
        ' When the gap is wide enough the elbows sit at the horizontal midpoint. For example,
        ' (0,0) to (100,40) gives iDefPlus 50, iXDir 1 and elbows (50,0) and (50,40). When it is
        ' too narrow, the elbows go 50 pixels right of the start if the end is lower, left if it
        ' is higher, and onto the start's X if the Y values are equal. For example, (0,0) to
        ' (20,100) gives (50,0) and (50,100).
        If iDefPlus >= 30 Then
            If v_pntTo.X <> v_pntFr.X Then
                iXDir = CInt((v_pntTo.X - v_pntFr.X) / Math.Abs(v_pntTo.X - v_pntFr.X))
            Else
                iXDir = 0
            End If
        Else
            iDefPlus = 50
            If v_pntTo.Y <> v_pntFr.Y Then
                iXDir = CInt((v_pntTo.Y - v_pntFr.Y) / Math.Abs(v_pntTo.Y - v_pntFr.Y))
            Else
                iXDir = 0
            End If
        End If
        ' Elbow 1 keeps the start's Y and elbow 2 the end's Y, giving a horizontal, a vertical and
        ' another horizontal leg.
        Me.m_pntaArrwPos(1) = v_pntFr
        Me.m_pntaArrwPos(1).X += iDefPlus * iXDir
        Me.m_pntaArrwPos(2) = v_pntTo
        Me.m_pntaArrwPos(2).X = Me.m_pntaArrwPos(1).X

        Me.PointUpdate()
    End Sub

    Public ReadOnly Property StartPnt() As Point
        Get
            Return Me.m_pntaArrwPos(0)
        End Get
    End Property
    Public ReadOnly Property EndPnt() As Point
        Get
            Return Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        End Get
    End Property

    ''' <summary>
    ''' Rect is derived from the points and its setter discards the value. Left, Top and Location
    ''' read that area but write to the base class, so moving a line goes through MoveItemWith or
    ''' PointTrans.
    ''' </summary>
    Public Overrides Property Rect() As Rectangle
        Get
            Return Me.m_rctArea
        End Get
        Set(ByVal Value As Rectangle)

        End Set
    End Property

    Public Overrides Property Left() As Integer
        Get
            Return Me.m_rctArea.Left
        End Get
        Set(ByVal Value As Integer)
            MyBase.Left = Value
        End Set
    End Property
    Public Overrides Property Top() As Integer
        Get
            Return Me.m_rctArea.Top
        End Get
        Set(ByVal Value As Integer)
            MyBase.Top = Value
        End Set
    End Property

    Public Property LinkBlockStart() As CElmBox
        Get
            Return Me.m_oLinkBlockStart
        End Get
        Set(ByVal v_oBlock As CElmBox)
            Me.m_oLinkBlockStart = v_oBlock
        End Set
    End Property

    Public Property LinkBlockEnd() As CElmBox
        Get
            Return Me.m_oLinkBlockEnd
        End Get
        Set(ByVal v_oBlock As CElmBox)
            Me.m_oLinkBlockEnd = v_oBlock
        End Set
    End Property

    Public ReadOnly Property TitleArea() As Rectangle
        Get
            Return Me.m_rctTitleArea
        End Get
    End Property

    Public Overrides Property Location() As Point
        Get
            Return New Point(Me.Left, Me.Top)
        End Get
        Set(ByVal Value As Point)
            MyBase.Location = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the shape with a 30-pixel level line from the current start; for example, start
    ''' (10,20) gives end (40,20). In ThreeLines mode PointUpdate(points) expands these two points
    ''' into four.
    ''' </summary>
    Public Overrides Sub SetDefSize()
        Dim pntTmp() As Point = New Point(1) {}

        pntTmp(0) = Me.m_pntaArrwPos(0)

        pntTmp(1) = pntTmp(0)
        pntTmp(1).X += 30
        pntTmp(1).Y = pntTmp(0).Y

        Me.PointUpdate(pntTmp)
    End Sub

    ''' <summary>
    ''' Takes a snapshot first if none exists. This overload returns the snapshot array itself, so a
    ''' caller's edits alter it; the ByRef overload fills a fresh copy.
    ''' </summary>
    Public Function GetLastPos() As Point()
        If Me.m_pntaLastPos.Length = 0 Then
            SaveCurPos()
        End If

        Return m_pntaLastPos
    End Function
    Public Sub GetLastPos(ByRef r_pntaPos As Point())
        If Me.m_pntaLastPos.Length = 0 Then
            SaveCurPos()
        End If

        ReDim r_pntaPos(Me.m_pntaLastPos.Length - 1)

        For i As Integer = 0 To Me.m_pntaLastPos.Length - 1
            r_pntaPos(i) = Me.m_pntaLastPos(i)
        Next i
    End Sub

    Public Overrides Function HasLastPos() As Boolean
        If Me.m_pntaLastPos.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each linked box is told to drop this arrow at the matching edge before the reference is
    ''' cleared, since the call needs the reference. The base class then clears the rest.
    ''' </summary>
    Public Overrides Sub ClrFullLink(ByVal v_bRaiseEvent As Boolean)
        If Not IsNothing(Me.LinkBlockStart) Then
            'Boxに参加してもらう(Item削除)
            Me.LinkBlockStart.LinkArrowRemove(Me, TField.EArrowLinkEdge.StartOfArrow)
        End If
        Me.LinkBlockStart = Nothing
        If Not IsNothing(Me.LinkBlockEnd) Then
            'Boxに参加してもらう(Item削除)
            Me.LinkBlockEnd.LinkArrowRemove(Me, TField.EArrowLinkEdge.EndOfArrow)
        End If
        Me.LinkBlockEnd = Nothing

        MyBase.ClrFullLink(v_bRaiseEvent)
    End Sub

    Public Overrides Function ChkHit(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
        ' With fewer than two points there is no segment to test.
        If Me.m_pntaArrwPos.Length < 2 Then
            Return False
        End If

        '四角で当たり判定
        Dim rctTmp As Rectangle = Me.Rect
        ' Pads the bounding box by HIT_CHK_WIDTH on both axes so level or vertical lines can still
        ' be hit. CInt rounds the half pixel to even, so area (100,50,40,0) becomes (96,46,47,7),
        ' covering Y 46 to 52.
        rctTmp.Location = New Point(CInt(rctTmp.Left - HIT_CHK_WIDTH / 2), rctTmp.Top)
        rctTmp.Width += HIT_CHK_WIDTH
        rctTmp.Location = New Point(rctTmp.Left, CInt(rctTmp.Top - HIT_CHK_WIDTH / 2))
        rctTmp.Height += HIT_CHK_WIDTH
        If Not rctTmp.Contains(v_iX, v_iY) Then
            Return False           'No Hit
        End If

        '詳細判定
        Select Case Me.m_eCurveMode
            Case ECurveMode.StraightLine
                Return pChkHitForStraightLine(v_iX, v_iY)
            Case ECurveMode.TwoLines
                Return pChkHitForTwoLines(v_iX, v_iY)
            Case ECurveMode.ThreeLines
                Return pChkHitForThreeLines(v_iX, v_iY)
        End Select

        ' Lines, Curve and Bezier reach this line and are tested as a single segment between the
        ' first and last points.
        Return pChkHitForStraightLine(v_iX, v_iY)
    End Function

    ''' <summary>
    ''' Runs two tests against the infinite line through the ends; ChkHit's box check has already
    ''' confined the click to the segment's area. The first test takes the vertical gap between the
    ''' click and the line's Y at that X; the second takes the horizontal gap at that Y. Each falls
    ''' back to a plain coordinate difference when its divisor is zero. For ends (0,0) and (100,50)
    ''' and a click at (40,25), the line's Y is 20 and the gap is 5, so it counts as a hit.
    ''' </summary>
    Private Function pChkHitForStraightLine(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
        Dim pntStart As Point = Me.m_pntaArrwPos(0)
        Dim pntEnd As Point = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        Dim iWidth As Integer = pntEnd.X - pntStart.X
        Dim iHeight As Integer = pntEnd.Y - pntStart.Y
        Dim iDiff As Integer = Integer.MaxValue

        '水平方向の位置を判定
        If iWidth <> 0 Then
            iDiff = CInt((v_iX - pntStart.X) * (iHeight / iWidth) + pntStart.Y) - v_iY
        Else
            iDiff = v_iX - pntStart.X
        End If

        If Math.Abs(iDiff) <= HIT_CHK_WIDTH Then
            Return True
        End If

        '垂直方向の位置を判定
        If iHeight <> 0 Then
            iDiff = CInt((v_iY - pntStart.Y) * (iWidth / iHeight) + pntStart.X) - v_iX
        Else
            iDiff = v_iY - pntStart.Y
        End If

        If Math.Abs(iDiff) <= HIT_CHK_WIDTH Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The elbow follows the same rule as PointUpdate, so the first leg lies on the elbow's Y and
    ''' the second on its X. Inside the padded box already checked by ChkHit, those two full lines
    ''' are exactly the legs. Being strictly closer than HIT_CHK_WIDTH to either therefore counts as
    ''' a hit.
    ''' </summary>
    Private Function pChkHitForTwoLines(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
        Dim pntStart As Point = Me.m_pntaArrwPos(0)
        Dim pntEnd As Point = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)

        '折れ点
        Dim pntCenter As Point = New Point(pntEnd.X, pntStart.Y)
        If pntStart.Y < pntEnd.Y Then
            pntCenter = New Point(pntEnd.X, pntStart.Y)
        Else
            pntCenter = New Point(pntStart.X, pntEnd.Y)
        End If

        '垂直方向の位置を判定
        If Math.Abs(pntCenter.X - v_iX) < HIT_CHK_WIDTH Then
            Return True
        End If

        '水平方向の位置を判定
        If Math.Abs(pntCenter.Y - v_iY) < HIT_CHK_WIDTH Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Tests the two horizontal legs and then the vertical leg against points 0 to 3, so it
    ''' requires the four-point ThreeLines layout.
    ''' </summary>
    Private Function pChkHitForThreeLines(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
        '水平1
        If Me.pChkWidth(Me.m_pntaArrwPos(0).Y, v_iY, HIT_CHK_WIDTH) = True Then
            If Me.pChkPos(v_iX, Me.m_pntaArrwPos(0).X, Me.m_pntaArrwPos(1).X) = True Then
                Return True
            End If
        End If

        '水平2
        If Me.pChkWidth(Me.m_pntaArrwPos(2).Y, v_iY, HIT_CHK_WIDTH) = True Then
            If Me.pChkPos(v_iX, Me.m_pntaArrwPos(2).X, Me.m_pntaArrwPos(3).X) = True Then
                Return True
            End If
        End If

        '垂直
        If Me.pChkWidth(Me.m_pntaArrwPos(1).X, v_iX, HIT_CHK_WIDTH) = True Then
            If Me.pChkPos(v_iY, Me.m_pntaArrwPos(1).Y, Me.m_pntaArrwPos(2).Y) = True Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Copies element by element, so later edits to the points leave the snapshot intact.
    ''' </summary>
    Public Overrides Sub SaveCurPos()
        MyBase.SaveCurPos()
        Me.m_pntaLastPos = New Point(Me.m_pntaArrwPos.Length - 1) {}
        For i As Integer = 0 To Me.m_pntaArrwPos.Length - 1
            Me.m_pntaLastPos(i) = Me.m_pntaArrwPos(i)
        Next i
    End Sub

    ''' <summary>
    ''' Shifts every point, which also rebuilds the path and area, before the base class moves its
    ''' own state.
    ''' </summary>
    Public Overrides Sub MoveItemWith(ByVal v_pntDiff As Point)
        Me.PointTrans(v_pntDiff.X, v_pntDiff.Y)
        MyBase.MoveItemWith(v_pntDiff)
    End Sub

    Public Overrides Sub MoveItemWithOwn(ByVal v_pntDiff As Point)
        '自分起因の Me.Location 移動
        Me.MoveItemWith(v_pntDiff)
    End Sub

    ''' <summary>
    ''' The handle's KeyIdx is a point index set in GetResizePoints: 0, 1 or the last. It goes to
    ''' the index overload together with the panel's resize mode.
    ''' </summary>
    Friend Overrides Sub ResizeItem(ByVal v_pntMousePos As Point, ByVal v_oResizePnt As ResizePnt, ByVal v_oResizeCtrl As CResizeLib)
        Me.EdgeMoveWithCorrect(v_pntMousePos, v_oResizePnt.KeyIdx, m_oMgr.PanelBase.ItemResizeMode)
    End Sub

    Public Overrides Sub UpdateCurSor(ByVal v_oResizePnt As ResizePnt)
        ' Every handle gets the same cursor.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.SizeNESW
    End Sub

    ''' <summary>
    ''' Main entry for replacing the points. StraightLine and TwoLines keep only the first and last
    ''' input points. Other modes copy the whole list into a new array, so passing m_pntaArrwPos
    ''' itself, as PointTrans does, works.
    ''' </summary>
    Public Sub PointUpdate(ByVal v_pntaPoints() As Point)
        CBlkchrtLog.Dmp("PointUpdate IN" + System.Environment.StackTrace)
        Select Case Me.m_eCurveMode
            Case ECurveMode.StraightLine, ECurveMode.TwoLines
                Me.m_pntaArrwPos = New Point(1) {}
                Me.m_pntaArrwPos(0) = v_pntaPoints(0)
                Me.m_pntaArrwPos(1) = v_pntaPoints(v_pntaPoints.Length - 1)
            Case Else
                Dim iMax As Integer = v_pntaPoints.Length - 1
                Me.m_pntaArrwPos = New Point(iMax) {}
                For i As Integer = 0 To v_pntaPoints.Length - 1
                    Me.m_pntaArrwPos(i) = v_pntaPoints(i)
                Next i
        End Select
        ' In ThreeLines mode a list that is not exactly four points is rebuilt through the
        ' CurveMode setter, which calls ChangePntToThreeLines and from there PointUpdate(). A
        ' one-point list gets neither, so the old path stays.
        If m_eCurveMode = ECurveMode.ThreeLines And Me.m_pntaArrwPos.Length <> 4 Then
            Me.CurveMode = ECurveMode.ThreeLines
        Else
            Me.PointUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the path from the current points without reshaping them, then rebuilds the draw
    ''' path and the area. Code that edits the array in place, such as EdgeMove, calls this overload
    ''' directly.
    ''' </summary>
    Public Sub PointUpdate()
        Me.m_grphPath.Reset()
        With Me.m_grphPath
            Select Case Me.m_eCurveMode
                Case ECurveMode.StraightLine
                    .AddLine(Me.m_pntaArrwPos(0), Me.m_pntaArrwPos(1))
                Case ECurveMode.Curve
                    .AddCurve(Me.m_pntaArrwPos)
                Case ECurveMode.Bezier
                    .AddBeziers(Me.m_pntaArrwPos)
                Case ECurveMode.Lines, ECurveMode.ThreeLines
                    .AddLines(Me.m_pntaArrwPos)
                Case ECurveMode.TwoLines
                    ' The leg from a start above the end runs horizontal first; otherwise it runs
                    ' vertical first. For example, (0,0) to (100,50) bends at (100,0), and (0,50)
                    ' to (100,0) bends at (0,0).
                    Dim pnta(2) As Point
                    pnta(0) = Me.m_pntaArrwPos(0)
                    pnta(2) = Me.m_pntaArrwPos(1)
                    If pnta(0).Y < pnta(2).Y Then
                        pnta(1) = New Point(pnta(2).X, pnta(0).Y)
                    Else
                        pnta(1) = New Point(pnta(0).X, pnta(2).Y)
                    End If
                    .AddLines(pnta)
            End Select
        End With
        Me.pUpdateDrawPath()
        pAreaUpdate()
    End Sub

    Private Sub pUpdateDrawPath()
        ' Maps each point through pCalcModPos and builds a separate path with the same point
        ' types, so m_grphPath keeps the unmapped coordinates.
        Dim patdatData As Drawing2D.PathData = Me.m_grphPath.PathData
        With patdatData
            For i As Integer = 0 To .Points.Length - 1
                .Points(i) = Me.pCalcModPos(.Points(i))
            Next i
        End With
        Me.m_pathDrawPath = New Drawing2D.GraphicsPath(patdatData.Points, patdatData.Types)
    End Sub

    Public Sub EdgeMoveWithFr(ByVal v_pntWith As Point)
        '現在位置からの差分
        EdgeMoveWith(v_pntWith, CElmLine.EArrowEdge.StartOfArrow)
    End Sub

    Public Sub EdgeMoveWithTo(ByVal v_pntWith As Point)
        '現在位置からの差分
        EdgeMoveWith(v_pntWith, CElmLine.EArrowEdge.EndOfArrow)
    End Sub

    ''' <summary>
    ''' The argument is an offset, not a position: end (100,50) with offset (5,-5) moves to
    ''' (105,45).
    ''' </summary>
    Public Sub EdgeMoveWith(ByVal v_pntWith As Point, ByVal v_eEdge As CElmLine.EArrowEdge)
        Dim pntOld As Point
        Dim pntBase As Point
        If v_eEdge = CElmLine.EArrowEdge.StartOfArrow Then
            pntBase = Me.StartPnt
            pntOld = New Point(pntBase.X + v_pntWith.X, pntBase.Y + v_pntWith.Y)
        Else
            pntBase = Me.EndPnt
            pntOld = New Point(pntBase.X + v_pntWith.X, pntBase.Y + v_pntWith.Y)
        End If

        Me.EdgeMove(pntOld, v_eEdge)
    End Sub

    Public Sub EdgeMoveFr(ByVal v_pntNewEdge As Point)
        Me.EdgeMove(v_pntNewEdge, CElmLine.EArrowEdge.StartOfArrow)
    End Sub

    Public Sub EdgeMoveTo(ByVal v_pntNewEdge As Point)
        Me.EdgeMove(v_pntNewEdge, CElmLine.EArrowEdge.EndOfArrow)
    End Sub

    Friend Sub EdgeMoveWithCorrect(ByVal v_pntNewEdge As Point, ByVal v_eEdge As CElmLine.EArrowEdge, ByVal v_eResizeMode As TFieldSub.EItemResizeMode)
        ' Turns the edge into point index 0 or the last index for the overload below.
        Dim iPntIdx As Integer = 0
        If v_eEdge = CElmLine.EArrowEdge.EndOfArrow Then
            iPntIdx = Me.m_pntaArrwPos.Length - 1
        End If
        Me.EdgeMoveWithCorrect(v_pntNewEdge, iPntIdx, v_eResizeMode)
    End Sub
    Friend Sub EdgeMoveWithCorrect(ByVal v_pntNewEdge As Point, ByVal v_iPntIdx As Integer, ByVal v_eResizeMode As TFieldSub.EItemResizeMode)
        ' For the two ends only, the resize mode locks one axis to its old value. Then any
        ' coordinate within POS_MARGIN of the reference point snaps to it. The reference is the
        ' opposite end for an end handle and the start for a middle handle. For example, with the
        ' start at (0,0) and the end dragged to (95,6), Y snaps to 0 and the line becomes level.
        Dim pntTmp As New Point(v_pntNewEdge.X, v_pntNewEdge.Y)
        Dim pntOld As Point
        Dim pntAnother As Point
        Dim iPntEndIdx As Integer = Me.m_pntaArrwPos.Length - 1
        If v_iPntIdx = 0 Then
            pntAnother = Me.m_pntaArrwPos(iPntEndIdx)
            pntOld = Me.m_pntaArrwPos(0)
        ElseIf v_iPntIdx = iPntEndIdx Then
            pntAnother = Me.m_pntaArrwPos(0)
            pntOld = Me.m_pntaArrwPos(iPntEndIdx)
        Else
            pntAnother = Me.m_pntaArrwPos(0)
            pntOld = Me.m_pntaArrwPos(v_iPntIdx)
        End If

        If v_iPntIdx = 0 Or v_iPntIdx = iPntEndIdx Then
            Select Case v_eResizeMode
                Case TFieldSub.EItemResizeMode.VERTICAL_ONLY
                    pntTmp.X = pntOld.X
                Case TFieldSub.EItemResizeMode.HORIZONTAL_ONLY
                    pntTmp.Y = pntOld.Y
            End Select
        End If

        If Math.Abs(pntTmp.X - pntAnother.X) < POS_MARGIN Then
            pntTmp.X = pntAnother.X
        End If

        If Math.Abs(pntTmp.Y - pntAnother.Y) < POS_MARGIN Then
            pntTmp.Y = pntAnother.Y
        End If

        Me.EdgeMove(v_iPntIdx, pntTmp)
    End Sub

    Public Sub EdgeMove(ByVal v_pntNewEdge As Point, ByVal v_eEdge As CElmLine.EArrowEdge)
        If v_eEdge = CElmLine.EArrowEdge.StartOfArrow Then
            Me.EdgeMove(0, v_pntNewEdge)
        Else
            Me.EdgeMove(Me.m_pntaArrwPos.Length - 1, v_pntNewEdge)
        End If
    End Sub

    ''' <summary>
    ''' Writes the new position into the array in place. For a middle index in ThreeLines mode only
    ''' the X of both elbows moves, which keeps the vertical leg vertical.
    ''' </summary>
    Public Sub EdgeMove(ByVal v_iPntIdx As Integer, ByVal v_pntNewPos As Point)
        Dim pntOld As Point
        Dim pntAnother As Point
        Dim iPntEndIdx As Integer = Me.m_pntaArrwPos.Length - 1
        If v_iPntIdx = 0 Then
            pntAnother = Me.m_pntaArrwPos(iPntEndIdx)
            pntOld = Me.m_pntaArrwPos(0)
            Me.m_pntaArrwPos(0) = v_pntNewPos
        ElseIf v_iPntIdx = iPntEndIdx Then
            pntAnother = Me.m_pntaArrwPos(0)
            pntOld = Me.m_pntaArrwPos(iPntEndIdx)
            Me.m_pntaArrwPos(iPntEndIdx) = v_pntNewPos
        Else
            pntAnother = Me.m_pntaArrwPos(0)
            pntOld = Me.m_pntaArrwPos(v_iPntIdx)
            If Me.CurveMode = ECurveMode.ThreeLines Then
                Me.m_pntaArrwPos(1).X = v_pntNewPos.X
                Me.m_pntaArrwPos(2).X = v_pntNewPos.X
            Else
                Me.m_pntaArrwPos(v_iPntIdx) = v_pntNewPos
            End If
        End If

        ' After any ThreeLines move the elbows are re-levelled with the ends, so the first and
        ' last legs stay horizontal.
        If Me.CurveMode = ECurveMode.ThreeLines Then
            Me.m_pntaArrwPos(1).Y = Me.m_pntaArrwPos(0).Y
            Me.m_pntaArrwPos(2).Y = Me.m_pntaArrwPos(3).Y
        End If

        Me.PointUpdate()

        ' After the path is rebuilt, each related item gets the moved point's old and new
        ' positions plus the reference point. The collection is indexed from 1, and every item
        ' must be a CElmBox or CType throws.
        With Me.RelItems
            Dim iCnt As Integer = .Count
            For i As Integer = 1 To iCnt
                CType(.Item(i), CElmBox).MoveByPointTrans(pntOld, v_pntNewPos, pntAnother)
            Next i
        End With
    End Sub

    Public Function EdgePos(ByVal v_eEdge As CElmLine.EArrowEdge) As Point
        If v_eEdge = CElmLine.EArrowEdge.StartOfArrow Then
            Return Me.m_pntaArrwPos(0)
        Else
            Return Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        End If
    End Function

    Public Function CalcTitlePos() As Point
        Return Me.pCalcDefTitlePos()
    End Function

    ''' <summary>
    ''' Reads both ends before moving either, so the end side aims from the start's earlier
    ''' position. Returns False only when both ends link the same box, and True otherwise, even with
    ''' no links.
    ''' </summary>
    Public Function CorrectLinkPos() As Boolean
        'LinkBlockStart=LinkBlockEndの場合は補正しない
        If Not IsNothing(Me.LinkBlockStart) And Not IsNothing(Me.LinkBlockEnd) Then
            If Me.LinkBlockStart.Equals(Me.LinkBlockEnd) Then
                Return False
            End If
        End If

        Dim pntFr As Point = Me.EdgePos(CElmLine.EArrowEdge.StartOfArrow)
        Dim pntTo As Point = Me.EdgePos(CElmLine.EArrowEdge.EndOfArrow)
        If Not IsNothing(Me.m_oLinkBlockStart) Then
            Dim pntAnother As Point = pntTo
            ' Clips the start along its first leg. For TwoLines it aims at the elbow, using the
            ' same rule as PointUpdate. For ThreeLines it aims at elbow 1, or at elbow 2 when the
            ' start already shares elbow 1's X.
            Select Case Me.CurveMode
                Case ECurveMode.TwoLines
                    If pntFr.Y < pntTo.Y Then
                        pntAnother.Y = pntFr.Y
                    Else
                        pntAnother.X = pntFr.X
                    End If
                Case ECurveMode.ThreeLines
                    If pntFr.X <> Me.m_pntaArrwPos(1).X Then
                        pntAnother = Me.m_pntaArrwPos(1)
                    Else
                        pntAnother = Me.m_pntaArrwPos(2)
                    End If
            End Select
            Dim pntStartNew As Point = Me.pCalcEdgePos(pntFr, Me.m_oLinkBlockStart.Rect, pntAnother)
            Me.EdgeMove(pntStartNew, CElmLine.EArrowEdge.StartOfArrow)
        End If

        If Not IsNothing(Me.m_oLinkBlockEnd) Then
            ' Mirrors the start side. For TwoLines it aims at the elbow; for ThreeLines it aims at
            ' elbow 2, or at elbow 1 when the end already shares elbow 2's X.
            Dim pntAnother As Point = pntFr
            Select Case Me.CurveMode
                Case ECurveMode.TwoLines
                    If pntFr.Y < pntTo.Y Then
                        pntAnother.X = pntTo.X
                    Else
                        pntAnother.Y = pntTo.Y
                    End If
                Case ECurveMode.ThreeLines
                    If pntTo.X <> Me.m_pntaArrwPos(2).X Then
                        pntAnother = Me.m_pntaArrwPos(2)
                    Else
                        pntAnother = Me.m_pntaArrwPos(1)
                    End If
            End Select
            Dim pntEndNew As Point = Me.pCalcEdgePos(pntTo, Me.m_oLinkBlockEnd.Rect, pntAnother)
            Me.EdgeMove(pntEndNew, CElmLine.EArrowEdge.EndOfArrow)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Finds where the segment from v_pntPos toward v_pntAnotherPos crosses the box border. For
    ''' example, with start (50,50) inside box (0,0,100,100) and aim (300,150), Dir is SE. The left
    ''' edge X 0 lies outside 50..300, but the right edge X 100 lies inside. The crossing Y is 50 +
    ''' 100·50/250 = 70, which is within the box, so the result is (99,70).
    ''' </summary>
    Private Function pCalcEdgePos(ByVal v_pntPos As Point, ByVal v_rctArea As Rectangle, ByVal v_pntAnotherPos As Point) As Point
        Dim pntTL As New Point(Math.Min(v_pntPos.X, v_pntAnotherPos.X), Math.Min(v_pntPos.Y, v_pntAnotherPos.Y))
        Dim pntBR As New Point(Math.Max(v_pntPos.X, v_pntAnotherPos.X), Math.Max(v_pntPos.Y, v_pntAnotherPos.Y))
        Dim rctLine As Rectangle = Rectangle.FromLTRB(pntTL.X, pntTL.Y, pntBR.X, pntBR.Y)
        Dim pntDef As Point = v_pntPos
        Dim iDefPlus As Integer = 1

        ' Left and then right are tried unless the whole line is vertical; then top and bottom,
        ' unless it is level. The first crossing that lands on the box's edge wins and is moved
        ' one pixel inside. With no crossing, the position comes back unchanged. The diagonal used
        ' follows Me.Dir, the direction of the whole line.
        If Me.Dir <> EDir.N And Me.Dir <> EDir.S Then
            If v_rctArea.Left >= pntTL.X And v_rctArea.Left <= pntBR.X Then
                Dim iY As Integer = Me.pCalcCrossPosVLine(v_rctArea.Left, rctLine)
                If iY >= v_rctArea.Top And iY <= v_rctArea.Bottom Then
                    Return New Point(v_rctArea.Left + iDefPlus, iY)
                End If
            End If
            If v_rctArea.Right >= pntTL.X And v_rctArea.Right <= pntBR.X Then
                Dim iY As Integer = Me.pCalcCrossPosVLine(v_rctArea.Right, rctLine)
                If iY >= v_rctArea.Top And iY <= v_rctArea.Bottom Then
                    Return New Point(v_rctArea.Right - iDefPlus, iY)
                End If
            End If
        End If

        If Me.Dir <> EDir.E And Me.Dir <> EDir.W Then
            If v_rctArea.Top >= pntTL.Y And v_rctArea.Top <= pntBR.Y Then
                Dim iX As Integer = Me.pCalcCrossPosHLine(v_rctArea.Top, rctLine)
                If iX >= v_rctArea.Left And iX <= v_rctArea.Right Then
                    Return New Point(iX, v_rctArea.Top + iDefPlus)
                End If
            End If
            If v_rctArea.Bottom >= pntTL.Y And v_rctArea.Bottom <= pntBR.Y Then
                Dim iX As Integer = Me.pCalcCrossPosHLine(v_rctArea.Bottom, rctLine)
                If iX >= v_rctArea.Left And iX <= v_rctArea.Right Then
                    Return New Point(iX, v_rctArea.Bottom - iDefPlus)
                End If
            End If
        End If

        Return pntDef
    End Function

    'dir E, W固定
    Private Function pCalcCrossPosVLine(ByVal v_iX As Integer, ByVal v_rctArea As Rectangle) As Integer
        ' Interpolates along the rectangle's diagonal: down from the top for SE and NW, up from
        ' the bottom for NE and SW, whose lines rise to the right. For a rectangle at left 50, top
        ' 0, 200 by 100, X 100 and NE, the offset is 100·50/200 = 25, giving Y 75. A zero-width
        ' rectangle returns 0, which the caller still range-checks.
        If v_rctArea.Width = 0 Then
            Return 0
        End If
        Dim iYDiff As Integer = CInt(v_rctArea.Height() * ((v_iX - v_rctArea.Left) / v_rctArea.Width))
        If Me.Dir = EDir.NE Or Me.Dir = EDir.SW Then
            iYDiff = v_rctArea.Bottom - iYDiff
        Else
            iYDiff += v_rctArea.Top
        End If
        Return iYDiff
    End Function

    'dir N, S固定
    Private Function pCalcCrossPosHLine(ByVal v_iY As Integer, ByVal v_rctArea As Rectangle) As Integer
        ' Same interpolation along X for a given Y. For a rectangle at left 0, top 0, 100 by 200,
        ' Y 50 and SE, the offset is 100·50/200 = 25, giving X 25.
        If v_rctArea.Height = 0 Then
            Return 0
        End If
        Dim iXDiff As Integer = CInt(v_rctArea.Width() * ((v_iY - v_rctArea.Top) / v_rctArea.Height))
        If Me.Dir = EDir.NE Or Me.Dir = EDir.SW Then
            iXDiff = v_rctArea.Right - iXDiff
        Else
            iXDiff += v_rctArea.Left
        End If
        Return iXDiff
    End Function

    Protected Overrides Sub pDrawBackGround(ByVal g As System.Drawing.Graphics)
        MyBase.pDrawBackGround(g)

        ' Rebuilds the draw path on every paint. The shadow shifts the points by (3,2) through
        ' PointTrans, which rebuilds the paths, and draws with 1-pixel light gray pens that have
        ' default caps and dashes. It then shifts back. The shadow comes first, so the line is
        ' painted over it.
        Me.pUpdateDrawPath()
        If Me.m_bHasShadow = True Then
            Dim iRightPlus As Integer = 3
            Dim iDownPlus As Integer = 2
            Me.PointTrans(iRightPlus, iDownPlus)
            Using penShadow As New Pen(Color.LightGray), penShadowFrame As New Pen(Color.LightGray)
                Me.pPutArrow(g, penShadow, penShadowFrame, Me.m_pathDrawPath)
            End Using
            Me.PointTrans(-1 * iRightPlus, -1 * iDownPlus)
        End If
        Me.pPutArrow(g, Me.m_penDrawPen, Me.m_penDrawFramePen, Me.m_pathDrawPath)
    End Sub

    Protected Overrides Sub pDrawForeGround(ByVal g As System.Drawing.Graphics)
        MyBase.pDrawForeGround(g)

        ' The title is laid out and drawn only when there is text.
        If Me.Txt.Length <> 0 Then
            Me.pPutTitle(g)
        End If
    End Sub

    Private Sub pPutArrow(ByVal g As System.Drawing.Graphics, ByVal v_oPen As System.Drawing.Pen, ByVal v_oFramePen As System.Drawing.Pen, ByVal v_oDrawPath As System.Drawing.Drawing2D.GraphicsPath)
        ' The fill pen draws unless NoBg is set; the frame pen's edge bands then draw over it
        ' unless NoFrame is set.
        If Not Me.NoBg Then
            g.DrawPath(v_oPen, v_oDrawPath)
        End If
        If Not Me.NoFrame Then
            g.DrawPath(v_oFramePen, v_oDrawPath)
        End If
    End Sub

    Private Sub pPutTitle(ByVal g As System.Drawing.Graphics)
        ' Stores the area so TitleArea reports where the text was last drawn; it stays empty until
        ' a title has been painted.
        Me.m_rctTitleArea = Me.pCalcTitleArea(g)
        Me.pDrawTitle(g, Me.m_rctTitleArea)
    End Sub

    ''' <summary>
    ''' Places the point 2/5 along the line when it runs down-right or up-left, and 3/5 along
    ''' otherwise, including level or vertical lines. For example, (0,0) to (100,50) gives (40,20),
    ''' and (0,50) to (100,0) gives (60,20).
    ''' </summary>
    Private Function pCalcDefTitlePos() As Point
        Dim pntFr As PointF = Me.m_pntaArrwPos(0)
        Dim pntTo As PointF = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        Dim iX As Integer
        Dim iY As Integer

        If (pntTo.Y - pntFr.Y > 0 And pntTo.X - pntFr.X > 0) _
        Or (pntTo.Y - pntFr.Y < 0 And pntTo.X - pntFr.X < 0) Then
            iX = CInt((pntFr.X + (pntTo.X - pntFr.X) * 2 / 5))
            iY = CInt((pntFr.Y + (pntTo.Y - pntFr.Y) * 2 / 5))
        Else
            iX = CInt((pntFr.X + (pntTo.X - pntFr.X) * 3 / 5))
            iY = CInt((pntFr.Y + (pntTo.Y - pntFr.Y) * 3 / 5))
        End If

        Return New Point(iX, iY)
    End Function

    ''' <summary>
    ''' Offsets the title's top-left from the default point by the line's quadrant, with a 20-pixel
    ''' sideways nudge. For example, (0,0) to (100,100) with a 60 by 20 title has default point
    ''' (40,40). The title moves up 20 to (40,20), then left 20 to (20,20).
    ''' </summary>
    Private Function pCalcModTitlePos(ByVal v_szSize As Size) As Point
        Dim pntDest As Point = Me.pCalcDefTitlePos
        Dim pntFr As PointF = Me.m_pntaArrwPos(0)
        Dim pntTo As PointF = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        Dim iX As Integer = pntDest.X
        Dim iY As Integer = pntDest.Y
        If (pntTo.X - pntFr.X) > 0 Then
            If (pntTo.Y - pntFr.Y) > 0 Then
                iY -= v_szSize.Height
            Else
                iX -= v_szSize.Width
                iY -= v_szSize.Height
            End If
        Else
            If Not (pntTo.Y - pntFr.Y > 0) Then
                iX -= v_szSize.Width
            End If
            iY += 5
        End If

        If Not ((pntTo.Y - pntFr.Y > 0) And (pntTo.X - pntFr.X < 0)) Then
            If (pntTo.Y - pntFr.Y > 0) And (pntTo.X - pntFr.X > 0) Then
                iX -= 20
            Else
                iX += 20
            End If
        End If

        ' For nearly level lines, with less than 50 pixels of rise, X is replaced by 10 right of
        ' the leftmost end; (0,0) to (200,30) puts the title at X 10.
        If Math.Abs(pntTo.Y - pntFr.Y) < 50 Then
            iX = CInt(Math.Min(pntFr.X, pntTo.X) + 10)
        End If

        Return New Point(iX, iY)
    End Function

    ''' <summary>
    ''' Measures the text at a layout width of 150, or the line's width if that is larger. If the
    ''' measured width equals the layout width exactly, the box becomes 4/5 of that width and 2/7 of
    ''' the height. Otherwise it takes the measured width and 2/3 of the height, so 80 by 30 becomes
    ''' 80 by 20. The height is capped at 100, and zero sizes become POS_MARGIN.
    ''' </summary>
    Private Function pCalcTitleArea(ByVal g As Graphics) As Rectangle
        Dim rctTmp As New Rectangle
        If Me.Rect.Width > 150 Then
            rctTmp.Width = Me.Rect.Width
        Else
            rctTmp.Width = 150
        End If
        Dim szTmp As SizeF = Me.pCalcStringSize(g, Me.Txt, rctTmp.Width, Me.ViewFont)
        If rctTmp.Width = szTmp.Width Then
            rctTmp.Width = CInt(szTmp.Width * 4 / 5)
            rctTmp.Height = CInt(szTmp.Height * 2 / 7)
        Else
            rctTmp.Width = CInt(szTmp.Width)
            rctTmp.Height = CInt(szTmp.Height * 2 / 3)
        End If
        If rctTmp.Height > 100 Then
            rctTmp.Height = 100
        End If
        If rctTmp.Width = 0 Then
            rctTmp.Width = POS_MARGIN
        End If
        If rctTmp.Height = 0 Then
            rctTmp.Height = POS_MARGIN
        End If
        rctTmp.Location = Me.pCalcModTitlePos(rctTmp.Size)
        Return rctTmp
    End Function

    ''' <summary>
    ''' Only the stored points count, and the TwoLines elbow always falls on a corner of this box.
    ''' For example, points (10,40), (50,40) and (50,90) give the rectangle (10,40,40,50).
    ''' </summary>
    Private Sub pAreaUpdate()
        '水平方向範囲
        Dim iLeftMin As Integer = Integer.MaxValue
        Dim iRightMax As Integer = Integer.MinValue
        For i As Integer = 0 To Me.m_pntaArrwPos.Length - 1
            Dim pnt As Point = Me.m_pntaArrwPos(i)
            If pnt.X < iLeftMin Then
                iLeftMin = pnt.X
            End If
            If pnt.X > iRightMax Then
                iRightMax = pnt.X
            End If
        Next i

        '垂直方向範囲
        Dim iTopMin As Integer = Integer.MaxValue
        Dim iBottomMax As Integer = Integer.MinValue
        For i As Integer = 0 To Me.m_pntaArrwPos.Length - 1
            Dim pnt As Point = Me.m_pntaArrwPos(i)
            If pnt.Y < iTopMin Then
                iTopMin = pnt.Y
            End If
            If pnt.Y > iBottomMax Then
                iBottomMax = pnt.Y
            End If
        Next i
        Me.m_rctArea = New Rectangle(iLeftMin, iTopMin, iRightMax - iLeftMin, iBottomMax - iTopMin)
    End Sub

    ''' <summary>
    ''' Returns the live array, so edits through it skip PointUpdate; the ByRef overload gives a
    ''' copy.
    ''' </summary>
    Public Function GetPos() As Point()
        Return Me.m_pntaArrwPos
    End Function
    Public Sub GetPos(ByRef r_pntaPos As Point())
        ReDim r_pntaPos(Me.m_pntaArrwPos.Length - 1)
        For i As Integer = 0 To Me.m_pntaArrwPos.Length - 1
            r_pntaPos(i) = Me.m_pntaArrwPos(i)
        Next i
    End Sub

    ''' <summary>
    ''' Shifts every point in place, then reapplies them through PointUpdate(points), which rebuilds
    ''' the path and area. Related items are not moved.
    ''' </summary>
    Public Sub PointTrans(ByVal v_iX As Integer, ByVal v_iY As Integer)
        For i As Integer = 0 To Me.m_pntaArrwPos.Length - 1
            Me.m_pntaArrwPos(i).X += v_iX
            Me.m_pntaArrwPos(i).Y += v_iY
        Next i

        Me.PointUpdate(Me.m_pntaArrwPos)
    End Sub

    ''' <summary>
    ''' Closed chevron through (0.4,-1), the notch (0,-0.7) and (-0.4,-1), with repeated origin
    ''' points. Scaled by the pen width, a width-3 pen puts the outer corners 1.2 to each side of
    ''' the line.
    ''' </summary>
    Private Function pMakeArrowCap() As System.Drawing.PointF()
        Dim pnta() As PointF = New PointF() {New PointF(0.0F, 0.0F), New PointF(0.0F, 0.0F), New PointF(0.4F, -1.0F), New PointF(0.0F, -0.7F), New PointF(-0.4F, -1.0F), New PointF(0.0F, 0.0F), New PointF(0.0F, 0.0F), New PointF(0.0F, 0.0F)}
        Return pnta
    End Function

    ''' <summary>
    ''' Adds handles at the start (index 0) and the end (the last index). In ThreeLines mode it also
    ''' adds a middle handle on the vertical leg, halfway between the elbows, with index 1; elbows
    ''' (50,0) and (50,40) give (50,20). These indices come back as KeyIdx in ResizeItem.
    ''' </summary>
    Friend Overrides Sub GetResizePoints(ByVal v_colPntF As Collection)
        Dim pntaFr As PointF = Me.m_pntaArrwPos(0)
        Dim pntaTo As PointF = Me.m_pntaArrwPos(Me.m_pntaArrwPos.Length - 1)
        Dim oResizePnt As ResizePnt = New ResizePnt(Me, pntaFr, 0)
        v_colPntF.Add(oResizePnt)
        If CurveMode = ECurveMode.ThreeLines Then
            Dim pntaMid As PointF = Me.m_pntaArrwPos(1)
            pntaMid.Y = CSng((Me.m_pntaArrwPos(1).Y + Me.m_pntaArrwPos(2).Y) / 2)
            oResizePnt = New ResizePnt(Me, pntaMid, 1)
            v_colPntF.Add(oResizePnt)
        End If
        oResizePnt = New ResizePnt(Me, pntaTo, Me.m_pntaArrwPos.Length - 1)
        v_colPntF.Add(oResizePnt)
    End Sub
End Class
