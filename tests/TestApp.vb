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

    Private Function AllTexts(ByVal v_ctl As Control) As List(Of String)
        Dim lst As New List(Of String)
        ' Mono's message box draws its text: read it from the form's own string fields.
        For Each fld In v_ctl.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If fld.FieldType Is GetType(String) AndAlso fld.DeclaringType.Name = "MessageBoxForm" Then lst.Add(CStr(fld.GetValue(v_ctl)))
        Next
        For Each c As Control In v_ctl.Controls
            If c.Text <> "" Then lst.Add(c.Text)
            lst.AddRange(AllTexts(c))
        Next
        Return lst
    End Function

End Module
