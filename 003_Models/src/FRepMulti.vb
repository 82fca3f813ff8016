' A window for replacing many strings at once, where each grid row holds a search string and its
' replacement. The rows go to CMainCtrl.ReplaceString as one list. They can also be loaded from or
' saved to a text file with one "search=replace" pair per line. Resizing stretches the grid to
' fill the window and splits its width evenly between the two columns.
Imports System.IO
Imports System.Text
Imports Util

Public Class FRepMulti

    ''' <summary>
    ''' Builds the two editable columns, search at index 0 and replacement at index 1, which the
    ''' other handlers read by position.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        With CMainWordRes.Inst
            pSetFormTitle(.REPLACE_OF_STRING)
            lblFromFile.Text = .INPUT_FROM_FILE
            lblToFile.Text = .OUTPUT_TO_FILE
        End With

        With grdRepList
            .GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
            .ClearClm()
            .AddTextClm("SRCH", CMainWordRes.Inst.SEARCH_STRING, 100, False)
            .AddTextClm("REP", CMainWordRes.Inst.REPLACE_STRING, 100, False)
            pGridResize()
        End With
    End Sub

    '=========================================================
    '置換処理
    Private Sub btnReplace_BtnClick(ByVal sender As Object) Handles btnReplace.BtnClick

        Dim oList As New CListStr
        Dim sSearch, sReplace As String
        With grdRepList
            ' RowCnt counts the grid's new row, so stopping one short collects every entered row.
            For iIdx As Integer = 0 To .RowCnt - 1 - 1
                sSearch = .CellStr(iIdx, 0)
                sReplace = .CellStr(iIdx, 1)
                ' Rows with an empty search string are skipped. A row with only a replacement
                ' therefore has no effect.
                If 0 < sSearch.Length Then
                    oList.Add(sSearch, sReplace)
                End If
            Next
        End With

        CMainCtrl.ReplaceString(oList)
    End Sub

    '=========================================================
    'ファイル入出力
    Private Sub btnFromFile_BtnClick(ByVal sender As Object) Handles btnFromFile.BtnClick
        Dim sInDesc As String = CMainWordRes.Inst.INPUT_FROM_FILE
        Dim sFilePath As String = CComAp.GetPathByDlg(True, sInDesc, "", "", "")
        If sFilePath.Length = 0 = True Then Exit Sub

        With grdRepList
            ' Loading replaces the grid contents rather than adding to them.
            .Clear()
            Dim oSr As StreamReader = CFileIo.Inst.CreateReadStream(sFilePath)
            Dim sLine As String = oSr.ReadLine
            While IsNothing(sLine) = False
                ' Empty lines are skipped before the "=" check.
                If 0 < sLine.Length Then
                    Dim asCell(2 - 1) As String
                    ' Lines without "=" are ignored; "a=b=c" loads as search "a" and replacement
                    ' "b=c".
                    If 0 <= sLine.IndexOf("=") Then
                        Dim aL As String() = sLine.Split(New Char() {"="c}, 2)
                        asCell(0) = aL(0)
                        asCell(1) = aL(1)
                        .AddData(asCell)
                    End If
                End If
                sLine = oSr.ReadLine
            End While
            ' The stream is closed only after every line has been read.
            oSr.Close()
        End With
    End Sub
    Private Sub btnToFile_BtnClick(ByVal sender As Object) Handles btnToFile.BtnClick
        Dim sOutDesc As String = CMainWordRes.Inst.OUTPUT_TO_FILE
        Dim sFilePath As String = CComAp.GetPathByDlg(False, sOutDesc, "", "", "")
        If sFilePath.Length = 0 = True Then Exit Sub

        Dim sToFileConts As New StringBuilder

        With grdRepList
            ' Unlike the replace button, saving writes every entered row, including rows whose
            ' search string is empty.
            For iIdx As Integer = 0 To .RowCnt - 1 - 1
                Dim sSearch As String = .CellStr(iIdx, 0)
                Dim sReplace As String = .CellStr(iIdx, 1)
                sToFileConts.AppendLine(sSearch & "=" & sReplace)
            Next
        End With

        CFileIo.Inst.WriteFileConts(sFilePath, sToFileConts.ToString(), False)
    End Sub

    '=========================================================
    'リサイズ
    Private Sub FMainRepMulti_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pGridResize()

        With btnReplace
            ' Keeps the button pinned 2 pixels from the right edge.
            .Left = Me.ClientSize.Width - .Width - 2
        End With
    End Sub
    Private Sub pGridResize()
        With grdRepList
            ' The grid keeps its top-left position and grows to leave a 2-pixel margin on the
            ' right and bottom.
            .Width = Me.ClientSize.Width - .Left - 2
            .Height = Me.ClientSize.Height - .Top - 2
            ' Column widths are set only once pLoadRes has added the columns.
            If 0 <> .ClmCnt Then
                ' Twenty pixels are held back before halving. A 420-pixel grid gives each column
                ' 200.
                Dim iWid As Integer = CInt((.Width - 20) / 2)
                .ClmWidth(0) = iWid
                .ClmWidth(1) = iWid
            End If
        End With
    End Sub
End Class
