Imports Models

''' <summary>
''' The project jobs of the File and Project menus and the model manager, on a project with a
''' folder, a component and two behaviors; and the path and load rules they rest on.
''' </summary>
Public Class ProjectTests
    Implements IDisposable

    ''' <summary> Each test ends with its project closed, its changes dropped. </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If CMainCtrl.CurPrj IsNot Nothing Then FileMenu(CMainMnuRes.Inst.CLOSE_PROJECT, "")
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Clicks File > v_sItem, typing v_sPath into the file dialog(s) (v_sPath2 into a second one)
    ''' and answering message boxes with v_eBox. Returns the boxes seen.
    ''' </summary>
    Private Shared Function FileMenu(ByVal v_sItem As String, ByVal v_sPath As String, Optional ByVal v_sPath2 As String = "",
                                     Optional ByVal v_eBox As DialogResult = DialogResult.No) As List(Of String)
        Dim iDlg As Integer = 0
        Return WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, v_sItem).PerformClick(), v_eBox,
                           Sub(f)
                               Dim cmb As ComboBox = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                               If cmb Is Nothing Then
                                   f.DialogResult = v_eBox
                                   Return
                               End If
                               iDlg += 1
                               ' A dialog that comes back (the path was refused) is cancelled.
                               If iDlg > 2 Then
                                   f.DialogResult = DialogResult.Cancel
                                   Return
                               End If
                               cmb.Text = If(iDlg = 2 AndAlso v_sPath2 <> "", v_sPath2, v_sPath)
                               CType(f.AcceptButton, Button).PerformClick()
                           End Sub)
    End Function

    Private Shared Function TreeText(ByVal v_nds As TreeNodeCollection) As String
        Dim s As String = ""
        For Each nd As TreeNode In v_nds
            s &= nd.Text & "(" & nd.ImageKey & ")[" & TreeText(nd.Nodes) & "]"
        Next
        Return s
    End Function

    Private Const MDL_TREE As String = "p1(project)[Node(node)[Component(element)[Behavior(behavior)[]Behavior_1(behavior)[]]]]"
#End Region

#Region "Jobs"
    <Fact>
    Public Sub NewProject_WritesProjectFoldersAndOpensModelManager()
        Dim sDir As String = TempDir()
        FileMenu(CMainMnuRes.Inst.NEW_PROJECT, sDir & "/p1.mprj")

        Assert.Equal("p1", CMainCtrl.CurPrj.PrjNm)
        Assert.True(IO.File.Exists(sDir & "/p1.mprj"))
        Assert.True(IO.Directory.Exists(sDir & "/mdl/behavior"))
        Assert.True(IO.Directory.Exists(sDir & "/gen"))
        Assert.Equal("p1(project)[]", TreeText(Tree().Nodes))
        Assert.True(MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).Enabled)
        Assert.Equal(CMainCtrl.CurPrj.PrjFilePath, CMainCtrl.AppConfInfo.LastPrjPath)
    End Sub

    ''' <summary> Save Project, Close Project and Open from the recent-projects list. </summary>
    <Fact>
    Public Sub ModelManagerTree_SavedClosedAndReopenedFromRecentList()
        Dim sDir As String = TempDir()
        Dim sPath As String = NewPrj(sDir) & "/p1.mprj"
        Assert.Equal(MDL_TREE, TreeText(Tree().Nodes))

        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).PerformClick()
        Assert.True(IO.File.Exists(sDir & "/mdl/behavior/Node/Component.mdl"))
        Assert.Empty(WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.CLOSE_PROJECT).PerformClick()))
        Assert.Null(CMainCtrl.CurPrj)
        Assert.Empty(MainForm().MdiChildren)

        MenuPath(CMainMnuRes.Inst.FILE).DropDownItems.OfType(Of ToolStripItem)().First(Function(m) m.Text.StartsWith("&1 ")).PerformClick()
        Assert.Equal(MDL_TREE, TreeText(Tree().Nodes))
    End Sub

    <Fact>
    Public Sub OpenProject_DialogLoadsTree_BadFileGivesFailedToRead()
        Dim sDir As String = TempDir()
        Dim sPath As String = NewPrj(sDir) & "/p1.mprj"
        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).PerformClick()

        IO.File.WriteAllText(sDir & "/bad.mprj", "<ND><MDL_VERSION>040001</MDL_VERSION></ND>")
        Dim lstBox As List(Of String) = FileMenu(CMainMnuRes.Inst.OPEN_PROJECT, sDir & "/bad.mprj")
        Assert.Contains(CMainMsgRes.FAILED_TO_READ_PRJ, lstBox.Last())
        Assert.Null(CMainCtrl.CurPrj)

        FileMenu(CMainMnuRes.Inst.OPEN_PROJECT, sPath)
        Assert.Equal(MDL_TREE, TreeText(Tree().Nodes))
    End Sub

    <Fact>
    Public Sub NewProjectFromExisting_CopiesTreeUnderNewName()
        Dim sDir As String = TempDir()
        Dim sBase As String = NewPrj(sDir) & "/p1.mprj"
        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).PerformClick()

        FileMenu(CMainMnuRes.Inst.NEW_PRJ_FROM_PRJ, sBase, sDir & "/nf/p4.mprj")

        Assert.Equal("p4", CMainCtrl.CurPrj.PrjNm)
        Assert.True(IO.File.Exists(sDir & "/nf/p4.mprj"))
        Assert.True(IO.File.Exists(sDir & "/nf/mdl/behavior/Node/Component.mdl"))
        Assert.Equal(MDL_TREE.Replace("p1(", "p4("), TreeText(Tree().Nodes))
    End Sub

    ''' <summary>
    ''' A folder, component or behavior added beside one of its kind is named as a pasted one is,
    ''' so each has its own folder, file or function and all come back from Save and reopen.
    ''' </summary>
    <Fact>
    Public Sub ModelManager_AddedBesideSiblingsGetOwnNamesAndFiles()
        Dim sDir As String = NewPrj()
        TreeMenu(Tree().Nodes(0), "AddFolder")
        TreeMenu(Tree().Nodes(0).Nodes(0), "AddComponent")
        Dim fnAll As Func(Of TreeNodeCollection, IEnumerable(Of String)) = Nothing
        fnAll = Function(nds) nds.Cast(Of TreeNode)().SelectMany(Function(nd) fnAll(nd.Nodes).Concat({nd.FullPath}))
        Dim fnTree As Func(Of String) = Function() String.Join("|", fnAll(Tree().Nodes).OrderBy(Function(s) s, StringComparer.Ordinal))
        Const ALL As String = "p1|p1\Node|p1\Node\Component|p1\Node\Component\Behavior|p1\Node\Component\Behavior_1|p1\Node\Component_1|p1\Node_1"
        Assert.Equal(ALL, fnTree())

        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).PerformClick()
        Assert.True(IO.File.Exists(sDir & "/mdl/behavior/Node/Component_1.mdl") AndAlso IO.Directory.Exists(sDir & "/mdl/behavior/Node_1"))
        FileMenu(CMainMnuRes.Inst.CLOSE_PROJECT, "")
        FileMenu(CMainMnuRes.Inst.OPEN_PROJECT, sDir & "/p1.mprj")
        Assert.Equal(ALL, fnTree())
    End Sub

    ''' <summary>
    ''' Exit and Close Project: Cancel at a changed editor's own check, or No there and Cancel at
    ''' MODEL_CHANGED, keeps the project with its model manager.
    ''' </summary>
    <Fact>
    Public Sub CancelledExitOrCloseProject_KeepsModelManager()
        Dim frmMain As Main.FMain = MainForm()
        NewPrj()
        For Each sItem As String In {CMainMnuRes.Inst.EXIT_AP, CMainMnuRes.Inst.CLOSE_PROJECT}
            For Each eEditor As DialogResult In {DialogResult.Cancel, DialogResult.No}
                TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0), CComMnu.EMenu.EDIT)
                frmMain.MdiChildren.OfType(Of FrmComponent)().Single().Controls.Find("txtNameSpace", True)(0).Text = "ns_edit"
                Dim iBox As Integer = 0
                Dim lstBox As List(Of String) = WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, sItem).PerformClick(), v_answer:=
                    Sub(f)
                        iBox += 1
                        f.DialogResult = If(iBox = 1, eEditor, DialogResult.Cancel)
                    End Sub)
                Assert.Contains(CComMsgRes.DATA_MODIFIED, lstBox(0))
                If eEditor = DialogResult.No Then Assert.Contains(CMainMsgRes.MODEL_CHANGED, lstBox(1))
                Assert.False(frmMain.IsDisposed)
                Assert.NotNull(CMainCtrl.CurPrj)
                Assert.Single(frmMain.MdiChildren.OfType(Of FMdlMgr)())
            Next
        Next
    End Sub

    ''' <summary> A changed model asks MODEL_CHANGED: Cancel keeps the project, No closes it. </summary>
    <Fact>
    Public Sub CloseProject_ChangedModelAsks()
        NewPrj(TempDir())

        Dim lstBox As List(Of String) = FileMenu(CMainMnuRes.Inst.CLOSE_PROJECT, "", v_eBox:=DialogResult.Cancel)
        Assert.Contains(CMainMsgRes.MODEL_CHANGED, lstBox.Single())
        Assert.NotNull(CMainCtrl.CurPrj)

        FileMenu(CMainMnuRes.Inst.CLOSE_PROJECT, "", v_eBox:=DialogResult.No)
        Assert.Null(CMainCtrl.CurPrj)
        Assert.False(MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).Enabled)
    End Sub

    <Fact>
    Public Sub SaveModelAndSaveAs_WriteModelAndACopyThatOpens()
        Dim sDir As String = TempDir()
        NewPrj(sDir)

        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE_MODEL).PerformClick()
        Assert.True(IO.File.Exists(sDir & "/mdl/behavior/Node/Component.mdl"))
        Assert.False(CMainCtrl.CurPrj.MdlCtrl.IsMdlChanged())

        FileMenu(CMainMnuRes.Inst.SAVE_AS, sDir & "/as/p3.mprj")
        Assert.True(IO.File.Exists(sDir & "/as/mdl/behavior/Node/Component.mdl"))
        FileMenu(CMainMnuRes.Inst.OPEN_PROJECT, sDir & "/as/p3.mprj")
        Assert.Equal(MDL_TREE, TreeText(Tree().Nodes))
    End Sub

    ''' <summary> FPrjInfo: an empty name gives the code's message; OK rewrites the project file. </summary>
    <Fact>
    Public Sub ProjectConfiguration_EmptyNameRefused_OkRewritesFile()
        Dim sDir As String = TempDir()
        NewPrj(sDir)
        MenuPath(CComWordRes.Inst.PROJECT(), CMainMnuRes.Inst.PRJ_CONF).PerformClick()
        Dim frm As FPrjInfo = MainForm().MdiChildren.OfType(Of FPrjInfo)().Single()
        Dim btnOk As Button = frm.Controls.Find("btnOk", True)(0).Controls.OfType(Of Button)().Single()

        frm.Controls.Find("txtPrjNm", True)(0).Text = ""
        Dim lstBox As List(Of String) = WithDialogs(Sub() btnOk.PerformClick())
        Assert.Contains(Util.CMsgMgr.MakeMsg(CComMsgRes.NOT_INPUT, CMainWordRes.Inst.PRJ_NM, "", ""), lstBox.Single())
        Assert.False(frm.IsDisposed)

        frm.Controls.Find("txtPrjNm", True)(0).Text = "q1"
        btnOk.PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.False(IO.File.Exists(sDir & "/p1.mprj"))
        Assert.Contains("<PRJ_NM>q1</PRJ_NM>", IO.File.ReadAllText(sDir & "/q1.mprj"))
    End Sub

    ''' <summary> Copy/paste, delete, node options and element editors from the context menu. </summary>
    <Fact>
    Public Sub ModelManager_CopyPasteDeleteAndEditors()
        Dim sDir As String = TempDir()
        NewPrj(sDir)
        Dim ndFolder As TreeNode = Tree().Nodes(0).Nodes(0)

        TreeMenu(ndFolder.Nodes(0), CComMnu.EMenu.COPY)
        TreeMenu(ndFolder, CComMnu.EMenu.PASTE)
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0).Nodes(0), CComMnu.EMenu.COPY)
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(1), CComMnu.EMenu.PASTE)
        Dim ndCopy As TreeNode = Tree().Nodes(0).Nodes(0).Nodes(1)
        Assert.Equal("Component_1", ndCopy.Text)
        Assert.Equal("Behavior(behavior)[]Behavior_1(behavior)[]Behavior_2(behavior)[]", TreeText(ndCopy.Nodes))
        ' The pasted component's behaviors are generated as the others are.
        Assert.Contains(CMainMsgRes.GEN_SRC_SUCCESS, WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.GEN, CMainMnuRes.Inst.GEN_SRC_CODE).PerformClick()).Single())
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(1), CComMnu.EMenu.DELETE)
        Assert.Equal(MDL_TREE, TreeText(Tree().Nodes))

        TreeMenu(Tree().Nodes(0).Nodes(0), "Option")
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0), CComMnu.EMenu.EDIT)
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0).Nodes(1), CComMnu.EMenu.EDIT)
        Assert.Equal({"FEffector", "FrmComponent", "FrmBehavior"},
                     MainForm().MdiChildren.Select(Function(f) f.GetType().Name).Where(Function(s) s <> "FMdlMgr").ToArray())
    End Sub
#End Region

#Region "Rules"
    ''' <summary>
    ''' A path ending in the extension is the project file; any other path is the project folder,
    ''' named by its last element. ResetInfo keeps the command lists unless told to clear them.
    ''' </summary>
    <Fact>
    Public Sub ResetInfo_FilePathOrFolderPath()
        MainForm()
        Dim sDir As String = TempDir()
        Dim infPrj As New CPrjInfo()

        infPrj.ResetInfo(sDir & "/a.mprj", True)
        Assert.Equal({"a", "a.mprj", sDir, "a"}, {infPrj.PrjNm, infPrj.PrjFileNm, infPrj.PrjDirPath, infPrj.GenFileNm})
        Assert.True(IO.Directory.Exists(sDir & "/mdl") AndAlso IO.Directory.Exists(sDir & "/gen"))

        infPrj.BuildCmdList.Add("make")
        infPrj.ResetInfo(sDir & "/b", False)
        Assert.Equal({"b", "b.mprj", sDir & "/b"}, {infPrj.PrjNm, infPrj.PrjFileNm, infPrj.PrjDirPath})
        Assert.True(IO.Directory.Exists(sDir & "/b/mdl"))
        Assert.Equal(1, infPrj.BuildCmdList.Count)

        infPrj.ChangePath(sDir & "/c.mprj")
        Assert.Equal({"c", "c.mprj"}, {infPrj.PrjNm, infPrj.PrjFileNm})
        infPrj.ResetInfo(sDir & "/c.mprj", True)
        Assert.Equal(0, infPrj.BuildCmdList.Count)
    End Sub

    ''' <summary>
    ''' LoadConf takes the folder and file name from where the file lies, and the document, memo
    ''' and shared-project settings that StoreConf wrote; a file without PRJ_NM is refused. The
    ''' default model loads and says so.
    ''' </summary>
    <Fact>
    Public Sub LoadConf_TakesRealLocationAndStoredSettings_MissingNameFails()
        MainForm()
        Dim sDir As String = TempDir()
        Dim infPrj As New CPrjInfo()
        infPrj.ResetInfo(sDir & "/a.mprj", True)
        infPrj.DocPath = "doc"
        infPrj.GenDocForFixPath = True
        infPrj.OutputMemoOfLogic = True
        infPrj.IsSharedPrj = True
        infPrj.SharedPrjPath = sDir & "/s.mprj"
        infPrj.LocalEditorNm = "me"
        infPrj.UpdateTime = "t1"
        infPrj.StoreConf()
        Assert.True(infPrj.LoadDefMdl())
        IO.Directory.CreateDirectory(sDir & "/moved")
        IO.File.Copy(sDir & "/a.mprj", sDir & "/moved/z.mprj")

        Dim infLoad As New CPrjInfo()
        Assert.True(infLoad.LoadConf(sDir & "/moved/z.mprj"))
        Assert.Equal({"a", "z.mprj", sDir & "/moved"}, {infLoad.PrjNm, infLoad.PrjFileNm, infLoad.PrjDirPath})
        Assert.Equal(New Object() {"doc", True, True, True, sDir & "/s.mprj", "me", "t1"},
                     New Object() {infLoad.DocPath, infLoad.GenDocForFixPath, infLoad.OutputMemoOfLogic, infLoad.IsSharedPrj,
                                   infLoad.SharedPrjPath, infLoad.LocalEditorNm, infLoad.UpdateTime})

        IO.File.WriteAllText(sDir & "/noname.mprj", IO.File.ReadAllText(sDir & "/a.mprj").Replace("<PRJ_NM>a</PRJ_NM>", ""))
        Assert.False(New CPrjInfo().LoadConf(sDir & "/noname.mprj"))
    End Sub
#End Region

End Class
