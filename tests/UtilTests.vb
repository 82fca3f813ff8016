Imports Util

''' <summary>
''' TTxtBase's search highlight and its restore through TCtrlBase, and CList's changes at its end.
''' </summary>
Public Class UtilTests

    <Fact>
    Public Sub TTxtBase_HighlightThenClearRestoresColours()
        Using txt As New TTxtBase
            Dim oCtrl As TCtrlBase = txt
            txt.Text = "abc"
            Dim clrBack As Color = txt.TextBackColor

            oCtrl.HighlightAndFocus()
            Assert.NotEqual(clrBack, txt.TextBackColor)

            oCtrl.ClearHighlight()
            Assert.Equal(clrBack, txt.TextBackColor)
            Assert.Equal("abc", oCtrl.Text)
        End Using
    End Sub

    ''' <summary> Exchanging, swapping and moving at the list's end keep every item and its key. </summary>
    <Fact>
    Public Sub CList_ChangesAtTheEndKeepEveryItem()
        Dim lst As New CList
        lst.Add("a", "a") : lst.Add("b", "b") : lst.Add("c", "c")
        lst.ExchangeDt(2, "x", "x")
        lst.SwapItem(0, 2)
        Assert.Equal("a", lst.Item("a"))
        lst.MoveItemNext("b")
        Assert.Equal({"x", "a", "b"}, lst.MakeAry())
    End Sub

End Class
