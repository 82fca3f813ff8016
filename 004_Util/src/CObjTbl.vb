' Holds a two-dimensional grid of object cells as a list of row lists, with m_iClmCnt recording
' the width that every row is kept at. Row operations touch only the outer list, and they build
' each new row already padded with Nothing to the current width. Column operations change the
' counter and then walk every row, so all rows stay as wide as the counter says. Cells are read
' and written through the default Val property, row first and then column. ResetTbl rebuilds an
' empty grid of a given size by calling Clear, AddClm and AddRow in that order.
Imports System
Imports System.Windows.Forms

Public Class CObjTbl
    '-------------------------------------------------------------------------------
    ' メンバー変数宣言

    Private m_lstRow As CList           ' 行リスト
    ''' <summary>
    ''' Width that every row list is kept at; AddClm, InsertClm and RemoveClm change it together
    ''' with the rows, and AddRow and InsertRow read it to size new rows.
    ''' </summary>
    Private m_iClmCnt As Integer        ' 列数

    '-------------------------------------------------------------------------------
    ' コンストラクタ

    Public Sub New()
        m_lstRow = New CList()
        m_iClmCnt = 0
    End Sub

    '-------------------------------------------------------------------------------
    ' 行数を取得します

    Public ReadOnly Property RowCnt() As Integer
        Get
            Return m_lstRow.Count
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' 列数を取得します

    Public ReadOnly Property ClmCnt() As Integer
        Get
            Return m_iClmCnt
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' 指定された行列の値を設定or取得します

    Default Public Property Val(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object

        Get
            ' The row entry is cast to CList before the column index is applied, so the lookup is
            ' always row first, then column.
            Return CType(m_lstRow(v_iRow), CList)(v_iClm)
        End Get

        Set(ByVal Value As Object)
            CType(m_lstRow(v_iRow), CList)(v_iClm) = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' テーブルの行数・列数によりテーブルをリセットします
    ' (テーブル内容は全て消されます)

    Public Sub ResetTbl(ByVal v_iRow As Integer, ByVal v_iClm As Integer)

        ' Clearing first drops all old rows and resets the width to 0, so the sizes given here are
        ' absolute rather than added to the current ones.
        Call Me.Clear()

        Dim iClmLoopCnt As Integer
        ' Columns are added while there are no rows, which only raises the counter; each AddRow
        ' below then creates a row already v_iClm cells wide. Example: ResetTbl(2, 3) gives RowCnt
        ' 2 and ClmCnt 3, with all six cells Nothing. A zero or negative count skips its loop.
        For iClmLoopCnt = 0 To v_iClm - 1
            Call Me.AddClm()
        Next

        Dim iRowLoopCnt As Integer
        For iRowLoopCnt = 0 To v_iRow - 1
            Call Me.AddRow()
        Next
    End Sub

    '-------------------------------------------------------------------------------
    ' テーブルをクリアします

    Public Sub Clear()

        m_iClmCnt = 0

        Dim objRowList As CList
        For Each objRowList In m_lstRow
            ' Each row is emptied before the outer list is cleared, so any other holder of a row's
            ' CList also sees it empty.
            objRowList.Clear()
        Next

        m_lstRow.Clear()
    End Sub

    '-------------------------------------------------------------------------------
    ' v_oItemを含む行列を取得する
    ' <ARGS>
    '   v_oItem   : 取得するItem
    '  Return     : 取得結果(上手く取得できない場合NULL)

    Public Function GetCell(ByVal v_oItem As Object) As CCellPos

        Dim iRowIdx As Integer
        Dim iClmIdx As Integer
        Dim objRowList As CList
        Dim objClmItem As Object

        ' Scans row by row, left to right, and returns only the first match. Equals is called on
        ' v_oItem, so an empty cell is passed to it as Nothing. Returns Nothing when no cell
        ' matches.
        For iRowIdx = 0 To m_lstRow.Count - 1
            objRowList = m_lstRow(iRowIdx)

            For iClmIdx = 0 To objRowList.Count - 1
                objClmItem = objRowList(iClmIdx)
                If v_oItem.Equals(objClmItem) Then
                    Return New CCellPos(iRowIdx, iClmIdx)
                End If
            Next
        Next

        Return Nothing
    End Function

    '-------------------------------------------------------------------------------
    ' 行を追加します

    Public Sub AddRow()

        Dim lstNewRow As New CList()

        Dim iClmLoopCnt As Integer
        For iClmLoopCnt = 0 To m_iClmCnt - 1
            ' Pads the new row with one Nothing per column so it matches the width of the existing
            ' rows; with zero columns the row is an empty list.
            lstNewRow.Add(Nothing, Nothing)
        Next

        m_lstRow.Add(lstNewRow, Nothing)
    End Sub

    '-------------------------------------------------------------------------------
    ' 指定位置に行を挿入します

    Public Sub InsertRow(ByVal v_iIdx As Integer)

        Dim lstNewRow As New CList()

        Dim iClmLoopCnt As Integer
        For iClmLoopCnt = 0 To m_iClmCnt - 1
            lstNewRow.Add(Nothing, Nothing)
        Next

        ' Same padding as AddRow; the only difference is that the new row goes in at v_iIdx
        ' instead of at the end.
        m_lstRow.InsertTo(v_iIdx, lstNewRow, Nothing)
    End Sub

    '-------------------------------------------------------------------------------
    ' 列を追加します

    Public Sub AddClm()

        ' The counter is raised even when there are no rows, so rows added later also get the new
        ' column.
        m_iClmCnt += 1

        Dim objRowList As CList
        For Each objRowList In m_lstRow
            objRowList.Add(Nothing, Nothing)
        Next
    End Sub

    '-------------------------------------------------------------------------------
    ' 指定位置に列を挿入します

    Public Sub InsertClm(ByVal v_iIdx As Integer)

        m_iClmCnt += 1

        Dim objRowList As CList
        For Each objRowList In m_lstRow
            ' Every row receives a Nothing cell at v_iIdx, which keeps all rows at the new width.
            objRowList.InsertTo(v_iIdx, Nothing, Nothing)
        Next
    End Sub

    '-------------------------------------------------------------------------------
    ' 指定の行を削除します

    Public Sub RemoveRow(ByVal v_iRow As Integer)

        ' Only the outer list changes; the column count stays as it is.
        m_lstRow.Remove(v_iRow)
    End Sub

    '-------------------------------------------------------------------------------
    ' 指定の列を削除します

    Public Sub RemoveClm(ByVal v_iClm As Integer)

        ' The counter drops even when the table has no rows, so rows added later are one cell
        ' narrower.
        m_iClmCnt -= 1

        Dim objRowList As CList
        For Each objRowList In m_lstRow
            objRowList.Remove(v_iClm)
        Next
    End Sub

    '-------------------------------------------------------------------------------
    ' Rowを入れ替えます

    Public Sub SwapRow(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)

        ' Swaps whole row lists, so the cells move together with their rows.
        m_lstRow.SwapItem(v_iRow1, v_iRow2)
    End Sub

    '-------------------------------------------------------------------------------
    ' 列を入れ替えます

    Public Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)

        Dim objRowList As CList
        For Each objRowList In m_lstRow
            ' Swaps the two cells in every row, which exchanges whole columns.
            objRowList.SwapItem(v_iClm1, v_iClm2)
        Next
    End Sub

End Class
