' Hosts a grid of TPanelTblElm child panels with an extra header row and header column, and lets
' the user resize rows and columns by dragging a bar. Public row and column indices are one less
' than their storage indices in m_tblPanel, so -1 addresses the headers. Inserting, removing and
' swapping change m_tblPanel first and then restack the affected rows or columns through
' pResetLayoutV or pResetLayoutH, which also apply FitSize scaling. Moving the mouse near a cell's
' right or bottom edge shows m_lblMoving; dragging it resizes that row or column, and releasing it
' restacks the rest. Other members expect the grid that ResetTbl builds.
Namespace Misc.CtlPanel.Tbl
Public Class TPanelTbl
    Inherits Util.TCtrlBase
    ''' <summary>
    ''' Grid of element panels, with the header row at storage row 0 and the header column at
    ''' storage column 0; ItemPanel adds 1 to public indices to reach them.
    ''' </summary>
    Private m_tblPanel As New Util.CObjTbl
    Private m_oTblSize As New Mdl.Sb.CTblSize
    ''' <summary>
    ''' Size of data cells built by ResetTbl; its height is used for inserted rows and its width for
    ''' inserted columns when no width is given.
    ''' </summary>
    Private m_szDefCellSize As New Size(200, 50)
    ''' <summary>
    ''' Only the height applies to the header row and only the width to the header column.
    ''' </summary>
    Private m_szDefHeaderSize As New Size(20, 20)
    ''' <summary>
    ''' True while the bar changes a row's height (the bar lies horizontally), False while it
    ''' changes a column's width.
    ''' </summary>
    Private m_bIsVartical As Boolean = False
    ''' <summary>
    ''' Shared between handlers: MouseDown on the bar stores the public position of the dragged
    ''' cell, and the bar's MouseMove and MouseUp read it; pElmRightClick also overwrites it, with a
    ''' storage position.
    ''' </summary>
    Private m_oCell As Util.CCellPos
    ''' <summary>
    ''' Thin bar shown over a cell edge; while it is shown, its Tag holds the cell panel whose edge
    ''' it marks.
    ''' </summary>
    WithEvents m_lblMoving As New TComLblDef
    ''' <summary>
    ''' Point where the bar was pressed, in the bar's own coordinates.
    ''' </summary>
    Private m_pntMovingBefPos As Point
    Private m_clrResizingColor As Color = Color.LightYellow

    Private m_bFitSize As Boolean = False
    ''' <summary>
    ''' Row and column are public indices, so -1 marks a header cell; the point is in this control's
    ''' client coordinates.
    ''' </summary>
    Public Event RightClick(v_oSender As TPanelTbl, v_pntPos As Point, v_iRow As Integer, v_iClm As Integer, v_oItem As Util.TCtrlBase)

    Public Sub New()
        InitializeComponent()
        With DirectCast(m_lblMoving, Windows.Forms.Control)
            .Visible = False
            ' The bar starts with the current color, and ResizingColor recolors it on each later
            ' change.
            .BackColor = m_clrResizingColor
        End With
        ' The bar is a child like the cells, so its Location uses the same coordinate space as
        ' theirs.
        Me.Controls.Add(m_lblMoving)
    End Sub

#Region "word per tables"
#Region "get set"
    ''' <summary>Table の行数(先頭の行数を除く)</summary>
    ''' <remarks>ColumnHeader は除く</remarks>
    Public ReadOnly Property RowCnt() As Integer
        Get
            ' A grid built with ResetTbl(r, c) reports r here.
            Return (m_tblPanel.RowCnt - 1)
        End Get
    End Property

    ''' <summary>Table の列数(先頭の行数を除く)</summary>
    ''' <remarks>RowHeader は除く</remarks>
    Public ReadOnly Property ClmCnt() As Integer
        Get
            Return (m_tblPanel.ClmCnt - 1)
        End Get
    End Property

    ''' <summary>
    ''' Read only by pFitSizeV, pFitSizeH and the Resize handler, so setting it changes nothing
    ''' until the next resize or structural change.
    ''' </summary>
    Public Property FitSize() As Boolean
        Get
            Return m_bFitSize
        End Get
        Set(ByVal value As Boolean)
            m_bFitSize = value
        End Set
    End Property

    Public Property ResizingColor() As Color
        Get
            Return m_clrResizingColor
        End Get
        Set(ByVal value As Color)
            m_clrResizingColor = value
            DirectCast(m_lblMoving, Windows.Forms.Control).BackColor = value
        End Set
    End Property
#End Region

#Region "word per table resetting"
    ''' <summary>
    ''' Builds (rows + 1) x (columns + 1) new panels, laid out from (2, 2) with a 1 px gap. Each row
    ''' is placed left to right, and the next row starts below the last panel of the current row.
    ''' With the defaults, the header corner is 20x20 at (2, 2), column 0 starts at x = 23, column 1
    ''' at x = 224, and data row 0 at y = 23.
    ''' </summary>
    Public Sub ResetTbl(ByVal v_iRowCnt As Integer, ByVal v_iClmCnt As Integer)
        m_tblPanel.ResetTbl(v_iRowCnt + 1, v_iClmCnt + 1)

        Me.SuspendLayout()

        Dim location As New Drawing.Rectangle(New Point(2, 2), m_szDefCellSize)
        Dim pntStartLocation As Drawing.Rectangle = location

        For iRow As Integer = 0 To v_iRowCnt
            Dim newPanelElm As TPanelTblElm = Nothing
            For iClm As Integer = 0 To v_iClmCnt
                newPanelElm = pMakeListElm()
                With newPanelElm
                    .Location = location.Location
                    .Size = location.Size
                    If iRow = 0 Then
                        .Height = m_szDefHeaderSize.Height
                    End If
                    If iClm = 0 Then
                        .Width = m_szDefHeaderSize.Width
                    End If
                End With

                location.Location = New Drawing.Point(location.Left + newPanelElm.Width + 1, _
                     location.Top)
                m_tblPanel.Val(iRow, iClm) = newPanelElm
                Me.Controls.Add(newPanelElm)
            Next iClm

            ' All panels in a row share one height, so the last panel's bottom gives the next
            ' row's top.
            location.Location = New Drawing.Point(pntStartLocation.Left, _
            newPanelElm.Bottom + 1)
        Next iRow


        Me.ResumeLayout()
    End Sub

    Public Sub AddRow()
        ' Inserting at RowCnt appends after the last data row.
        InsertRow(RowCnt)
    End Sub

    Public Sub InsertRow(ByVal v_iRow As Integer)
        ' Without a built grid there is no panel above to copy the position and width from.
        If (m_tblPanel.RowCnt = 0) Then Exit Sub
        Me.SuspendLayout()
        ' After this the slot at public row v_iRow is empty and the row above is still v_iRow - 1.
        m_tblPanel.InsertRow(v_iRow + 1)
        For iClm As Integer = 0 To ClmCnt
            ' iClm runs over storage columns, so iClm - 1 goes from the header column (-1) to the
            ' last data column; for v_iRow = 0 the panel above is in the header row.
            Dim oPanelBefElm As TPanelTblElm = ItemPanel(v_iRow - 1, iClm - 1)
            Dim oPanelElm As TPanelTblElm = pMakeListElm()
            oPanelElm.Location = New Drawing.Point( _
                oPanelBefElm.Left, oPanelBefElm.Bottom + 1)

            oPanelElm.Size = New Drawing.Size(oPanelBefElm.Width, m_szDefCellSize.Height)
            ItemPanel(v_iRow, iClm - 1) = oPanelElm
            Me.Controls.Add(oPanelElm)
        Next iClm
        ' Rows from the new one downward are restacked, so later rows move below the new row's
        ' height.
        pResetLayoutV(v_iRow)
        Me.ResumeLayout()
    End Sub

    Public Sub AddClm()
        ' Inserting at ClmCnt appends after the last data column.
        InsertClm(ClmCnt)
    End Sub

    Public Sub InsertClm(ByVal v_iClm As Integer)
        InsertClm(v_iClm, m_szDefCellSize.Width)
    End Sub

    Public Sub InsertClm(ByVal v_iClm As Integer, ByVal v_iWidth As Integer)
        If (m_tblPanel.ClmCnt = 0) Then Exit Sub
        Me.SuspendLayout()
        m_tblPanel.InsertClm(v_iClm + 1)
        For iRow As Integer = 0 To RowCnt
            ' The new panel sits right of its left neighbour and takes that neighbour's height;
            ' for v_iClm = 0 the neighbour is in the header column.
            Dim oPanelBefElm As TPanelTblElm = ItemPanel(iRow - 1, v_iClm - 1)
            Dim oPanelElm As TPanelTblElm = pMakeListElm()
            oPanelElm.Location = New Drawing.Point( _
                oPanelBefElm.Right + 1, oPanelBefElm.Top)

            oPanelElm.Size = New Drawing.Size(v_iWidth, oPanelBefElm.Height)
            ItemPanel(iRow - 1, v_iClm) = oPanelElm
            Me.Controls.Add(oPanelElm)
        Next iRow
        ' Columns from the new one rightward are restacked, so later columns move right of the new
        ' width.
        pResetLayoutH(v_iClm)
        Me.ResumeLayout()
    End Sub
#End Region

#Region "word per table remove/reorder rows/clms"
    Public Sub RemoveRow(ByVal v_iRow As Integer)
        Me.SuspendLayout()
        For iClm As Integer = 0 To ClmCnt
            ' Each panel of the row, header column included, is detached before the storage row is
            ' dropped, because pDelListElm finds panels through ItemPanel.
            pDelListElm(v_iRow, iClm - 1)
        Next iClm
        m_tblPanel.RemoveRow(v_iRow + 1)
        ' The rows that followed now start at v_iRow and move up to close the gap.
        pResetLayoutV(v_iRow)
        Me.ResumeLayout()
    End Sub

    Public Sub RemoveClm(ByVal v_iClm As Integer)
        Me.SuspendLayout()
        For iRow As Integer = 0 To RowCnt
            pDelListElm(iRow - 1, v_iClm)
        Next iRow
        m_tblPanel.RemoveClm(v_iClm + 1)
        ' The columns that followed now start at v_iClm and move left to close the gap.
        pResetLayoutH(v_iClm)
        Me.ResumeLayout()
    End Sub

    Public Sub MoveRowUp(ByVal v_iRow As Integer)
        If v_iRow = 0 Then Exit Sub
        SwapRow(v_iRow, v_iRow - 1)
    End Sub

    Public Sub MoveRowUpToTop(ByVal v_iRow As Integer)
        If v_iRow = 0 Then Exit Sub
        ' The row is swapped up one step at a time, so the rows above it each move down one.
        For iRow As Integer = v_iRow To 1 Step -1
            SwapRow(iRow, iRow - 1)
        Next iRow
    End Sub

    Public Sub MoveRowDown(ByVal v_iRow As Integer)
        ' RowCnt - 1 is the last data row, so it cannot move down.
        If v_iRow = (RowCnt() - 1) Then Exit Sub
        SwapRow(v_iRow, v_iRow + 1)
    End Sub

    Public Sub MoveRowDownToBottom(ByVal v_iRow As Integer)
        If v_iRow = (RowCnt() - 1) Then Exit Sub
        ' Moves the row down by adjacent swaps; with RowCnt = 4 and v_iRow = 1 the swaps are (1,
        ' 2) and (2, 3), leaving the row at index 3.
        For iRow As Integer = v_iRow To RowCnt - 2
            SwapRow(iRow, iRow + 1)
        Next iRow
    End Sub

    Public Sub MoveClmLeft(ByVal v_iClm As Integer)
        If v_iClm = 0 Then Exit Sub
        SwapClm(v_iClm, v_iClm - 1)
    End Sub

    Public Sub MoveClmLeftToStart(ByVal v_iClm As Integer)
        If v_iClm = 0 Then Exit Sub
        ' Adjacent swaps move the column to index 0 and shift each column before it one step
        ' right.
        For iClm As Integer = v_iClm To 1 Step -1
            SwapClm(iClm, iClm - 1)
        Next iClm
    End Sub

    Public Sub MoveClmRight(ByVal v_iClm As Integer)
        If v_iClm = (ClmCnt() - 1) Then Exit Sub
        SwapClm(v_iClm, v_iClm + 1)
    End Sub

    Public Sub MoveClmRightToEnd(ByVal v_iClm As Integer)
        If v_iClm = (ClmCnt() - 1) Then Exit Sub
        ' With ClmCnt = 3 and v_iClm = 0 the swaps are (0, 1) and (1, 2), leaving the column at
        ' index 2.
        For iClm As Integer = v_iClm To ClmCnt() - 2
            SwapClm(iClm, iClm + 1)
        Next iClm
    End Sub

    ''' <summary>
    ''' Exchanges the tops of the two rows' panels, header column included, then swaps them in
    ''' storage and restacks from the row after the upper one, so rows of different heights keep 1
    ''' px gaps. Example: row 0 at top 23 with height 50 and row 1 at top 74 with height 80; after
    ''' the swap the new row 0 sits at 23 with bottom 103, and the restack puts the new row 1 at
    ''' 104.
    ''' </summary>
    Public Sub SwapRow(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)
        Me.SuspendLayout()
        Dim iBefTop As Integer = ItemPanel(v_iRow1, -1).Top
        Dim iAftTop As Integer = ItemPanel(v_iRow2, -1).Top
        For iClm As Integer = -1 To ClmCnt - 1
            ItemPanel(v_iRow1, iClm).Top = iAftTop
            ItemPanel(v_iRow2, iClm).Top = iBefTop
        Next iClm
        m_tblPanel.SwapRow(v_iRow1 + 1, v_iRow2 + 1)
        ' The upper row already has its final top from the exchange, so restacking starts one row
        ' below it.
        pResetLayoutV(Math.Min(v_iRow1, v_iRow2) + 1)
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Exchanges the lefts of the two columns' panels, header row included, then swaps them in
    ''' storage and restacks from the column after the left one, so columns of different widths keep
    ''' 1 px gaps.
    ''' </summary>
    Public Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)
        Me.SuspendLayout()
        Dim iBefLeft As Integer = ItemPanel(-1, v_iClm1).Left
        Dim iAftLeft As Integer = ItemPanel(-1, v_iClm2).Left
        For iRow As Integer = -1 To RowCnt - 1
            ItemPanel(iRow, v_iClm1).Left = iAftLeft
            ItemPanel(iRow, v_iClm2).Left = iBefLeft
        Next iRow
        m_tblPanel.SwapClm(v_iClm1 + 1, v_iClm2 + 1)
        pResetLayoutH(Math.Min(v_iClm1, v_iClm2) + 1)
        Me.ResumeLayout()
    End Sub
#End Region

#Region "word per table access to values"
    ''' <summary>
    ''' Default property: tbl(r, c) reads or writes the Item of the panel at public position (r, c);
    ''' headers use -1.
    ''' </summary>
    Default Public Property Item(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Get
            Return ItemPanel(v_iRow, v_iClm).Item
        End Get
        Set(ByVal value As Object)
            ItemPanel(v_iRow, v_iClm).Item = value
        End Set
    End Property

    Public Property RowHeader(ByVal v_iRow As Integer) As Object
        Get
            Return Item(v_iRow, -1)
        End Get
        Set(ByVal value As Object)
            Item(v_iRow, -1) = value
        End Set
    End Property

    Public Property ClmHeader(ByVal v_iClm As Integer) As Object
        Get
            Return Item(-1, v_iClm)
        End Get
        Set(ByVal value As Object)
            Item(-1, v_iClm) = value
        End Set
    End Property

    ''' <summary>
    ''' (-1, -1) maps to storage (0, 0), the header corner.
    ''' </summary>
    Public Property ItemPanel(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As TPanelTblElm
        Get
            Return m_tblPanel.Val(v_iRow + 1, v_iClm + 1)
        End Get
        Set(ByVal value As TPanelTblElm)
            m_tblPanel.Val(v_iRow + 1, v_iClm + 1) = value
        End Set
    End Property
#End Region

#Region "word per table search objects"
    ''' <summary>
    ''' Walks storage indices and passes them shifted by -1, since pDelListElm takes public indices;
    ''' every panel, headers included, is unhooked and removed before the storage is cleared.
    ''' </summary>
    Public Sub Term()
        With m_tblPanel
            For iRow As Integer = 0 To .RowCnt - 1
                For iClm As Integer = 0 To .ClmCnt - 1
                    pDelListElm(iRow - 1, iClm - 1)
                Next iClm
            Next iRow
            .Clear()
        End With
    End Sub

    ''' <summary>
    ''' Scans row by row, headers included, and returns the first match in public indices, so a
    ''' header hit gives -1; returns Nothing when no cell holds an equal item. v_oItem must not be
    ''' Nothing, because Equals is called on it.
    ''' </summary>
    Public Function GetItemPos(ByVal v_oItem As Object) As Util.CCellPos
        With m_tblPanel
            For iRow As Integer = 0 To .RowCnt - 1
                For iClm As Integer = 0 To .ClmCnt - 1
                    Dim oPanelElm As TPanelTblElm = CType( _
                        .Val(iRow, iClm), TPanelTblElm)

                    If v_oItem.Equals(oPanelElm.Item) Then
                        Return New Util.CCellPos( _
                            iRow - 1, iClm - 1)
                    End If
                Next iClm
            Next iRow
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' The same scan, but it matches the panel itself; the bar's MouseDown uses it to find the row
    ''' and column of the edge being dragged.
    ''' </summary>
    Public Function GetItemPanelPos(ByVal v_oElmPanel As TPanelTblElm) As Util.CCellPos
        With m_tblPanel
            For iRow As Integer = 0 To .RowCnt - 1
                For iClm As Integer = 0 To .ClmCnt - 1
                    Dim oPanelElm As TPanelTblElm = CType( _
                        .Val(iRow, iClm), TPanelTblElm)

                    If v_oElmPanel.Equals(oPanelElm) Then
                        Return New Util.CCellPos( _
                            iRow - 1, iClm - 1)
                    End If
                Next iClm
            Next iRow
        End With
        Return Nothing
    End Function
#End Region

#Region "word per table height/width/resizing"
    ''' <summary>
    ''' Places every panel again from (2, 2), taking each row's height and each column's width from
    ''' v_oTblSize by storage index, so index 0 is the header row or column and the arrays must
    ''' cover the whole grid.
    ''' </summary>
    Public Sub SetCellSizeAry(ByVal v_oTblSize As Mdl.Sb.CTblSize)
        Me.SuspendLayout()
        ' Only this rectangle's location is used.
        Dim location As New Drawing.Rectangle(2, 2, 2, 2)
        Dim pntStartLocation As Drawing.Rectangle = location
        For iRow As Integer = 0 To m_tblPanel.RowCnt - 1
            Dim iHeight As Integer = v_oTblSize.CellHeightAry(iRow)

            Dim oPanelElm As TPanelTblElm = Nothing
            For iClm As Integer = 0 To m_tblPanel.ClmCnt - 1
                Dim iWidth As Integer = v_oTblSize.CellWidthAry(iClm)
                oPanelElm = DirectCast(m_tblPanel.Val(iRow, iClm), TPanelTblElm)

                oPanelElm.Location = location.Location
                oPanelElm.Size = New Drawing.Size(iWidth, iHeight)

                location.Location = New Drawing.Point(location.Left + iWidth + 1, _
                location.Top)
            Next iClm

            ' oPanelElm is the last panel of the row just placed.
            location.Location = New Drawing.Point(pntStartLocation.Left, _
            oPanelElm.Bottom + 1)
        Next iRow

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Sizes v_oTblSize to the storage counts, then reads row heights from the header column and
    ''' column widths from the header row. A grid from ResetTbl(2, 3) yields heights 20, 50, 50 and
    ''' widths 20, 200, 200, 200, which SetCellSizeAry can apply again.
    ''' </summary>
    Public Sub GetCellSizeAry(ByVal v_oTblSize As Mdl.Sb.CTblSize)
        With m_tblPanel
            v_oTblSize.SetRowClm(.RowCnt, .ClmCnt)
        End With
        For iRow As Integer = 0 To m_tblPanel.RowCnt - 1
            Dim oPanelElm As TPanelTblElm = DirectCast( _
                m_tblPanel.Val(iRow, 0), TPanelTblElm)
            v_oTblSize.CellHeightAry(iRow) = oPanelElm.Height
        Next iRow

        For iClm As Integer = 0 To m_tblPanel.ClmCnt - 1
            Dim oPanelElm As TPanelTblElm = DirectCast( _
                m_tblPanel.Val(0, iClm), TPanelTblElm)
            v_oTblSize.CellWidthAry(iClm) = oPanelElm.Width
        Next iClm
    End Sub
#End Region

#Region "variables/handlers/events"
    ''' <summary>
    ''' Every panel is made here so that its mouse and right-click events reach this control;
    ''' pDelListElm removes the same three handlers.
    ''' </summary>
    Private Function pMakeListElm() As TPanelTblElm
        Dim newPanelElm As New TPanelTblElm
        With newPanelElm
            .BorderStyle = BorderStyle.FixedSingle
        End With
        AddHandler newPanelElm.MouseMove, AddressOf pChildMouseMove
        AddHandler newPanelElm.MouseUp, AddressOf pChildMouseUp
        AddHandler newPanelElm.RightClick, AddressOf pElmRightClick

        Return newPanelElm
    End Function

    ''' <summary>
    ''' Takes public indices; once unhooked and removed from Controls, the panel no longer calls
    ''' back into this control.
    ''' </summary>
    Private Sub pDelListElm(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        Dim oPanelElm As TPanelTblElm = ItemPanel(v_iRow, v_iClm)

        RemoveHandler oPanelElm.MouseMove, AddressOf pChildMouseMove
        RemoveHandler oPanelElm.MouseUp, AddressOf pChildMouseUp
        RemoveHandler oPanelElm.RightClick, AddressOf pElmRightClick

        ItemPanel(v_iRow, v_iClm) = Nothing
        Me.Controls.Remove(oPanelElm)
    End Sub

    ''' <summary>
    ''' Restacks rows from v_iStartRow to the last: each row's top is 1 px below the bottom of the
    ''' header-column panel of the row above, applied to every panel in the row. A start of -1
    ''' places the header row at top 1. FitSize scaling follows.
    ''' </summary>
    Private Sub pResetLayoutV(ByVal v_iStartRow As Integer)
        Me.SuspendLayout()
        Dim iTop As Integer = 1
        For iRow As Integer = v_iStartRow To RowCnt - 1
            If iRow > -1 Then
                iTop = ItemPanel(iRow - 1, -1).Bottom + 1
            End If
            For iClm As Integer = -1 To ClmCnt - 1
                ItemPanel(iRow, iClm).Top = iTop
            Next iClm
        Next iRow

        pFitSizeV()

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Restacks columns from v_iStartClm to the last: each column's left is 1 px right of the
    ''' header-row panel of the column before, applied to every panel in the column. A start of -1
    ''' places the header column at left 1. FitSize scaling follows.
    ''' </summary>
    Private Sub pResetLayoutH(ByVal v_iStartClm As Integer)
        Me.SuspendLayout()
        Dim iLeft As Integer = 1
        For iClm As Integer = v_iStartClm To ClmCnt - 1
            If iClm > -1 Then
                iLeft = ItemPanel(-1, iClm - 1).Right + 1
            End If
            For iRow As Integer = -1 To RowCnt - 1
                ItemPanel(iRow, iClm).Left = iLeft
            Next iRow
        Next iClm

        pFitSizeH()

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Converts the mouse point into this control's coordinates and tests the edges. Within 10 px
    ''' of the right edge the bar stands over that edge for a width change; otherwise, within 10 px
    ''' of the bottom, it lies over the bottom for a height change. The right edge is tested first,
    ''' so the bottom-right corner changes the width. Example: a cell 200 wide shows the width bar
    ''' once e.X passes 190.
    ''' </summary>
    Private Sub pChildMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        With DirectCast(sender, TPanelTblElm)
            Dim pnt As New Point(.Left + e.X, .Top + e.Y)
            Dim szTbl As Size = pGetTblSize()
            If pnt.Y > .Top And pnt.Y < .Bottom And pnt.X > (.Right - 10) Then
                Dim iWidth As Integer = e.X
                Windows.Forms.Cursor.Current = Cursors.SizeWE

                m_bIsVartical = False
                With DirectCast(m_lblMoving, Windows.Forms.Control)
                    ' The bar covers the last 5 px of the cell and spans the full table height
                    ' from pGetTblSize.
                    .Location = New Point(DirectCast(sender, TPanelTblElm).Right - 5, 0)
                    .Size = New Size(5, szTbl.Height)
                    .Tag = sender
                    .Visible = True
                    .BringToFront()
                End With
            ElseIf pnt.Y > (.Bottom - 10) Then
                Dim iHeight As Integer = e.Y
                Windows.Forms.Cursor.Current = Cursors.SizeNS

                m_bIsVartical = True
                With DirectCast(m_lblMoving, Windows.Forms.Control)
                    .Location = New Point(0, DirectCast(sender, TPanelTblElm).Bottom - 5)
                    .Size = New Size(szTbl.Width, 5)
                    .Tag = sender
                    .Visible = True
                    .BringToFront()
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Pressing the bar fixes the drag origin and the public position of the cell whose edge is
    ''' moving.
    ''' </summary>
    Private Sub m_lblMoving_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_lblMoving.MouseDown
        m_pntMovingBefPos = e.Location
        m_oCell = GetItemPanelPos(DirectCast(m_lblMoving.Tag, TPanelTblElm))
    End Sub
    ''' <summary>
    ''' Leaving the bar hides it, so it shows again only when the pointer comes back near an edge.
    ''' </summary>
    Private Sub m_lblMoving_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_lblMoving.MouseLeave
        DirectCast(m_lblMoving, Windows.Forms.Control).Visible = False
        DirectCast(m_lblMoving, Windows.Forms.Control).Tag = Nothing
    End Sub
    ''' <summary>
    ''' While the left button is held, the offset from the press point moves the bar along one axis;
    ''' because the bar moves with the pointer, each step's offset is the movement since the last
    ''' step. The new size is the distance from the cell's top or left to the bar's new top or left:
    ''' a bar moved to top 100 over a cell at top 23 gives height 77.
    ''' </summary>
    Private Sub m_lblMoving_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_lblMoving.MouseMove
        If m_bIsVartical Then
            Windows.Forms.Cursor.Current = Cursors.SizeNS
        Else
            Windows.Forms.Cursor.Current = Cursors.SizeWE
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            With m_pntMovingBefPos
                Dim pntMoveOffSet As New Point(e.X - .X, e.Y - .Y)
                Dim pntNew As Point
                With m_lblMoving
                    If m_bIsVartical Then
                        pntNew = New Point(DirectCast(m_lblMoving, Control).Left, _
                            .Top + pntMoveOffSet.Y)
                    Else
                        pntNew = New Point(.Left + pntMoveOffSet.X, .Top)
                    End If
                End With
                Dim oPanelElm As TPanelTblElm = DirectCast( _
                    m_lblMoving.Tag, TPanelTblElm)

                Me.SuspendLayout()
                With m_tblPanel
                    If m_bIsVartical Then
                        Dim iNewHeight As Integer = pntNew.Y - oPanelElm.Top
                        ' Sizes below 10 px are ignored, and the bar stays where it was.
                        If iNewHeight < 10 Then
                            Me.ResumeLayout()
                            Exit Sub
                        End If
                        ' Every panel in the dragged storage row, header included, takes the new
                        ' height; the rows below move only when the bar is released.
                        For iClm As Integer = 0 To .ClmCnt - 1
                            DirectCast(.Val(m_oCell.Row + 1, iClm), TPanelTblElm).Height = iNewHeight
                        Next iClm
                    Else
                        Dim iNewWidth As Integer = pntNew.X - oPanelElm.Left
                        If iNewWidth < 10 Then
                            Me.ResumeLayout()
                            Exit Sub
                        End If
                        For iRow As Integer = 0 To .RowCnt - 1
                            ' Every panel in the dragged storage column takes the new width; the
                            ' columns to the right move only when the bar is released.
                            DirectCast(.Val(iRow, m_oCell.Clm + 1), TPanelTblElm).Width = iNewWidth
                        Next iRow
                    End If
                End With

                m_lblMoving.Location = pntNew
                Me.ResumeLayout()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Releasing the bar hides it and restacks from the resized row or column, so the ones after it
    ''' close up or make room.
    ''' </summary>
    Private Sub m_lblMoving_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_lblMoving.MouseUp
        With DirectCast(m_lblMoving, Windows.Forms.Control)
            .Visible = False
            .Tag = Nothing
        End With
        Me.SuspendLayout()


        If m_bIsVartical Then
            pResetLayoutV(m_oCell.Row)
        Else
            pResetLayoutH(m_oCell.Clm)
        End If

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Width is the right edge of the last header-row panel and height is the bottom of the last
    ''' header-column panel, which is the grid's extent from this control's origin.
    ''' </summary>
    Private Function pGetTblSize() As Size
        With m_tblPanel
            Dim oFirstElm As TPanelTblElm = DirectCast(.Val(0, .ClmCnt - 1), TPanelTblElm)
            Dim oLastElm As TPanelTblElm = DirectCast(.Val(.RowCnt - 1, 0), TPanelTblElm)

            Return New Size(oFirstElm.Right, oLastElm.Bottom)
        End With
    End Function

    Private Sub pChildMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' GetCell yields a storage position, so 1 is subtracted before raising RightClick; the click
    ''' point is moved from the panel's coordinates to this control's.
    ''' </summary>
    Private Sub pElmRightClick(ByVal v_oElm As TPanelTblElm, ByVal v_pntPos As Point)
        m_oCell = m_tblPanel.GetCell(v_oElm)
        Dim pnt As New Point(v_oElm.Left + v_pntPos.X, v_oElm.Top + v_pntPos.Y)
        RaiseEvent RightClick( _
                Me, pnt, m_oCell.Row - 1, m_oCell.Clm - 1, v_oElm.Item)
    End Sub


    ''' <summary>
    ''' With FitSize on, scales every row by the client height divided by the summed heights of the
    ''' header-column panels, then restacks the rows below the first. Example: client height 300 and
    ''' row heights 20, 50, 50 give a ratio of 2.5 and new heights 50, 125, 125. The Integer
    ''' assignment rounds each product.
    ''' </summary>
    Private Sub pFitSizeV()
        If m_bFitSize Then
            With m_tblPanel
                Dim iPanelBordolTotalHeight As Integer = Me.ClientSize.Height
                Dim iTblElmTotalHeight As Integer = 0
                For iRow As Integer = 0 To .RowCnt - 1
                    Dim oTblElm As TPanelTblElm = DirectCast(.Val(iRow, 0), TPanelTblElm)
                    iTblElmTotalHeight += oTblElm.Height
                Next iRow
                Dim dRate As Double = iPanelBordolTotalHeight / iTblElmTotalHeight

                Dim oElmBef As TPanelTblElm = Nothing
                For iRow As Integer = 0 To .RowCnt - 1
                    Dim oElmAft As TPanelTblElm = DirectCast(.Val(iRow, 0), TPanelTblElm)
                    Dim iNewHeight As Integer = oElmAft.Height * dRate
                    For iColumn As Integer = 0 To .ClmCnt - 1
                        oElmAft = DirectCast(.Val(iRow, iColumn), TPanelTblElm)
                        If oElmAft.Height <> iNewHeight Then
                            oElmAft.Height = iNewHeight
                        End If
                        If iRow > 0 Then
                            ' oElmBef is the last panel of the previous row.
                            oElmAft.Top = oElmBef.Bottom + 1
                        End If
                    Next iColumn
                    oElmBef = oElmAft
                Next iRow
            End With
        End If
    End Sub

    ''' <summary>
    ''' With FitSize on, stretches only the last column so its right edge ends 2 px inside the
    ''' client width; client width 600 and a last column at left 224 give width 374. Widths of 10 px
    ''' or less are not applied.
    ''' </summary>
    Private Sub pFitSizeH()
        If m_bFitSize Then
            With m_tblPanel
                Dim oFirstElm As TPanelTblElm = DirectCast(.Val(0, .ClmCnt - 1), TPanelTblElm)

                If oFirstElm.Right <> Me.ClientSize.Width - 2 Then
                    Dim iNewWidth As Integer = Me.ClientSize.Width - oFirstElm.Left - 2
                    If iNewWidth > 10 Then
                        For iRow As Integer = 0 To .RowCnt - 1
                            DirectCast(.Val(iRow, .ClmCnt - 1), TPanelTblElm).Width = iNewWidth
                        Next iRow
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs only with FitSize on and a built grid; the width is fitted before the height.
    ''' </summary>
    Private Sub TPanelTbl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not m_bFitSize Then Exit Sub
        With m_tblPanel
            ' The product is zero when either count is zero.
            If .RowCnt * .ClmCnt = 0 Then Exit Sub
            Me.SuspendLayout()
            pFitSizeH()
            pFitSizeV()
            Me.ResumeLayout()
        End With
    End Sub
#End Region
#End Region

End Class
End Namespace
