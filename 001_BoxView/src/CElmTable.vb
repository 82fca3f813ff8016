' Models a table element as a grid of text cells. Each row is a String array held in a one-based
' Collection, with parallel colour and alignment tables indexed (row, column). InitTbl or SetByTbl
' must run first: they build the rows and size both tables, and SetRow, SetColorTbl and SetAlign
' then fill them in. The element's area is either the default cell size times the row and column
' counts, or the sums of explicit widths and heights given to InitCellSize. pDrawForeGround walks
' the rows in order, laying cells left to right, filling each colour, drawing its aligned text and
' outlining it in black.
Option Explicit On
Option Strict On

Imports System.Drawing

Public Class CElmTable
    Inherits CElm
    ''' <summary>
    ''' Rows in insertion order; Collection indices start at 1, so row r is item r + 1 everywhere
    ''' below.
    ''' </summary>
    Protected m_colItems As Collection = New Collection
    Protected m_pntPos As Point
    ''' <summary>
    ''' Overall size reported by Rect; recomputed by InitTbl in the default-size case and by the
    ''' array form of InitCellSize.
    ''' </summary>
    Protected m_szArea As Size = New Size(10, 5)
    ''' <summary>
    ''' Size of every cell unless the explicit width array has exactly as many entries as a row has
    ''' cells.
    ''' </summary>
    Protected m_szCellDefSize As Size = New Size(100, 40)
    ''' <summary>
    ''' Per-column widths and per-row heights; while the width array is empty, InitTbl recomputes
    ''' the area from the default cell size.
    ''' </summary>
    Protected m_iaCellWidth As Integer() = New Integer() {}
    Protected m_iaCellHeight As Integer() = New Integer() {}
    Public Enum ETextAlign
        NONE '= 0
        TOP_LEFT
        TOP_CENTER
        TOP_RIGHT
        MIDDLE_LEFT
        MIDDLE_CENTER
        MIDDLE_RIGHT
        BOTTOM_LEFT
        BOTTOM_CENTER
        BOTTOM_RIGHT
    End Enum

    ''' <summary>
    ''' Both tables are indexed (row, column) by drawing, so they must cover every row and
    ''' column; InitTbl and SetByTbl size them.
    ''' </summary>
    Protected m_oaaColorTbl As Object(,) = New Object(-1, -1) {}
    Protected m_eaaAlignTbl As ETextAlign(,) = New ETextAlign(-1, -1) {} ' text alignment
    ''' <summary>
    ''' X holds the column passed to SetFixWidthCell and Y the row passed to SetFixHeightCell; both
    ''' start at -1.
    ''' </summary>
    Protected m_pntFixCellSizeId As Point = New Point(-1, -1)

    ''' <summary>
    ''' Only affects later layout: the area is recomputed from this size on the next InitTbl, and
    ''' only while no explicit widths are set.
    ''' </summary>
    Public Sub InitCellSize(ByVal v_szCellSize As Size)
        m_szCellDefSize = v_szCellSize
    End Sub

    ''' <summary>
    ''' Copies both arrays and sums them into the area, e.g. widths {50, 80} and heights {20, 20,
    ''' 30} give 130 x 70. Drawing indexes heights by row, so the height array needs an entry for
    ''' every row.
    ''' </summary>
    Public Sub InitCellSize(ByVal v_iaCellWidth As Integer(), ByVal v_iaCellHeight As Integer())
        m_szArea = New Size
        ReDim m_iaCellWidth(v_iaCellWidth.Length - 1)
        ReDim m_iaCellHeight(v_iaCellHeight.Length - 1)
        For idx As Integer = 0 To v_iaCellWidth.Length - 1
            m_iaCellWidth(idx) = v_iaCellWidth(idx)
            m_szArea.Width += v_iaCellWidth(idx)
        Next
        For idx As Integer = 0 To v_iaCellHeight.Length - 1
            m_iaCellHeight(idx) = v_iaCellHeight(idx)
            m_szArea.Height += v_iaCellHeight(idx)
        Next
    End Sub

    ''' <summary>
    ''' Clears all rows; every cell starts as an empty string, with no colour or alignment.
    ''' </summary>
    Public Overridable Sub InitTbl(ByVal v_iRowCnt As Integer, ByVal v_iClmCnt As Integer)
        ' Resets the rows; the ReDims below also discard every colour and alignment, leaving
        ' Nothing and NONE. Their upper bounds equal the counts, so both tables have one spare row
        ' and column beyond the cell grid.
        m_colItems.Clear()
        ReDim m_oaaColorTbl(v_iRowCnt, v_iClmCnt)
        ReDim m_eaaAlignTbl(v_iRowCnt, v_iClmCnt)
        For iRowIdx As Integer = 0 To v_iRowCnt - 1
            Dim sRowData As String() = New String(v_iClmCnt - 1) {}
            For iClmIdx As Integer = 0 To v_iClmCnt - 1
                sRowData(iClmIdx) = ""
            Next
            m_colItems.Add(sRowData)
        Next
        ' With explicit widths the summed area stays; otherwise 3 rows by 4 columns at 100 x 40
        ' gives 400 x 120.
        If m_iaCellWidth.Length = 0 Then
            With m_szCellDefSize
                m_szArea = New Size(.Width * v_iClmCnt, .Height * v_iRowCnt)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Copies as many values as the shorter of the row and the input: extra input is ignored, and
    ''' cells past a short input keep their text. The row must already exist, or the Collection
    ''' lookup fails.
    ''' </summary>
    Public Sub SetRow(ByVal v_iRow As Integer, ByVal v_saDt As String())
        Dim sRowData As String() = CType(m_colItems(v_iRow + 1), String())
        For i As Integer = 0 To sRowData.Length - 1
            If i >= v_saDt.Length Then Exit For
            sRowData(i) = v_saDt(i)
        Next
    End Sub

    Public Sub SetByTbl(ByVal v_saaDt As String(,))
        ' Rebuilds the grid to the array's shape before copying, so any earlier rows are dropped.
        InitTbl(v_saaDt.GetLength(0), v_saaDt.GetLength(1))
        For iRowIdx As Integer = 0 To v_saaDt.GetLength(0) - 1
            Dim sRowData As String() = CType(m_colItems(iRowIdx + 1), String())
            For iClmIdx As Integer = 0 To v_saaDt.GetLength(1) - 1
                sRowData(iClmIdx) = v_saaDt(iRowIdx, iClmIdx)
            Next
        Next
        ' Resizes the tables again with the same bounds, so they match the grid whatever an
        ' override of InitTbl does.
        ReDim m_oaaColorTbl(v_saaDt.GetLength(0), v_saaDt.GetLength(1))
        ReDim m_eaaAlignTbl(v_saaDt.GetLength(0), v_saaDt.GetLength(1))
    End Sub

    ''' <summary>
    ''' Merges rather than replaces: Nothing entries keep the existing colour. The input must fit
    ''' inside the current table, and each non-Nothing value must be a Color, because drawing casts
    ''' it with CType.
    ''' </summary>
    Public Sub SetColorTbl(ByVal v_oaaColor As Object(,))
        With v_oaaColor
            For iRowIdx As Integer = 0 To .GetLength(0) - 1
                For iClmIdx As Integer = 0 To .GetLength(1) - 1
                    If v_oaaColor(iRowIdx, iClmIdx) Is Nothing Then
                        Continue For
                    Else
                        m_oaaColorTbl(iRowIdx, iClmIdx) = v_oaaColor(iRowIdx, iClmIdx)
                    End If
                Next
            Next
        End With
    End Sub
    ''' <summary>
    ''' Returns Nothing for a cell that has no colour.
    ''' </summary>
    Public Function GetCellColor(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Return m_oaaColorTbl(v_iRow, v_iClm)
    End Function
    Public Sub SetAlign(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_eAlign As ETextAlign)
        m_eaaAlignTbl(v_iRow, v_iClm) = v_eAlign
    End Sub

    ''' <summary>
    ''' Clears the colours without resizing the table; alignments are kept.
    ''' </summary>
    Public Sub InitColorTbl()
        With m_oaaColorTbl
            For iRowIdx As Integer = 0 To .GetLength(0) - 1
                For iClmIdx As Integer = 0 To .GetLength(1) - 1
                    m_oaaColorTbl(iRowIdx, iClmIdx) = Nothing
                Next
            Next
        End With
    End Sub

    Public Overrides Property Location() As Point
        Get
            Return m_pntPos
        End Get
        Set(ByVal value As Point)
            m_pntPos = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Rect changes only the reported area; drawing still uses the default or explicit cell
    ''' sizes, so the cells are not scaled.
    ''' </summary>
    Public Overrides Property Rect() As Rectangle
        Get
            Return New Rectangle(m_pntPos, m_szArea)
        End Get
        Set(ByVal value As Rectangle)
            m_pntPos = value.Location
            m_szArea = value.Size
        End Set
    End Property

    '******************************************************************************
    ' Purpose: move linked items
    ' Inputs: v_pntDiff - moving diff
    ' Effects: 
    ' Calls: 
    ' Called by: resize function
    ' Ver: 090814
    Public Overrides Sub MoveItemWith(ByVal v_pntDiff As Point)
        ' Base handling runs first, then the table shifts itself by the same offset;
        ' MoveItemWithOwn does the same.
        MyBase.MoveItemWith(v_pntDiff)
        With Location
            Location = New Point(.X + v_pntDiff.X, .Y + v_pntDiff.Y)
        End With
    End Sub

    '******************************************************************************
    ' Inputs: v_pntDiff - moving diff
    ' Called by: resize function
    ' Ver: 190114
    Public Overrides Sub MoveItemWithOwn(ByVal v_pntDiff As Point)
        MyBase.MoveItemWithOwn(v_pntDiff)
        With Location
            Location = New Point(.X + v_pntDiff.X, .Y + v_pntDiff.Y)
        End With
    End Sub

    Public Sub SetFixWidthCell(ByVal v_iClm As Integer)
        m_pntFixCellSizeId.X = v_iClm
    End Sub

    Public Sub SetFixHeightCell(ByVal v_iRow As Integer)
        m_pntFixCellSizeId.Y = v_iRow
    End Sub

    '******************************************************************************
    ' Inputs: g - graphic
    ' Ver: 180709
    Protected Overrides Sub pDrawBackGround(ByVal g As Graphics)
        ' The shadow is painted after the base background, so it lies on top of it.
        MyBase.pDrawBackGround(g)
        If m_bHasShadow Then DrawShadow(g)
    End Sub

    Protected Overrides Sub pDrawForeGround(ByVal g As Graphics)
        '***** for each row
        MyBase.pDrawForeGround(g)
        ' One rectangle is moved across the grid: it starts at Location with the default cell
        ' size, and each cell moves it right by its own width.
        Dim rct As New Rectangle(Location, m_szCellDefSize)
        For iRow As Integer = 0 To m_colItems.Count - 1
            Dim sData As String() = CType(m_colItems.Item(iRow + 1), String())
            For iCol As Integer = 0 To sData.Length - 1
                ' Per-cell sizes apply only when the width array matches this row's cell count;
                ' otherwise the default size stays.
                If m_iaCellWidth.Length = sData.Length() Then
                    rct.Size = New Size(m_iaCellWidth(iCol), m_iaCellHeight(iRow))
                End If
                '***** background color
                If m_oaaColorTbl(iRow, iCol) IsNot Nothing Then
                    ' The brush is disposed right after the fill, and the StringFormat is disposed
                    ' after each cell's text.
                    Dim cbr As New SolidBrush(CType(m_oaaColorTbl(iRow, iCol), Color))
                    g.FillRectangle(cbr, rct)
                    cbr.Dispose()
                End If
                '***** draw text
                Dim sCellText As String = sData(iCol)
                Dim sfmt As StringFormat = pGetStrFormat(iRow, iCol)
                pDrawText(g, sCellText, rct, 2, sfmt)
                sfmt.Dispose()
                ' The outline is drawn after the fill and the text, so it sits on top of both.
                g.DrawRectangle(Pens.Black, rct)
                rct.Location = New Point(rct.Left + rct.Width, rct.Top)
            Next
            ' The next row starts back at the left edge, moved down by the height of the row's
            ' last cell. E.g. with a default of 100 x 40 at (10, 10), the second cell starts at
            ' (110, 10) and the second row at (10, 50).
            rct.Location = New Point(Location.X, rct.Top + rct.Height)
        Next
    End Sub

    ''' <summary>
    ''' Draws two light grey strips along the right and bottom of the area from pCalcModArea, offset
    ''' 2 down and 3 right. E.g. area (0, 0, 100, 50) gives a right strip (100, 2, 3, 50) and a
    ''' bottom strip (3, 50, 100, 2).
    ''' </summary>
    Public Sub DrawShadow(ByVal g As Graphics)
        If m_bHasShadow Then
            Dim rct As Rectangle = pCalcModArea()
            '**** shadow
            Dim rct2 As Rectangle = rct
            Dim iShadW As Integer = 3
            Dim iShadH As Integer = 2
            rct2.Y += iShadH
            rct2.X = rct2.Right
            rct2.Width = iShadW
            g.FillRectangle(Brushes.LightGray, rct2)
            rct2 = rct
            rct2.Y = rct2.Bottom
            rct2.X += iShadW
            rct2.Height = iShadH
            g.FillRectangle(Brushes.LightGray, rct2)
        End If
    End Sub

    ''' <summary>
    ''' Maps the cell's alignment to horizontal (Alignment) and vertical (LineAlignment) placement;
    ''' NONE matches no case and keeps StringFormat's defaults. The caller owns the result and
    ''' disposes it.
    ''' </summary>
    Protected Function pGetStrFormat(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As StringFormat
        Dim sfmt As New StringFormat
        With sfmt
            Select Case m_eaaAlignTbl(v_iRow, v_iClm)
                Case ETextAlign.TOP_LEFT
                    .Alignment = StringAlignment.Near
                    .LineAlignment = StringAlignment.Near
                Case ETextAlign.TOP_CENTER
                    .Alignment = StringAlignment.Center
                    .LineAlignment = StringAlignment.Near
                Case ETextAlign.TOP_RIGHT
                    .Alignment = StringAlignment.Far
                    .LineAlignment = StringAlignment.Near
                Case ETextAlign.MIDDLE_LEFT
                    .Alignment = StringAlignment.Near
                    .LineAlignment = StringAlignment.Center
                Case ETextAlign.MIDDLE_CENTER
                    .Alignment = StringAlignment.Center
                    .LineAlignment = StringAlignment.Center
                Case ETextAlign.MIDDLE_RIGHT
                    .Alignment = StringAlignment.Far
                    .LineAlignment = StringAlignment.Center
                Case ETextAlign.BOTTOM_LEFT
                    .Alignment = StringAlignment.Near
                    .LineAlignment = StringAlignment.Far
                Case ETextAlign.BOTTOM_CENTER
                    .Alignment = StringAlignment.Center
                    .LineAlignment = StringAlignment.Far
                Case ETextAlign.BOTTOM_RIGHT
                    .Alignment = StringAlignment.Far
                    .LineAlignment = StringAlignment.Far
            End Select
        End With
        Return sfmt
    End Function

    Public Sub New()
        MyBase.New()
        ' The shadow starts off, so pDrawBackGround and DrawShadow draw none until m_bHasShadow is
        ' set.
        m_eItemKind = EItemKind.TABLE
        m_bHasShadow = False
    End Sub

End Class
