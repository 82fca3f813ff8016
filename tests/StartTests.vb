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

End Class
