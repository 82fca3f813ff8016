' Draws a grid table whose cells can hold text, images, nested tables or element groups. InitTbl
' or SetByTbl build one object array per row and reset the colour and alignment tables, and SetRow
' fills one row with images. On each draw, pAjustCellSize first stretches the non-fixed rows and
' columns to the element's area. pDrawForeGround then moves one cell rectangle left to right and
' top to bottom, painting each cell's background, content and border.
Partial Public Class CElmTableImg
    Inherits CElmTable

    Public Overrides Sub InitTbl(v_iRowCnt As Integer, v_iClmCnt As Integer)
        ' Rows are rebuilt from scratch: every cell starts as Nothing, which draws as an empty
        ' bordered cell, with no colour or alignment.
        m_colItems.Clear()
        m_oaaColorTbl = New Object(v_iRowCnt, v_iClmCnt) {}
        m_eaaAlignTbl = New ETextAlign(v_iRowCnt, v_iClmCnt) {}

        Dim iRow As Integer
        For iRow = 0 To v_iRowCnt - 1
            Dim oDt(v_iClmCnt - 1) As Object

            Dim iClm As Integer
            For iClm = 0 To v_iClmCnt - 1
                oDt(iClm) = Nothing
            Next iClm

            m_colItems.Add(oDt)
        Next iRow

        If m_iaCellWidth.Length = 0 Then
            '長さ0の配列  固定長指定なし
            With m_szCellDefSize
                ' Without fixed widths, the area is the default cell size times the counts. For
                ' example, a 50x20 cell with 3 rows and 4 columns gives 200x60.
                m_szArea = New Size(.Width * v_iClmCnt, .Height * v_iRowCnt)
            End With
        End If
    End Sub

    Public Sub SetRow(v_iRow As Integer, v_oaDt() As Object)
        ' Zero-based row numbers map onto collection items with a +1 offset. Each value is cast to
        ' Image, and Nothing is allowed. Extra source values are ignored, and missing ones leave
        ' their cells unchanged.
        Dim oaImg() As Object = m_colItems(v_iRow + 1)

        Dim iClm As Integer
        For iClm = 0 To oaImg.Length - 1
            If iClm >= v_oaDt.Length Then Exit For
            oaImg(iClm) = CType(v_oaDt(iClm), Image)
        Next

    End Sub

    Public Sub SetByTbl(v_oaaDt(,) As Object)
        ' Resizes the table to the source's dimensions, then copies the values without casting, so
        ' strings, images, nested tables and groups can all be placed.
        InitTbl(v_oaaDt.GetLength(0), v_oaaDt.GetLength(1))

        Dim iRow As Integer
        For iRow = 0 To v_oaaDt.GetLength(0) - 1
            Dim oaDt() As Object = m_colItems(iRow + 1)

            Dim iClm As Integer
            For iClm = 0 To v_oaaDt.GetLength(1) - 1
                oaDt(iClm) = v_oaaDt(iRow, iClm)
            Next iClm
        Next iRow

        m_oaaColorTbl = New Object(v_oaaDt.GetLength(0), v_oaaDt.GetLength(1)) {}
        m_eaaAlignTbl = New ETextAlign(v_oaaDt.GetLength(0), v_oaaDt.GetLength(1)) {}
    End Sub

    Protected Overrides Sub pDrawForeGround(g As Graphics)
        Dim oPen As New Pen(BorderColor)

        pAjustCellSize()

        Dim rctModArea As Rectangle = pCalcModArea()
        ' The cell rectangle starts at the element's location with the default cell size,
        ' converted through pCalcModArea. After that it is moved from cell to cell, not
        ' recomputed.
        Dim rctGrid As New Rectangle(Me.Location, m_szCellDefSize)
        rctGrid = pCalcModArea(rctGrid)

        Dim iRow As Integer
        For iRow = 0 To m_colItems.Count - 1
            Dim oDt() As Object = m_colItems(iRow + 1)

            Dim iClm As Integer
            For iClm = 0 To oDt.Length - 1
                ' Per-cell sizes apply only when the width array has one entry per column, and
                ' they are scaled by the draw rate.
                If m_iaCellWidth.Length = oDt.Length Then
                    '固定長指定あり
                    Dim szGrid As New Size(m_iaCellWidth(iClm), m_iaCellHeight(iRow))
                    szGrid.Width = szGrid.Width * m_fpntDrawRate.X
                    szGrid.Height = szGrid.Height * m_fpntDrawRate.Y
                    rctGrid.Size = szGrid
                End If

                Dim oColor As Object = m_oaaColorTbl(iRow, iClm)
                If oColor IsNot Nothing Then
                    Using oBrush As New SolidBrush(CType(oColor, Color))
                        g.FillRectangle(oBrush, rctGrid)
                    End Using
                End If

                Dim oCell As Object = oDt(iClm)
                If oCell IsNot Nothing Then
                    ' Content is chosen by exact runtime type. Anything that is not a string, a
                    ' nested table or a group is drawn as an Image.
                    If oCell.GetType.Equals(GetType(String)) Then
                        Dim oStrFmt As StringFormat = pGetStrFormat(iRow, iClm)
                        pDrawText(g, CType(oCell, String), rctGrid, 2, oStrFmt)
                        oStrFmt.Dispose()
                    ElseIf oCell.GetType.Equals(GetType(CElmTableImg)) Then
                        Dim oElm As CElmTableImg = CType(oCell, CElmTableImg)
                        oElm.Mgr = Mgr
                        oElm.Rect = rctGrid
                        oElm.DrawUpdate(g)
                    ElseIf oCell.GetType.Equals(GetType(CElmGrp)) Then
                        Dim oElm As CElmGrp = CType(oCell, CElmGrp)
                        oElm.Mgr = Mgr
                        oElm.ResetArea()
                        oElm.DrawItemToThisArea(g, rctGrid)
                    Else
                        pDrawImage(g, CType(oCell, Image), rctGrid)
                    End If
                End If

                '枠線のみ描画
                g.DrawRectangle(oPen, rctGrid)

                rctGrid.Location = New Point(rctGrid.Left + rctGrid.Width, rctGrid.Top)
            Next iClm

            ' At the end of a row, the rectangle goes back to the drawn area's left edge and moves
            ' down by the height of the last cell.
            rctGrid.Location = New Point(rctModArea.Left, rctGrid.Top + rctGrid.Height)
        Next iRow

        oPen.Dispose()
    End Sub

    Private Sub pAjustCellSize()
        ' Rows and columns up to the fixed index keep their size, and those after it are scaled so
        ' the whole table fills the area. Example: heights 20, 30 and 30 with fixed row 0 and an
        ' area height of 141 give an old total of 61, a full total of 81 and a new total of 121.
        ' Each 30 becomes 30*121/61, about 59.5, which is stored as 60.
        Dim szDraw As Size = m_szArea

        '縦のサイズを調整
        Dim iOldTotalHeight As Integer = pCalcAryTotal(m_iaCellHeight, m_pntFixCellSizeId.Y + 1) + 1
        Dim iFixHeight As Integer = pCalcAryTotal(m_iaCellHeight, 0) + 1
        Dim iNewTotalHeight As Integer = szDraw.Height - (iFixHeight - iOldTotalHeight)
        Dim iRow As Integer
        For iRow = m_pntFixCellSizeId.Y + 1 To m_iaCellHeight.Length - 1
            ' The division yields a Double, and the product is rounded when it is stored back into
            ' the integer array.
            m_iaCellHeight(iRow) *= (iNewTotalHeight / iOldTotalHeight)
        Next iRow

        '横のサイズを調整
        Dim iOldTotalWidth As Integer = pCalcAryTotal(m_iaCellWidth, m_pntFixCellSizeId.X + 1) + 1
        Dim iFixWidth As Integer = pCalcAryTotal(m_iaCellWidth, 0) + 1
        Dim iNewTotalWidth As Integer = szDraw.Width - (iFixWidth - iOldTotalWidth)
        Dim iClm As Integer
        For iClm = m_pntFixCellSizeId.X + 1 To m_iaCellWidth.Length - 1
            m_iaCellWidth(iClm) *= (iNewTotalWidth / iOldTotalWidth)
        Next iClm
    End Sub

    ''' <summary>
    ''' Sums the array from v_iFrom to the end; a start past the end gives 0.
    ''' </summary>
    Private Function pCalcAryTotal(v_iaVal() As Integer, v_iFrom As Integer) As Integer
        Dim iTotal As Integer = 0

        Dim i As Integer
        For i = v_iFrom To v_iaVal.Length - 1
            iTotal += v_iaVal(i)
        Next i

        Return iTotal
    End Function

    Private Function pGetTotalHeight() As Integer
        Dim iTotal As Integer = 0

        For Each iItem In m_iaCellHeight
            iTotal += iItem
        Next
        Return iTotal
    End Function

    Private Function pGetTotalWidth() As Integer
        Dim iTotal As Integer = 0

        For Each iItem In m_iaCellWidth
            iTotal += iItem
        Next
        Return iTotal
    End Function

End Class
