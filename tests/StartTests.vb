Imports Models

''' <summary>
''' The start behind the licence check, the menus, Help > Version Information and Exit.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsMenusAndVersion()
        Dim frm As Main.FMain = MainForm()
        Assert.True(IO.Directory.Exists(CMainCtrl.GetUserLocalPath()))
        With CMainMnuRes.Inst
            Assert.True(MenuPath(.FILE, .NEW_PROJECT).Enabled)
            Assert.False(MenuPath(.FILE, .SAVE).Enabled)
            Dim lstBox As List(Of String) = WithDialogs(Sub() MenuPath(.HELP, .VER_INFO).PerformClick())
            Assert.Contains(CMainCtrl.MDL_VERSION, lstBox.Single())
            Assert.Contains(CMainVerInfoMsgRes.HELP_MSG, lstBox.Single())
        End With
    End Sub

    <Fact>
    Public Sub Exit_WritesEnvXml()
        Dim frm As Main.FMain = MainForm()
        Dim sEnv As String = IO.Path.Combine(CMainCtrl.GetUserLocalPath().Replace("\", "/"), "env.xml")
        IO.File.Delete(sEnv)
        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.EXIT_AP).PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.True(IO.File.Exists(sEnv))
    End Sub

    <Fact>
    Public Sub LicenceCheck_NoLicenceFileRefuses()
        MainForm()
        Dim bOk As Boolean = True
        Dim lstBox As List(Of String) = WithDialogs(Sub() bOk = CCertify.ChkCertification())
        Assert.False(bOk)
        Assert.Contains(CMainMsgRes.NO_LICENSE_FILE, lstBox.Single())
    End Sub

    <Fact>
    Public Sub Windows_ArrangeCloseAllAndWindowBar()
        Dim frm As Main.FMain = MainForm()
        NewPrj()
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0), CComMnu.EMenu.EDIT)
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0).Nodes(0), CComMnu.EMenu.EDIT)
        Dim fnBar As Func(Of List(Of Form)) = Function() CType(Fld(frm, "tsWinBar"), ToolStrip).Items.OfType(Of TMainWinBtn)().Select(Function(b) CType(b.TargetForm, Form)).ToList()
        Assert.Equal(3, frm.MdiChildren.Length)
        Assert.Equal(frm.MdiChildren.OrderBy(Function(f) f.Text), fnBar().OrderBy(Function(f) f.Text))
        With CMainMnuRes.Inst
            ' Side by side: the same top, three lefts; one above another: the reverse; cascaded: down the diagonal.
            MenuPath(.WINDOW, .TILE_VERTICAL).PerformClick()
            Assert.Equal({1, 3}, {frm.MdiChildren.Select(Function(f) f.Top).Distinct().Count(), frm.MdiChildren.Select(Function(f) f.Left).Distinct().Count()})
            MenuPath(.WINDOW, .TILE_HORIZONTAL).PerformClick()
            Assert.Equal({3, 1}, {frm.MdiChildren.Select(Function(f) f.Top).Distinct().Count(), frm.MdiChildren.Select(Function(f) f.Left).Distinct().Count()})
            MenuPath(.WINDOW, .CASCADE_WINDOW).PerformClick()
            Assert.Equal(3, frm.MdiChildren.Where(Function(f) f.Left = f.Top).Select(Function(f) f.Top).Distinct().Count())
            MenuPath(.WINDOW, .CLOSE_ALL).PerformClick()
        End With
        Assert.IsType(Of FMdlMgr)(frm.MdiChildren.Single())
        Assert.Equal(frm.MdiChildren, fnBar())
        ClosePrj()
    End Sub

End Class
