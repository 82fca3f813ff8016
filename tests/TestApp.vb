Imports Models

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Sub Main does before the licence check (Init, FMain, InitApp), and
''' answers the modal boxes that a job shows.
''' </summary>
Public Module TestApp

    Private ms_frmMain As Main.FMain

    Public Function MainForm() As Main.FMain
        If ms_frmMain Is Nothing OrElse ms_frmMain.IsDisposed Then
            CPrjInfo.PRJ_FILE_EXT = "mprj"
            CMainCtrl.ApTitle = "ModelerTest"
            CMainCtrl.UsrDirNm = "ModelerTest"
            CMainCtrl.Init()
            ' A new start after Exit (StartTests) begins as a new process would.
            CMainCtrl.ApClosing = False
            CMainCtrl.CurPrj = Nothing
            ms_frmMain = New Main.FMain()
            CMainCtrl.InitApp(ms_frmMain)
            ms_frmMain.Show()
            Application.DoEvents()
        End If
        Return ms_frmMain
    End Function

    ''' <summary>
    ''' Runs v_act; each modal form that opens meanwhile is handed to v_answer (which fills it in
    ''' and sets its DialogResult) or closed with v_eDefault. Returns the texts of the boxes seen.
    ''' </summary>
    Public Function WithDialogs(ByVal v_act As Action, Optional ByVal v_eDefault As DialogResult = DialogResult.OK, _
                                Optional ByVal v_answer As Action(Of Form) = Nothing) As List(Of String)
        Dim lstSeen As New List(Of String)
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If frm.Modal AndAlso frm.Visible Then
                                         lstSeen.Add(frm.Text & ":" & String.Join("|", AllTexts(frm)))
                                         If v_answer Is Nothing Then
                                             frm.DialogResult = v_eDefault
                                         Else
                                             v_answer(frm)
                                         End If
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            v_act()
        Finally
            tmr.Stop()
            tmr.Dispose()
        End Try
        Return lstSeen
    End Function

    ''' <summary>
    ''' The menu item reached through the captions, as a user clicks through the menu bar.
    ''' </summary>
    Public Function MenuPath(ByVal ParamArray v_saCaptions() As String) As ToolStripMenuItem
        Dim colItems As ToolStripItemCollection = MainForm().MainMenuStrip.Items
        Dim mnuItem As ToolStripMenuItem = Nothing
        For Each sCaption As String In v_saCaptions
            mnuItem = colItems.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = sCaption)
            colItems = mnuItem.DropDownItems
        Next
        Return mnuItem
    End Function

    ''' <summary> A field or property of v_o's class or its bases, public or not. </summary>
    Public Function Fld(ByVal v_o As Object, ByVal v_sNm As String) As Object
        Const BF As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly
        Dim t As Type = v_o.GetType()
        Do
            Dim p As Reflection.PropertyInfo = t.GetProperty(v_sNm, BF)
            If p IsNot Nothing Then Return p.GetValue(v_o, Nothing)
            Dim f As Reflection.FieldInfo = t.GetField(v_sNm, BF)
            If f IsNot Nothing Then Return f.GetValue(v_o)
            t = t.BaseType
        Loop
    End Function

    ''' <summary> Clicks the item v_sKey of a context menu (Mono's Find does not look into submenus). </summary>
    Public Sub Menu(ByVal v_mnu As Util.CMnu, ByVal v_sKey As String, Optional ByVal v_oLink As Object = Nothing)
        If v_oLink IsNot Nothing Then v_mnu.LinkData = v_oLink
        Dim fnFind As Func(Of ToolStripItemCollection, ToolStripItem) = Nothing
        fnFind = Function(col) col.OfType(Of ToolStripItem).Select(Function(i) If(i.Name = v_sKey, i, If(TypeOf i Is ToolStripMenuItem, fnFind(CType(i, ToolStripMenuItem).DropDownItems), Nothing))).FirstOrDefault(Function(i) i IsNot Nothing)
        fnFind(v_mnu.GetContext().Items).PerformClick()
    End Sub

    ''' <summary> Types v_sPath into a file dialog; message boxes are answered No. </summary>
    Public Function FileAnswer(ByVal v_sPath As String) As Action(Of Form)
        Return Sub(f)
                   Dim cmb As ComboBox = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If cmb Is Nothing Then
                       f.DialogResult = DialogResult.No
                   Else
                       cmb.Text = v_sPath
                       CType(f.AcceptButton, Button).PerformClick()
                   End If
               End Sub
    End Function

    ''' <summary> File > Close Project when a project is open, its changes dropped. </summary>
    Public Sub ClosePrj()
        If CMainCtrl.CurPrj IsNot Nothing Then
            WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.CLOSE_PROJECT).PerformClick(), DialogResult.No)
        End If
    End Sub

    ''' <summary> A new folder under the temp path for one test's projects. </summary>
    Public Function TempDir() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "hprj_" & Guid.NewGuid().ToString("N"))
    End Function

    ''' <summary> The model manager's tree. </summary>
    Public Function Tree() As TreeView
        Return CType(Fld(MainForm().MdiChildren.OfType(Of FMdlMgr)().Single(), "trvMdl"), TreeView)
    End Function

    ''' <summary> Selects the node and clicks the model manager's context menu item v_sKey. </summary>
    Public Function TreeMenu(ByVal v_nd As TreeNode, ByVal v_sKey As String) As List(Of String)
        v_nd.TreeView.SelectedNode = v_nd
        Return WithDialogs(Sub() Menu(CType(Fld(MainForm().MdiChildren.OfType(Of FMdlMgr)().Single(), "m_mnuTree"), Util.CMnu), v_sKey))
    End Function

    Public Function TreeMenu(ByVal v_nd As TreeNode, ByVal v_eKey As CComMnu.EMenu) As List(Of String)
        Return TreeMenu(v_nd, CStr(CInt(v_eKey)))
    End Function

    ''' <summary>
    ''' File > New Project at dir/p1.mprj (a new temp folder when none is given), then, from the
    ''' model manager, a folder, a component in it and two behaviors in that. Returns the folder.
    ''' </summary>
    Public Function NewPrj(Optional ByVal v_sDir As String = "") As String
        If v_sDir = "" Then v_sDir = TempDir()
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.NEW_PROJECT).PerformClick(), DialogResult.No,
                    FileAnswer(v_sDir & "/p1.mprj"))
        TreeMenu(Tree().Nodes(0), "AddFolder")
        TreeMenu(Tree().Nodes(0).Nodes(0), "AddComponent")
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0), "AddBehavior")
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(0), "AddBehavior")
        Return v_sDir
    End Function

    ''' <summary>
    ''' This machine has no desktop opener: an xdg-open first on PATH notes what it is asked to
    ''' open. Returns the note's path.
    ''' </summary>
    Public Function FakeOpener() As String
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "hgen_bin")
        Dim sNote As String = IO.Path.Combine(sDir, "opened.txt")
        IO.Directory.CreateDirectory(sDir)
        IO.File.WriteAllText(IO.Path.Combine(sDir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & sNote & """" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(sDir, "xdg-open")).WaitForExit()
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(sDir) Then
            Environment.SetEnvironmentVariable("PATH", sDir & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        IO.File.Delete(sNote)
        Return sNote
    End Function

    Public Function Opened(ByVal v_sNote As String) As String
        For i As Integer = 1 To 50
            If IO.File.Exists(v_sNote) AndAlso IO.File.ReadAllText(v_sNote).EndsWith(vbLf) Then
                Return IO.File.ReadAllText(v_sNote).Trim()
            End If
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    Private Function AllTexts(ByVal v_ctl As Control) As List(Of String)
        Dim lst As New List(Of String)
        ' Mono's message box draws its text: read it from the form's own string fields.
        For Each fi In v_ctl.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) AndAlso fi.DeclaringType.Name = "MessageBoxForm" Then lst.Add(CStr(fi.GetValue(v_ctl)))
        Next
        For Each c As Control In v_ctl.Controls
            If c.Text <> "" Then lst.Add(c.Text)
            lst.AddRange(AllTexts(c))
        Next
        Return lst
    End Function

End Module
