''' <summary>
''' Search box of the list forms. The input, split at blanks, is handed on as the search keys when
''' Enter is pressed or the button is clicked; an empty input gives an empty key array.
''' </summary>
Public Class TComSearch

    Public Event SearchKeySet(ByVal v_saKeys() As String)

    ''' <summary>
    ''' For example, "abc  de" gives the keys "abc" and "de"; full-width blanks separate keys too.
    ''' </summary>
    Private Sub pSetSearchKey()
        Dim saKeys() As String = txtKey.Text.Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
        RaiseEvent SearchKeySet(saKeys)
    End Sub

    Private Sub btnSearch_BtnClick(ByVal sender As Object) Handles btnSearch.BtnClick
        pSetSearchKey()
    End Sub

    Private Sub txtKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKey.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            pSetSearchKey()
        End If
    End Sub

End Class
