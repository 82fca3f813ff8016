Imports System.IO
Imports Models
Imports Models.Mdl
Imports Models.Mdl.Behavior

''' <summary>
''' Issue 5 through the first commit's classes: FBaseEdit's OK, Cancel and modified-close rules,
''' FComListView's double-click, and a component's .mdl file store and load.
''' </summary>
Public Class ModelsTests

    <Fact>
    Public Sub FApOption_OkUpdatesStoresAndClosesCancelOnlyCloses()
        TestApp.MainForm()
        Dim oConf As CApConf = CMainCtrl.AppConfInfo
        Dim sTitleBy As String = oConf.GetVal("TITLE_BY", "Comment")
        Dim bTitleByDscn As Boolean = CMainCtrl.TitleByDscn
        Dim sEnvPath As String = CMainCtrl.GetWithUserLocalPath(CMainFileRes.Inst.APP_ENV_PATH).Replace("\"c, "/"c)
        Try
            Dim frm As FApOption = pOpenApOption()
            Dim iDone As Integer = 0
            AddHandler frm.UpdateDone, Sub(f) iDone += 1
            CType(pFind(frm, "cmbTitleBy"), TComCmbDef).SelectedKey = "Name"
            File.Delete(sEnvPath)
            pClick(frm, "btnOk")
            Assert.True(frm.IsDisposed)
            Assert.Equal(1, iDone)
            Assert.Equal("Name", oConf.GetVal("TITLE_BY", ""))
            Assert.Contains("<TITLE_BY>Name</TITLE_BY>", File.ReadAllText(sEnvPath))

            frm = pOpenApOption()
            iDone = 0
            AddHandler frm.UpdateDone, Sub(f) iDone += 1
            CType(pFind(frm, "cmbTitleBy"), TComCmbDef).SelectedKey = "Comment"
            pClick(frm, "btnCancel")
            Assert.True(frm.IsDisposed)
            Assert.Equal(0, iDone)
            Assert.Equal("Name", oConf.GetVal("TITLE_BY", ""))
        Finally
            oConf("TITLE_BY") = sTitleBy
            CMainCtrl.TitleByDscn = bTitleByDscn
            CMainCtrl.StoreApConf()
        End Try
    End Sub

    <Fact>
    Public Sub FrmComponent_ModifiedCloseAsksCancelKeepsNoDiscardsYesUpdates()
        Dim comp As CComponent = pNewPrjWithComponent("close").Item2
        Dim frm As FBaseEdit = comp.ViewEditForm()
        Assert.IsType(Of FrmComponent)(frm)

        ' Unmodified: closes without a question.
        Assert.Empty(TestApp.WithDialogs(Sub() frm.Close(), DialogResult.Cancel))
        Assert.True(frm.IsDisposed)

        frm = comp.ViewEditForm()
        pFind(frm, "txtNameSpace").Text = "ns_edit"
        Dim lstSeen As List(Of String) = TestApp.WithDialogs(Sub() frm.Close(), DialogResult.Cancel)
        Assert.Single(lstSeen)
        Assert.Contains(CComMsgRes.DATA_MODIFIED, lstSeen(0))
        Assert.False(frm.IsDisposed)

        TestApp.WithDialogs(Sub() frm.Close(), DialogResult.No)
        Assert.True(frm.IsDisposed)
        Assert.Equal("ns", comp.NameSpace_)

        frm = comp.ViewEditForm()
        pFind(frm, "txtNameSpace").Text = "ns_edit"
        TestApp.WithDialogs(Sub() frm.Close(), DialogResult.Yes)
        Assert.True(frm.IsDisposed)
        Assert.Equal("ns_edit", comp.NameSpace_)
        Assert.Contains("ns_edit", File.ReadAllText(comp.ContsPath.Replace("\"c, "/"c)))
    End Sub

    <Fact>
    Public Sub FComListView_DoubleClickOpensTheEntrysElementForm()
        Dim comp As CComponent = pNewPrjWithComponent("list").Item2
        Dim lstInfo As New CComMdlViewInfoList()
        lstInfo.AddInfo(comp, "hmtest message", Nothing)
        CMainCtrl.ViewMdlInfoListForm(lstInfo, FComListView.EViewMode.NM_KIND_MSG, "hmtest list")
        Dim frmList As FComListView = TestApp.MainForm().MdiChildren.OfType(Of FComListView)().Single()
        Dim lvw As ListView = CType(pFind(frmList, "lvwInfo"), ListView)
        Assert.Equal("hmtest message", lvw.Items(0).SubItems(2).Text)

        lvw.Items(0).Selected = True
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lvw, New Object() {EventArgs.Empty})

        Assert.True(comp.IsEditing)
        Dim frm As FBaseEdit = comp.EditingForm
        Assert.IsType(Of FrmComponent)(frm)
        Assert.Contains(frm, TestApp.MainForm().MdiChildren)
        Assert.Equal("ns", pFind(frm, "txtNameSpace").Text)
        frm.Close()
        frmList.Close()
    End Sub

    <Fact>
    Public Sub Component_IncludesVariablesAndBehaviorSurviveStoreAndLoad()
        Dim tpl As Tuple(Of CPrjInfo, CComponent) = pNewPrjWithComponent("mdl")
        Dim prj As CPrjInfo = tpl.Item1
        Assert.True(File.Exists((prj.MdlDirPathBehavior & "\Component.mdl").Replace("\"c, "/"c)))

        Dim prj2 As New CPrjInfo()
        Assert.True(prj2.LoadConf(prj.PrjFilePath.Replace("\"c, "/"c)))
        prj2.LoadMdl()
        Dim comp As CComponent = prj2.MdlCtrl.BehaviorRoot.ChildNodes.Cast(Of CComponent)().Single()
        With comp
            Assert.Equal("Component", .Nm)
            Assert.True(.IsClass)
            Assert.True(.IsStatic)
            Assert.Equal("ns", .NameSpace_)
            Assert.Equal("public", .PreAttr)
            Assert.Equal("<stdio.h>", CStr(.IncludeList(0)))
            Assert.Equal(1, .IncludeList.Count)
            Dim oVar As CVariable = CType(.VarList(0), CVariable)
            Assert.Equal({"int", "g_iCnt", "counter", "3"}, {oVar.DataType, oVar.Nm, oVar.Dscn, oVar.DefValInput})
            Assert.Equal(1, .VarList.Count)
            Dim bhv As CBehavior = .ChildNodes.Cast(Of CBehavior)().Single()
            Assert.Equal("Behavior", bhv.Nm)
            Assert.Equal("int a", bhv.Arg)
            Assert.Same(comp, bhv.ParentNode)
        End With
        Assert.False(tpl.Item2.HasDiff(comp))
    End Sub

#Region "helpers"
    Private Function pOpenApOption() As FApOption
        Dim lstOpen As List(Of FApOption) = TestApp.MainForm().MdiChildren.OfType(Of FApOption)().ToList()
        CMainCtrl.AppConfInfo.ViewEditForm()
        Return TestApp.MainForm().MdiChildren.OfType(Of FApOption)().Except(lstOpen).Single()
    End Function

    Private Function pFind(ByVal v_ctl As Control, ByVal v_sNm As String) As Control
        Return v_ctl.Controls.Find(v_sNm, True).Single()
    End Function

    ''' <summary>Presses the inner button of a TComBtnDef, as the user does.</summary>
    Private Sub pClick(ByVal v_frm As Form, ByVal v_sBtnNm As String)
        CType(pFind(pFind(v_frm, v_sBtnNm), "btnBase"), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A new project in a temp folder as FMain's New Project does, with a component added as the
    ''' model manager adds one, holding an include, a variable and a behavior, stored.
    ''' </summary>
    Private Function pNewPrjWithComponent(ByVal v_sNm As String) As Tuple(Of CPrjInfo, CComponent)
        TestApp.MainForm()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "hmtest_" & v_sNm & "_" & Guid.NewGuid().ToString("N"))
        Dim prj As New CPrjInfo()
        prj.ResetInfo(sDir, True)
        prj.InitPrj()

        Dim root As CNode = prj.MdlCtrl.BehaviorRoot
        Dim comp As CComponent = CType(root.CreateElm("class"), CComponent)
        comp.Nm = "Component"
        comp.InitOprt()
        root.AddChild(comp)
        comp.ResetContsPath()
        comp.IncludeList.Add("<stdio.h>", Nothing)
        Dim oVar As CVariable = CType(CVariable.GetNewRec(), CVariable)
        oVar.DataType = "int" : oVar.Nm = "g_iCnt" : oVar.Dscn = "counter" : oVar.DefValInput = "3"
        comp.AddVar(oVar)
        comp.NameSpace_ = "ns"
        comp.PreAttr = "public"
        comp.IsStatic = True
        CType(comp.AddBehaviorNode(), CBehavior).Arg = "int a"

        Assert.True(prj.StorePrjAndMdl())
        Return Tuple.Create(prj, comp)
    End Function
#End Region

End Class
