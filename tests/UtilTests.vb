Imports Util

''' <summary>
''' TTxtBase's search highlight and its restore through TCtrlBase.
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

End Class
