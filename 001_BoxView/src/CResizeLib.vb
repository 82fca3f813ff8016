' Works out how a rectangle changes when one of eight handles is dragged, then maps points from
' the old rectangle into the new one. MakeResizePoints places the handles around an item,
' numbering each with its EResizePntPos value. MakeInfo and UpdateCurSor read that number back as
' KeyIdx. MakeInfo must run before NewRect or CalcNewPos, since it stores the old and new
' rectangles, the offset between their origins and their scale.
Option Explicit On
Option Strict On


Class CResizeLib
    Friend Enum EResizePntPos
        Top
        TopL
        TopR
        L
        R
        Btm
        BtmL
        BtmR
    End Enum

    Dim m_rctOldArea As Rectangle
    Dim m_rctNewArea As Rectangle
    Dim m_oReizePnt As CElm.ResizePnt
    Dim m_eResizeMode As TFieldSub.EItemResizeMode = TFieldSub.EItemResizeMode.ANY
    Dim m_pntDiff As Point
    ''' <summary>
    ''' Old size divided by new size on each axis; set by MakeInfo and divided out in CalcNewPos.
    ''' </summary>
    Dim m_pntSacle As PointF

    Friend Sub SetResizeMode(ByVal v_eMode As TFieldSub.EItemResizeMode)
        m_eResizeMode = v_eMode
    End Sub

    ''' <summary>
    ''' Uses the mode stored by SetResizeMode, which is ANY unless changed.
    ''' </summary>
    Friend Sub MakeInfo(ByVal v_rctArea As Rectangle _
        , ByVal v_oResizePnt As CElm.ResizePnt, ByVal v_pntMousePos As Point)
        MakeInfo(v_rctArea, v_oResizePnt, v_pntMousePos, m_eResizeMode)
    End Sub

    Friend Sub MakeInfo(ByVal v_rctArea As Rectangle _
        , ByVal v_oResizePnt As CElm.ResizePnt, ByVal v_pntMousePos As Point _
        , ByVal v_eMode As TFieldSub.EItemResizeMode)

        m_rctOldArea = v_rctArea
        m_oReizePnt = v_oResizePnt
        ' A dragged dimension must end up larger than this many pixels; otherwise that axis keeps
        ' its old size.
        Dim delt As Integer = 10
        m_rctNewArea = v_rctArea
        ' Four separate Select blocks, one per edge, so a corner handle such as BtmR changes both
        ' height and width, while an edge handle changes only one. Bottom and right drags keep the
        ' origin; top and left drags move it to the mouse and keep the opposite edge fixed.
        Select Case CType(v_oResizePnt.KeyIdx, EResizePntPos)
            Case EResizePntPos.Btm, EResizePntPos.BtmL _
             , EResizePntPos.BtmR
                If v_eMode = TFieldSub.EItemResizeMode.HORIZONTAL_ONLY Then Exit Select
                Dim i_n As Integer = v_pntMousePos.Y - m_rctOldArea.Top
                If i_n <= delt Then Exit Select
                m_rctNewArea.Height = i_n
        End Select
        Select Case CType(v_oResizePnt.KeyIdx, EResizePntPos)
            Case EResizePntPos.Top, EResizePntPos.TopL _
             , EResizePntPos.TopR
                If v_eMode = TFieldSub.EItemResizeMode.HORIZONTAL_ONLY Then Exit Select
                Dim i_n As Integer = m_rctOldArea.Bottom - v_pntMousePos.Y
                If i_n <= delt Then Exit Select
                m_rctNewArea.Height = i_n
                m_rctNewArea.Y = v_pntMousePos.Y
        End Select
        Select Case CType(v_oResizePnt.KeyIdx, EResizePntPos)
            Case EResizePntPos.TopL, EResizePntPos.L, EResizePntPos.BtmL
                If v_eMode = TFieldSub.EItemResizeMode.VERTICAL_ONLY Then Exit Select
                Dim i_n As Integer = m_rctOldArea.Right - v_pntMousePos.X
                If i_n <= delt Then Exit Select
                m_rctNewArea.Width = i_n
                m_rctNewArea.X = v_pntMousePos.X
        End Select
        Select Case CType(v_oResizePnt.KeyIdx, EResizePntPos)
            Case EResizePntPos.TopR, EResizePntPos.R, EResizePntPos.BtmR
                If v_eMode = TFieldSub.EItemResizeMode.VERTICAL_ONLY Then Exit Select
                Dim i_n As Integer = v_pntMousePos.X - m_rctOldArea.Left
                If i_n <= delt Then Exit Select
                m_rctNewArea.Width = i_n
        End Select
        ' Example: old (100, 100, 200, 100) dragged by BtmR to (250, 180) gives new (100, 100,
        ' 150, 80), offset (0, 0) and scale (1.333, 1.25).
        m_pntDiff.X = m_rctNewArea.X - m_rctOldArea.X
        m_pntDiff.Y = m_rctNewArea.Y - m_rctOldArea.Y
        m_pntSacle.X = CSng(m_rctOldArea.Width / m_rctNewArea.Width)
        m_pntSacle.Y = CSng(m_rctOldArea.Height / m_rctNewArea.Height)
    End Sub

    ''' <summary>
    ''' Only meaningful after MakeInfo, which builds this rectangle.
    ''' </summary>
    Friend Function NewRect() As Rectangle
        Return m_rctNewArea
    End Function

    ''' <summary>
    ''' Keeps a point's relative place: its offset from the old top-left is divided by the scale and
    ''' added to the new top-left. With the example above, (200, 150) maps to (175, 140).
    ''' </summary>
    Friend Function CalcNewPos(ByVal v_pntOldPos As Point) As Point
        Dim pnt As Point
        pnt.X = CInt((v_pntOldPos.X - m_rctOldArea.Left) / _
          m_pntSacle.X + m_rctOldArea.Left + m_pntDiff.X)
        pnt.Y = CInt((v_pntOldPos.Y - m_rctOldArea.Top) / _
          m_pntSacle.Y + m_rctOldArea.Top + m_pntDiff.Y)
        Return pnt
    End Function

    ''' <summary>
    ''' Adds the four corners, then the four edge midpoints. Each number passed is the EResizePntPos
    ''' value for that position, e.g. 1 = TopL at the top-left corner and 4 = R at the right
    ''' midpoint.
    ''' </summary>
    Friend Sub MakeResizePoints(ByVal v_oItem As CElm _
      , ByVal v_colResizePoints As Collection)
        Dim oResizePoint As CElm.ResizePnt
        Dim rctArea As Rectangle = v_oItem.Rect
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Left, rctArea.Top), 1)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Right, rctArea.Top), 2)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Left, rctArea.Bottom), 6)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Right, rctArea.Bottom), 7)
        v_colResizePoints.Add(oResizePoint)

        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(CSng(rctArea.Left + rctArea.Width / 2), rctArea.Top), 0)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(CSng(rctArea.Left + rctArea.Width / 2), rctArea.Bottom), 5)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Left, CSng(rctArea.Top + rctArea.Height / 2)), 3)
        v_colResizePoints.Add(oResizePoint)
        oResizePoint = New CElm.ResizePnt(v_oItem _
         , New PointF(rctArea.Right, CSng(rctArea.Top + rctArea.Height / 2)), 4)
        v_colResizePoints.Add(oResizePoint)
    End Sub

    ''' <summary>
    ''' Top and bottom handles get the north-south cursor and left and right handles the east-west
    ''' one. Each corner pair gets the cursor along its own diagonal.
    ''' </summary>
    Friend Sub UpdateCurSor(ByVal v_oResizePnt As CElm.ResizePnt)
        Select Case CType(v_oResizePnt.KeyIdx, EResizePntPos)
            Case EResizePntPos.Top, EResizePntPos.Btm
                Cursor.Current = Cursors.SizeNS
            Case EResizePntPos.L, EResizePntPos.R
                Cursor.Current = Cursors.SizeWE
            Case EResizePntPos.TopL, EResizePntPos.BtmR
                Cursor.Current = Cursors.SizeNWSE
            Case EResizePntPos.TopR, EResizePntPos.BtmL
                Cursor.Current = Cursors.SizeNESW
        End Select
    End Sub
End Class
