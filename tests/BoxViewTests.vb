Imports BoxView

''' <summary>
''' BoxView's linking of an arrow end to a box (CElmMgr overlap check through CElmBox.LinkArrows),
''' and a table filled row by row.
''' </summary>
Public Class BoxViewTests

    <Fact>
    Public Sub OverlapChk_LinksArrowEndToBoxAndBreaksItWhenMoved()
        Using fld As New TField
            fld.OverlapChkMode = TField.EOverlapChkMode.LINK_AND_CONTAIN
            Dim blk As New CElmBox
            blk.Rect = New Rectangle(100, 100, 80, 40)
            fld.AddItem(blk)
            Dim arw As New CElmLine
            arw.PointUpdate(New Point() {New Point(10, 10), New Point(120, 120)})
            fld.AddItem(arw)

            fld.OverlapChk(blk)
            Assert.Equal(1, blk.LinkArrows(TField.EArrowLinkEdge.EndOfArrow).Count)
            Assert.Equal(0, blk.LinkArrows(TField.EArrowLinkEdge.StartOfArrow).Count)

            blk.Rect = New Rectangle(300, 300, 80, 40)
            fld.OverlapChk(blk)
            Assert.Equal(0, blk.LinkArrows(TField.EArrowLinkEdge.EndOfArrow).Count)
        End Using
    End Sub

    ''' <summary> A table filled by InitTbl and SetRow, with one cell aligned, draws. </summary>
    <Fact>
    Public Sub CElmTable_FilledByInitTblAndSetRow_Draws()
        Dim tbl As New CElmTable
        tbl.InitTbl(2, 2)
        tbl.SetRow(0, {"a", "b"})
        tbl.SetAlign(1, 1, CElmTable.ETextAlign.MIDDLE_CENTER)
        Using bmp As New Bitmap(300, 200), g As Graphics = Graphics.FromImage(bmp)
            tbl.DrawUpdate(g)
        End Using
    End Sub

End Class
