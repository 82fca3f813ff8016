''' <summary>
''' Records the pointer positions of a drag and derives movement and the selection rectangle from
''' them. PosTraceStart resets the trace, PosTraceNext adds points during the drag, and PosTraceEnd
''' adds the last point and clears the drawn range; all three store points through pMakeItemPntAdd.
''' The two corners in m_pntaDrawRange drive DrawSelectingArea, GetSelectedArea and IsArea.
''' </summary>
Public Class CMoveLib
    '前回と今回の位置の差
    Private m_pntMoveDiff As Point

    Private m_bMoved As Boolean = False

    '移動中ポイント
    Private m_pntStamp As Point

    '現在選択中エリア
    '座標の配列
    Private Const PNT_CNT_UNIT As Long = 100
    Private m_pntaPos(PNT_CNT_UNIT) As Point
    Private m_lPntCnt As Long = 0
    Private m_lTmpCnt As Long = 0

    '描画済みの領域
    Private m_pntaDrawRange(1) As Point

    Public Function MoveDiff() As Point
        Return m_pntMoveDiff
    End Function

    Public Function CurPos() As Point
        ' Returns the last recorded point, so at least one point must have been stored since
        ' PosTraceStart.
        Return m_pntaPos(m_lPntCnt - 1)
    End Function

    Public Function DiffFromStart() As Point
        With m_pntaPos(0)
            Return New Point(CurPos.X - .X, CurPos.Y - .Y)
        End With
    End Function

    Public Sub SetStamp(v_pntStamp As Point)
        m_pntStamp = v_pntStamp
    End Sub

    Public Function DiffFromStamp() As Point
        ' Gives the offset of the current point from the stamp, which PosTraceStart sets to the
        ' start point.
        With CurPos()
            Return New Point(.X - m_pntStamp.X, .Y - m_pntStamp.Y)
        End With
    End Function

    Public Sub PosTraceStart(v_pntPos As Point)
        m_lPntCnt = 0
        ReDim m_pntaPos(PNT_CNT_UNIT)
        pMakeItemPntAdd(v_pntPos)
        ' Only the start corner is set here. The end corner keeps its earlier value, which is
        ' (-1,-1) after PosTraceEnd, so nothing is drawn until PosTraceNext sets it.
        m_pntaDrawRange(0) = v_pntPos

        m_bMoved = False
        SetStamp(v_pntPos)
    End Sub

    Public Function PosTraceNext(v_pntPos As Point) As Point()
        pMakeItemPntAdd(v_pntPos)
        m_pntaDrawRange(1) = v_pntPos

        ' m_pntMoveDiff holds the step to this point, or (0,0) when the point repeats the last
        ' one.
        With m_pntMoveDiff
            If (.X <> 0) Or (.Y <> 0) Then
                m_bMoved = True
            End If
        End With

        Return m_pntaPos
    End Function

    Public Function PosTraceEnd(v_pntPos As Point) As Point()
        pMakeItemPntAdd(v_pntPos)

        ' Negative corners make DrawSelectingArea and IsArea treat the selection as absent.
        m_pntaDrawRange(0) = New Point(-1, -1)
        m_pntaDrawRange(1) = New Point(-1, -1)

        m_bMoved = False

        Return m_pntaPos
    End Function

    Public Function GetSelectedArea() As Rectangle
        Return ChangePntToRect(m_pntaDrawRange)
    End Function

    Public Sub DrawSelectingArea(ByVal g As Graphics, v_eEditMode As TField.EEditMode)
        If m_pntaDrawRange(0).X <= 0 Or m_pntaDrawRange(0).Y <= 0 Then Return
        If m_pntaDrawRange(1).X <= 0 Or m_pntaDrawRange(1).Y <= 0 Then Return

        Dim rctModfy As Rectangle = ChangePntToRect(m_pntaDrawRange)
        ' Arrow lines are drawn even when they are horizontal or vertical; other modes skip
        ' rectangles with zero width or height.
        If (v_eEditMode <> TField.EEditMode.ArwLine) And ((rctModfy.Width = 0) Or (rctModfy.Height = 0)) Then Return

        Dim oPen As New Pen(Color.Black, 1)
        oPen.DashStyle = Drawing2D.DashStyle.Dot

        If v_eEditMode = TField.EEditMode.ArwLine Then
            g.DrawLine(oPen, m_pntaDrawRange(0), m_pntaDrawRange(1))
        Else
            g.DrawRectangle(oPen, rctModfy)
        End If
        oPen.Dispose()

    End Sub

    Public Function IsArea() As Boolean
        Dim pnt0 As Point = m_pntaDrawRange(0)
        Dim pnt1 As Point = m_pntaDrawRange(1)

        Dim Xmin As Integer = Math.Min(pnt0.X, pnt1.X)
        Dim Ymin As Integer = Math.Min(pnt0.Y, pnt1.Y)

        If (Xmin > 0) And (Ymin > 0) Then
            Return True
        End If

        Return False
    End Function

    Public Function ChangePntToRect(v_pntaPos As Point()) As Rectangle
        Dim iLen As Integer = v_pntaPos.Length
        If iLen = 1 Then
            Return New Rectangle(v_pntaPos(0).X, v_pntaPos(0).Y, 1, 1)
        End If

        Dim rctRange As New Rectangle
        ' Only the first and last points count. Example: (30,40) and (10,50) give location (10,40)
        ' and size 20x10.
        Dim Xmin As Integer = Math.Min(v_pntaPos(0).X, v_pntaPos(iLen - 1).X)
        Dim Ymin As Integer = Math.Min(v_pntaPos(0).Y, v_pntaPos(iLen - 1).Y)

        rctRange.Location = New Point(Xmin, Ymin)

        rctRange.Size = New Size(Math.Abs(v_pntaPos(0).X - v_pntaPos(iLen - 1).X), Math.Abs(v_pntaPos(0).Y - v_pntaPos(iLen - 1).Y))

        Return rctRange
    End Function


    Private Sub pMakeItemPntAdd(v_pntPos As Point)
        ' A point at (0,0) is ignored, and so is a point equal to the last one stored.
        If (v_pntPos.X = 0) And (v_pntPos.Y = 0) Then
            Return
        End If

        If m_lPntCnt > 0 Then
            With m_pntaPos(m_lPntCnt - 1)
                m_pntMoveDiff = New Point(v_pntPos.X - .X, v_pntPos.Y - .Y)
            End With

            With m_pntMoveDiff
                If (.X = 0) And (.Y = 0) Then Return
            End With
        End If

        ' The array grows by one, so after each stored point its length equals the count, and the
        ' traces returned hold just the recorded points.
        ReDim Preserve m_pntaPos(m_lPntCnt)

        m_pntaPos(m_lPntCnt) = v_pntPos
        m_lPntCnt += 1
    End Sub
End Class
