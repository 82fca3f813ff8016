''' <summary>
''' Holds a rectangular table of strings as a list of per-row String arrays, with one recorded
''' column count that the row and column operations keep in step. Rows are created blank-filled,
''' added from caller arrays, or parsed from delimited lines by SetFromStrAry, and MakeStrAry turns
''' them back into delimited lines. Column insertion and removal rebuild every row array, while row
''' operations only change the list. Methods ending in Ref share the stored array with the caller,
''' so edits through it change the table directly; the other variants pass through
''' CCommon.CopyStrAry instead.
''' </summary>
Public Class CStrTbl

    Private m_lstRow As CList
    ''' <summary>
    ''' Width used for new blank rows and for column edits; AddRowRef overwrites it with each added
    ''' row's length, so rows of differing length leave it matching only the last row added.
    ''' </summary>
    Private m_iClmCnt As Integer

    Public Sub New()
        m_lstRow = New CList
        m_iClmCnt = 0
    End Sub

    Public ReadOnly Property RowCnt As Integer
        Get
            Return m_lstRow.Count
        End Get
    End Property
    Public ReadOnly Property ClmCnt As Integer
        Get
            Return m_iClmCnt
        End Get
    End Property

    ''' <summary>
    ''' Default indexed property, so tbl(r, c) reads or writes a cell of the stored row array in
    ''' place; a column index outside the row throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Val(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
        Get
            Return DirectCast(m_lstRow.Item(v_iRow), String())(v_iClm)
        End Get
        Set(ByVal value As String)
            DirectCast(m_lstRow.Item(v_iRow), String())(v_iClm) = value
        End Set
    End Property

    Public Sub Clear()
        m_iClmCnt = 0
        m_lstRow.Clear()
    End Sub
    ''' <summary>
    ''' Replaces the contents with a blank table: ResetTbl(2, 3) gives two rows of three empty
    ''' strings each and ClmCnt 3. With zero rows, ClmCnt is still set to the given count.
    ''' </summary>
    Public Sub ResetTbl(ByVal v_iRowCnt As Integer, ByVal v_iClmCnt As Integer)
        Clear()

        m_iClmCnt = v_iClmCnt
        For iRow As Integer = 0 To v_iRowCnt - 1
            Dim saRow(v_iClmCnt - 1) As String
            For iClm As Integer = 0 To v_iClmCnt - 1
                saRow(iClm) = ""
            Next

            AddRowRef(saRow)
        Next
    End Sub

    Public Sub AddRow()
        ' The upper bound ClmCnt - 1 gives the new row exactly ClmCnt cells; with ClmCnt 0 it is
        ' an empty array.
        Dim saRow(ClmCnt - 1) As String

        For i As Integer = 0 To ClmCnt - 1
            saRow(i) = ""
        Next
        AddRowRef(saRow)
    End Sub
    ''' <summary>
    ''' Inserts a blank row before position v_iRow via CList.InsertTo; unlike AddRow, this leaves
    ''' the column count alone.
    ''' </summary>
    Public Sub InsertRow(ByVal v_iRow As Integer)
        Dim saRow(ClmCnt - 1) As String

        For i As Integer = 0 To ClmCnt - 1
            saRow(i) = ""
        Next
        m_lstRow.InsertTo(v_iRow, saRow, Nothing)
    End Sub

    ''' <summary>
    ''' Appending a column means inserting at index ClmCnt, just past the last column.
    ''' </summary>
    Public Sub AddClm()
        InsertClm(ClmCnt)
    End Sub
    ''' <summary>
    ''' Rebuilds each row one cell longer: cells before v_iClm are copied as they are, the new cell
    ''' gets an empty string, and the rest shift right by one. For example, row {a,b,c} with v_iClm
    ''' 1 becomes {a,"",b,c}. ClmCnt is incremented only after every row is done, because the loop
    ''' sizes each row from its old value.
    ''' </summary>
    Public Sub InsertClm(ByVal v_iClm As Integer)
        With m_lstRow
            For iRow As Integer = 0 To .Count - 1
                Dim saRow(ClmCnt) As String
                Dim saOrgRow() As String = .Item(iRow)

                For i As Integer = 0 To v_iClm - 1
                    saRow(i) = saOrgRow(i)
                Next

                '追加列
                saRow(v_iClm) = ""

                For i As Integer = v_iClm + 1 To ClmCnt
                    saRow(i) = saOrgRow(i - 1)
                Next

                .Item(iRow) = saRow
            Next
            m_iClmCnt += 1
        End With
    End Sub

    Public Sub RemoveRow(ByVal v_iRow As Integer)
        m_lstRow.Remove(v_iRow)
    End Sub

    ''' <summary>
    ''' Rebuilds each row one cell shorter by copying the cells left of v_iClm and shifting the
    ''' cells to its right down one place, e.g. {a,b,c} with v_iClm 1 becomes {a,c}; ClmCnt drops by
    ''' one afterwards.
    ''' </summary>
    Public Sub RemoveClm(ByVal v_iClm As Integer)
        With m_lstRow
            For iRow As Integer = 0 To .Count - 1
                Dim saRow(ClmCnt - 1 - 1) As String
                Dim saOrgRow() As String = .Item(iRow)

                For i As Integer = 0 To v_iClm - 1
                    saRow(i) = saOrgRow(i)
                Next

                For i As Integer = v_iClm + 1 To ClmCnt - 1
                    saRow(i - 1) = saOrgRow(i)
                Next

                .Item(iRow) = saRow
            Next
            m_iClmCnt -= 1
        End With
    End Sub

    Public Sub AddRow(ByVal v_saRow() As String)
        AddRowRef(CCommon.CopyStrAry(v_saRow))
    End Sub
    ''' <summary>
    ''' Stores the given array itself, so later changes to the caller's array show in the table; it
    ''' also resets ClmCnt to this row's length.
    ''' </summary>
    Public Sub AddRowRef(ByVal v_saRow() As String)
        m_iClmCnt = v_saRow.Length
        m_lstRow.Add(v_saRow, Nothing)
    End Sub

    Public Function GetRow(ByVal v_iRow As Integer) As String()
        Return CCommon.CopyStrAry(m_lstRow.Item(v_iRow))
    End Function
    Public Function GetRowRef(ByVal v_iRow As Integer) As String()
        Return m_lstRow.Item(v_iRow)
    End Function

    Public Sub SwapRow(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)
        m_lstRow.SwapItem(v_iRow1, v_iRow2)
    End Sub

    ''' <summary>
    ''' Swaps the two cells in every row in place, working directly on the stored arrays; ClmCnt is
    ''' unchanged.
    ''' </summary>
    Public Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)
        Dim v_sTemp As String

        For Each saRow() As String In m_lstRow
            v_sTemp = saRow(v_iClm1)
            saRow(v_iClm1) = saRow(v_iClm2)
            saRow(v_iClm2) = v_sTemp
        Next
    End Sub

    ''' <summary>
    ''' Clears the target, then refills it row by row through GetRow and AddRow. Setting the column
    ''' count explicitly keeps the source's width in the target even when the source has no rows;
    ''' when rows exist, AddRow sets it again anyway.
    ''' </summary>
    Public Sub Copy(ByVal v_oToTbl As CStrTbl)
        Dim saRow() As String

        v_oToTbl.Clear()
        v_oToTbl.m_iClmCnt = m_iClmCnt
        For i As Integer = 0 To RowCnt - 1
            saRow = GetRow(i)
            v_oToTbl.AddRow(saRow)
        Next
    End Sub

    ''' <summary>
    ''' Splits each line with CCommon.SplitByStr and appends the pieces as a row; an empty delimiter
    ''' falls back to a comma. Existing rows are kept, not cleared.
    ''' </summary>
    Public Sub SetFromStrAry(ByVal v_saDataAry() As String, ByVal v_sDlmt As String)
        Dim sDlmt As String = ","
        If v_sDlmt.Length > 0 Then
            sDlmt = v_sDlmt
        End If

        For i As Integer = 0 To v_saDataAry.Length - 1
            Dim saClmAry() As String = CCommon.SplitByStr(v_saDataAry(i), sDlmt)
            If i = 0 Then
                m_iClmCnt = saClmAry.Length
            End If

            AddRow(saClmAry)
        Next
    End Sub
    ''' <summary>
    ''' Joins each row's cells with the delimiter (a comma when it is empty), giving one string per
    ''' row; with no rows, the result is an empty array.
    ''' </summary>
    Public Function MakeStrAry(ByVal v_sDlmt As String) As String()
        Dim sDlmt As String = ","
        If v_sDlmt.Length > 0 Then
            sDlmt = v_sDlmt
        End If

        Dim saDataAry(RowCnt - 1) As String
        For i As Integer = 0 To RowCnt - 1
            saDataAry(i) = Join(GetRowRef(i), sDlmt)
        Next

        Return saDataAry
    End Function

    ''' <summary>
    ''' Collects column v_iClm from every row, top to bottom, through the default Val property.
    ''' </summary>
    Public Function MakeClmStrAry(ByVal v_iClm As Integer) As String()
        Dim saClm(RowCnt - 1) As String

        For i As Integer = 0 To RowCnt - 1
            saClm(i) = Val(i, v_iClm)
        Next

        Return saClm
    End Function

    ''' <summary>
    ''' Tables with different row counts are unequal at once; otherwise rows are compared pairwise
    ''' in order with CCommon.ChkStrAryEqual, and the first mismatch returns False.
    ''' </summary>
    Public Function ChkEqual(ByVal v_tblTarget As CStrTbl) As Boolean
        With v_tblTarget
            If .RowCnt <> RowCnt Then Return False

            For i As Integer = 0 To .RowCnt - 1
                .GetRowRef(i)
                GetRowRef(i)
                If CCommon.ChkStrAryEqual(.GetRowRef(i), GetRowRef(i)) = False Then Return False
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Works like the other ChkEqual, except that v_iExceptIdx is passed on to
    ''' CCommon.ChkStrAryEqual with each row pair.
    ''' </summary>
    Public Function ChkEqual(ByVal v_tblTarget As CStrTbl, ByVal v_iExceptIdx As Integer) As Boolean
        With v_tblTarget
            If .RowCnt <> RowCnt Then Return False

            For i As Integer = 0 To .RowCnt - 1
                .GetRowRef(i)
                GetRowRef(i)
                If CCommon.ChkStrAryEqual(.GetRowRef(i), GetRowRef(i), v_iExceptIdx) = False Then Return False
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Returns the first row whose cell in column v_iClm equals v_sVal, as produced by GetRow, or
    ''' Nothing if no row matches.
    ''' </summary>
    Public Function SearchRow(ByVal v_iClm As Integer, ByVal v_sVal As String) As String()
        With m_lstRow
            For i As Integer = 0 To .Count - 1
                If DirectCast(.Item(i), String())(v_iClm) = v_sVal Then
                    Return GetRow(i)
                End If
            Next
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' A row matches when its leading cells equal the pattern; the first empty pattern entry ends
    ''' the comparison, so {"x","","y"} tests only column 0, and a pattern whose first entry is
    ''' empty matches the first row.
    ''' </summary>
    Public Function SearchRow(ByVal v_saPttrn() As String) As String()
        With m_lstRow
            For i As Integer = 0 To .Count - 1
                Dim saRow() As String = .Item(i)
                Dim bHit As Boolean = True
                For j As Integer = 0 To v_saPttrn.Length - 1
                    If v_saPttrn(j).Length = 0 Then Exit For
                    If saRow(j) <> v_saPttrn(j) Then
                        bHit = False
                        Exit For
                    End If
                Next
                If bHit = True Then Return GetRow(i)
            Next
        End With
        Return Nothing
    End Function

End Class
