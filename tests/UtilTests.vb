Imports Util

''' <summary>
''' TTxtBase's search highlight and its restore through TCtrlBase, CList's changes at its end, a
''' one-child group read back by CXml, a folder removed with its subfolders, and a log file shared
''' by two categories.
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

    ''' <summary> A group saved with a single child reads back with that child found by its name. </summary>
    <Fact>
    Public Sub CXml_GroupWithOneChildFoundByName()
        Dim ndRoot As New CXml.NodeGroup("ND")
        ndRoot.AddGroup("PROP").AddData("FLAG", "True")
        Dim sPath As String = TempDir() & ".xml"
        Dim oXml As New CXml
        oXml.RootNode = ndRoot
        Assert.True(oXml.StoreDataAs(sPath))

        Dim ndProp As CXml.NodeTree = CType(CXml.Load(sPath).GetChild("PROP"), CXml.NodeTree)
        Assert.True(ndProp.GetChildValAsBool("FLAG"))
    End Sub

    ''' <summary> A folder holding subfolders is removed with them. </summary>
    <Fact>
    Public Sub DelDirRecursive_RemovesTheFolderAndItsSubfolders()
        Dim sDir As String = TempDir()
        IO.Directory.CreateDirectory(sDir & "/sub/sub2")
        IO.File.WriteAllText(sDir & "/sub/f.txt", "x")
        CFileIo.Inst.DelDirRecursive(sDir)
        Assert.False(IO.Directory.Exists(sDir))
    End Sub

    ''' <summary> Two categories configured with the same file both write to it. </summary>
    <Fact>
    Public Sub CLogMgr_CategoriesSharingAFileBothWrite()
        Dim sDir As String = TempDir()
        IO.Directory.CreateDirectory(sDir)
        Dim sLog As String = sDir & "/shared.log"
        IO.File.WriteAllText(sDir & "/conf.xml", "<LOG_CONF>" &
            "<LOGGER><CATEGORY>ALL</CATEGORY><LEVEL>3</LEVEL><OUT_PATH>" & sLog & "</OUT_PATH></LOGGER>" &
            "<LOGGER><CATEGORY>A</CATEGORY><LEVEL>3</LEVEL><OUT_PATH>" & sLog & "</OUT_PATH></LOGGER></LOG_CONF>")
        CLogMgr.Init(sDir & "/conf.xml")
        CLogMgr.GetLogger("A").DmpWarn("msgA", Me)
        CLogMgr.GetLogger("B").DmpWarn("msgTop", Me)

        Using rdr As New IO.StreamReader(New IO.FileStream(sLog, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Dim sText As String = rdr.ReadToEnd()
            Assert.Contains("msgA", sText)
            Assert.Contains("msgTop", sText)
        End Using
    End Sub

End Class
