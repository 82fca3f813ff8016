Imports System.Reflection
Imports Models
Imports Util

''' <summary>
''' Edit > Find, Edit > Replace > Multi Word, View > Display Model title by ID, Tools >
''' Configuration, Help > Online Help / Website and the logging set up at start, on a project with a
''' component and two behaviors; and the rules they rest on.
''' </summary>
Public Class SearchTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder because every test runs on a new instance; NewMotorPrj or the
    ''' log test create it.
    ''' </summary>
    Private m_sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "hsrch_" & Guid.NewGuid().ToString("N"))

    ''' <summary> Each test ends with its project closed, its changes dropped. </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClosePrj()
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' File > New Project, then a component "MotorCtl" (Motor speed control) with the behaviors
    ''' "MotorStart" (start the motor) and "Stop" (stop the Motor), added as the model manager adds
    ''' them. Returns the component.
    ''' </summary>
    Private Function NewMotorPrj() As Mdl.CNode
        IO.Directory.CreateDirectory(m_sDir)
        ' The file dialog is answered with s.mprj in the test folder, and any message box with No.
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.NEW_PROJECT).PerformClick(), DialogResult.No,
                    FileAnswer(m_sDir & "/s.mprj"))
        Dim elmRoot As Mdl.CNode = CMainCtrl.CurMdlCtrl.BehaviorRoot
        Dim elmComp As Mdl.CNode = elmRoot.CreateElm("class")
        elmComp.Nm = "MotorCtl"
        elmComp.InitOprt()
        elmRoot.AddChild(elmComp)
        ' The contents path is reset only after the component is added under the root, then the
        ' two behaviors are added under it.
        elmComp.ResetContsPath()
        elmComp.Dscn = "Motor speed control"
        Dim elm As Mdl.CNode = elmComp.AddBehaviorNode()
        elm.Nm = "MotorStart"
        elm.Dscn = "start the motor"
        elm = elmComp.AddBehaviorNode()
        elm.Nm = "Stop"
        elm.Dscn = "stop the Motor"
        ' The model manager is told the component changed, so its tree shows the new nodes.
        CMainCtrl.CurMdlCtrl.ElmUpdated(elmComp)
        Return elmComp
    End Function

    Private Shared Function Child(Of T As Form)() As T
        ' Single fails the test unless exactly one child form of type T is open.
        Return MainForm().MdiChildren.OfType(Of T)().Single()
    End Function

    ''' <summary> The button inside the form's TComBtnDef v_sName. </summary>
    Private Shared Function Btn(ByVal v_frm As Form, ByVal v_sName As String) As Button
        Return v_frm.Controls.Find(v_sName, True)(0).Controls.OfType(Of Button)().Single()
    End Function

    ''' <summary> Chooses the item v_sText in the combo box v_sName, as a user does. </summary>
    Private Shared Sub Pick(ByVal v_frm As Form, ByVal v_sName As String, ByVal v_sText As String)
        Dim cmb As ComboBox = v_frm.Controls.Find(v_sName, True)(0).Controls.Find("cmbData", True).OfType(Of ComboBox)().Single()
        ' The index is chosen by the item's shown text, so setting SelectedIndex raises the same
        ' change events a user's choice does; Single fails on a missing or duplicated text.
        cmb.SelectedIndex = Enumerable.Range(0, cmb.Items.Count).Single(Function(i) cmb.GetItemText(cmb.Items(i)) = v_sText)
    End Sub

    Private Shared Function TreeNodes() As TreeNodeCollection
        ' These are the children of the project node in the model tree.
        Return CType(Child(Of FMdlMgr)().Controls.Find("trvMdl", True)(0), TreeView).Nodes(0).Nodes
    End Function

    ''' <summary> File > Exit, then the start again (Init, FMain, InitApp), which reads env.xml. </summary>
    Private Shared Sub Restart()
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.EXIT_AP).PerformClick(), DialogResult.No)
        ' The main form is visible again after the restart.
        Assert.True(MainForm().Visible)
    End Sub

    Private Shared Function ReadShared(ByVal v_sPath As String) As String
        ' FileShare.ReadWrite lets a log be read while the logger still holds it open for writing.
        Using oSr As New IO.StreamReader(New IO.FileStream(v_sPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Return oSr.ReadToEnd()
        End Using
    End Function
#End Region

#Region "Jobs"
    <Fact>
    Public Sub Find_HighlightsListsHitsAndOpensElement()
        Dim elmComp As Mdl.CNode = NewMotorPrj()
        ' Typed Object, so ElementLogic and Action are reached through late binding.
        Dim elmStart As Object = elmComp.ChildNodes.GetElm(0)
        elmStart.ElementLogic.ActionPosList.GetElm(0).Action().Code = "MotorSpeed = 1;"
        ' The behavior editor is opened so its code box can be checked for highlighting.
        elmStart.ViewEditForm()
        Dim rtb As RichTextBox = Child(Of FrmBehavior)().Controls.Find("txtCode", True)(0).Controls.Find("txtData", True).OfType(Of RichTextBox)().Single()

        With CMainMnuRes.Inst
            MenuPath(.EDIT, .SEARCH).PerformClick()
        End With
        Dim frmSrch As FSrchRep = Child(Of FSrchRep)()
        frmSrch.Controls.Find("txtSearch", True)(0).Text = "Motor"
        Dim lstBox As List(Of String) = WithDialogs(Sub() Btn(frmSrch, "btnSearch").PerformClick())

        ' Names, descriptions and the code; "start the motor" is no hit.
        Assert.Contains(CMainMsgRes.HIT_COUNT.Replace("@1", "5"), lstBox.Single())
        Dim frmList As FComListView = Child(Of FComListView)()
        Assert.Equal("Search Result ( Motor )", frmList.Text)
        Assert.Equal(DockStyle.Bottom, frmList.Dock)
        Dim lvw As ListView = frmList.Controls.OfType(Of ListView)().Single()
        Assert.Equal(5, lvw.Items.Count)
        rtb.Select(0, 5)
        ' The first five characters of the code, "Motor", carry the yellow highlight.
        Assert.Equal(Color.Yellow, rtb.SelectionBackColor)

        ' The last hit is the Stop behavior's description.
        lvw.Items(4).Selected = True
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lvw, {EventArgs.Empty})
        Assert.Contains(MainForm().MdiChildren, Function(f) f.Text.StartsWith("Stop ["))
    End Sub

    <Fact>
    Public Sub ReplaceMultiWord_PairFileInAndOutThenReplacesInModel()
        Dim elmComp As Mdl.CNode = NewMotorPrj()
        ' The line without "=" is dropped, as out.txt holds only the two pairs.
        IO.File.WriteAllText(m_sDir & "/pairs.txt", "Motor=Drive" & vbLf & "stop=halt" & vbLf & "no pair" & vbLf)
        With CMainMnuRes.Inst
            MenuPath(.EDIT, .REPLACE, .MULTI_WORD).PerformClick()
        End With
        Dim frm As FRepMulti = Child(Of FRepMulti)()

        WithDialogs(Sub() Btn(frm, "btnFromFile").PerformClick(), DialogResult.Cancel, FileAnswer(m_sDir & "/pairs.txt"))
        WithDialogs(Sub() Btn(frm, "btnToFile").PerformClick(), DialogResult.Cancel, FileAnswer(m_sDir & "/out.txt"))
        Assert.Equal({"Motor=Drive", "stop=halt"}, IO.File.ReadAllLines(m_sDir & "/out.txt"))

        Dim lstBox As List(Of String) = WithDialogs(Sub() Btn(frm, "btnReplace").PerformClick())
        ' There are five replacements: Motor in MotorCtl, MotorStart, "Motor speed control" and
        ' "stop the Motor", plus "stop" in that last one; "Stop" and "motor" stay because matching
        ' is case-sensitive.
        Assert.Contains(CMainMsgRes.REPLACE_DONE.Replace("@1", "5"), lstBox.Single())
        Assert.Equal("DriveCtl", elmComp.Nm)
        Assert.Equal("halt the Drive", elmComp.ChildNodes.GetElm(1).Dscn)
        Assert.True(CMainCtrl.CurMdlCtrl.IsMdlChanged())
    End Sub

    <Fact>
    Public Sub ViewTitleById_RetitlesAndIsKeptInEnvXml()
        NewMotorPrj()
        With CMainMnuRes.Inst
            ' Unchecked is the start state, in which titles come from descriptions.
            If MenuPath(.VIEW, .VIEW_TITLE_BY_ID).Checked Then MenuPath(.VIEW, .VIEW_TITLE_BY_ID).PerformClick()
            Assert.Equal("Motor speed control", TreeNodes()(0).Text)

            MenuPath(.VIEW, .VIEW_TITLE_BY_ID).PerformClick()
            Assert.Equal("MotorCtl", TreeNodes()(0).Text)
            Assert.Equal("Stop", TreeNodes()(0).Nodes(1).Text)

            Restart()
            ' The checked state survived the restart, so it was read back from env.xml.
            Assert.False(CMainCtrl.TitleByDscn)
            Assert.True(MenuPath(.VIEW, .VIEW_TITLE_BY_ID).Checked)

            MenuPath(.VIEW, .VIEW_TITLE_BY_ID).PerformClick()
            Assert.True(CMainCtrl.TitleByDscn)
            ' Titles by description are stored again so other tests start from them.
            CMainCtrl.StoreApConf()
        End With
    End Sub

    <Fact>
    Public Sub Configuration_SavedToEnvXmlAndReadBackAtStart()
        With CMainMnuRes.Inst
            MenuPath(.TOOL, .CONF).PerformClick()
        End With
        Dim frm As FApOption = Child(Of FApOption)()
        Pick(frm, "cmbArwDefShapeMode", CComWordRes.Inst.LINE_TWO_LINES)
        Pick(frm, "cmbTabCnt", "8 " & CMainWordRes.Inst.TAB_CLMS)
        Pick(frm, "cmbFontTarget", CComWordRes.Inst.CODE())
        Pick(frm, "cmbFontSize", "12")
        Pick(frm, "cmbTitleBy", "Name")
        Btn(frm, "btnOk").PerformClick()
        Assert.True(frm.IsDisposed)

        ' After the restart, each choice must come back from env.xml.
        Restart()
        With CMainCtrl.AppConfInfo
            Assert.Equal(BoxView.CElmLine.ECurveMode.TwoLines, .ArwDefShape)
            Assert.Equal(BoxView.CElmLine.ECurveMode.TwoLines, Mdl.Pos.CLine.DefLineMode)
            Assert.Equal(CApConf.ETabClmCnt.CLM_8, .TabClmCnt)
            Assert.Equal(12.0F, .Font(CApConf.EFontTarget.TXT_CODE).Size)
            Assert.False(CMainCtrl.TitleByDscn)

            ' The defaults back for the other tests.
            .ArwDefShape = 0
            .TabClmCnt = CApConf.ETabClmCnt.CLM_4
            .Font(CApConf.EFontTarget.TXT_CODE) = .DefFont
            .ReflectInfo()
        End With
        CMainCtrl.AppConfInfo("TITLE_BY") = "Comment"
        CMainCtrl.TitleByDscn = True
        CMainCtrl.StoreApConf()
    End Sub

    ''' <summary>
    ''' No browser is started: PATH is emptied, so Mono finds no program to hand the URL to and
    ''' CCommon.OpenDoc's Process.Start fails inside it.
    ''' </summary>
    <Fact>
    Public Sub Help_OnlineHelpAndWebsiteOpenTheirAddresses()
        MainForm()
        Dim sNote As String = FakeOpener()
        With CMainMnuRes.Inst
            Assert.Empty(WithDialogs(Sub() MenuPath(.HELP, .HELP_ONLINE).PerformClick()))
            Assert.Equal(CMainFileRes.Inst.HELP_URL, Opened(sNote))
            ' The note is removed so the next Opened reads only the website address.
            IO.File.Delete(sNote)
            Assert.Empty(WithDialogs(Sub() MenuPath(.HELP, .WEBSITE).PerformClick()))
            Assert.Equal(CMainFileRes.Inst.URL, Opened(sNote))
        End With
    End Sub

    <Fact>
    Public Sub Logging_StartUsesTheConfBesideTheProgram()
        ' Started in the program's folder, as the start command does.
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(GetType(SearchTests).Assembly.Location)
        Restart()
        Dim sConf As String = CMainCtrl.GetWithAppPath(CMainFileRes.Inst.APP_LOG_PATH).Replace("\", "/")
        Dim xAll As XElement = XElement.Load(sConf).Elements("LOGGER").Single(Function(x) x.Element("CATEGORY").Value = "ALL")
        Dim lgr As CLogMgr.Logger = CMainCtrl.GetLogger("Main.Ctrl")
        Assert.Equal("ALL", lgr.Category)
        ' The "Main.Ctrl" logger falls to ALL and takes that entry's LEVEL and OUT_PATH.
        Assert.Equal(CInt(xAll.Element("LEVEL").Value), CInt(lgr.LogLevel))
        Assert.True(IO.File.Exists(CMainCtrl.GetWithAppPath(xAll.Element("OUT_PATH").Value).Replace("\", "/")))
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub Find_BlankInputDoesNothingAndNoHitSaysSo()
        NewMotorPrj()
        With CMainMnuRes.Inst
            MenuPath(.EDIT, .SEARCH).PerformClick()
        End With
        Dim frmSrch As FSrchRep = Child(Of FSrchRep)()
        For Each sInput As String In {"", "   "}
            frmSrch.Controls.Find("txtSearch", True)(0).Text = sInput
            ' Empty and blank input both show no box, set no highlight and open no result list.
            Assert.Empty(WithDialogs(Sub() Btn(frmSrch, "btnSearch").PerformClick()))
        Next
        Assert.Equal("", CMainCtrl.HighlightText)
        Assert.Empty(MainForm().MdiChildren.OfType(Of FComListView)())

        frmSrch.Controls.Find("txtSearch", True)(0).Text = "Zzz"
        Assert.Contains(CMainMsgRes.NO_HIT, WithDialogs(Sub() Btn(frmSrch, "btnSearch").PerformClick()).Single())
    End Sub

    ''' <summary> Both reach the behaviors inside the component, case-sensitively. </summary>
    <Fact>
    Public Sub ModelSearchAndReplace_CoverNestedNamesAndListReplacedNodes()
        Dim elmComp As Mdl.CNode = NewMotorPrj()
        Dim ctrlMdl As Mdl.CCtlr = CMainCtrl.CurMdlCtrl
        Dim lstInfo As New CComMdlViewInfoList()
        ' There are four hits: MotorCtl, MotorStart, "Motor speed control" and "stop the Motor";
        ' "start the motor" differs in case.
        Assert.Equal(4, ctrlMdl.MakeSearchInfoList("Motor", lstInfo))

        Dim lstNode As New Mdl.CNodeList()
        Assert.Equal(4, ctrlMdl.ReplaceMdlInfo("Motor", "Drive", lstNode))
        ' Four replacements fall on three nodes, because the component's name and description are
        ' both replaced.
        Assert.Equal(3, lstNode.Count)
        Assert.Equal("DriveStart", elmComp.ChildNodes.GetElm(0).Nm)
        Assert.Equal("start the motor", elmComp.ChildNodes.GetElm(0).Dscn)
        ' After the replacement no "Motor" is left.
        Assert.Equal(0, ctrlMdl.MakeSearchInfoList("Motor", New CComMdlViewInfoList()))
    End Sub

    <Fact>
    Public Sub Title_ByDescriptionOrByIdFallingBackToName()
        Dim elmComp As Mdl.CNode = NewMotorPrj()
        Dim elmStop As Mdl.CBaseElm = elmComp.ChildNodes.GetElm(1)
        Try
            CMainCtrl.TitleByDscn = False
            Assert.Equal("Stop", elmStop.Title)
            CMainCtrl.TitleByDscn = True
            Assert.Equal("stop the Motor", elmStop.Title)
            elmStop.Dscn = ""
            ' An empty description falls back to the name.
            Assert.Equal("Stop", elmStop.Title)
        Finally
            ' Title by description is restored even when an assertion fails.
            CMainCtrl.TitleByDscn = True
        End Try
    End Sub

    ''' <summary> A single custom font (DEF_FONT of one entry) is read back too. </summary>
    ''' <summary>
    ''' A category takes the deepest configured step of its dotted name, else ALL; each logger
    ''' writes the lines its level lets through to its own OUT_PATH.
    ''' </summary>
    <Fact>
    Public Sub LogMgr_CategoryPicksLoggerAndLevelPicksLines()
        IO.Directory.CreateDirectory(m_sDir)
        Dim sConf As String = m_sDir & "/log.xml"
        ' ALL has level 2 and Srch.Sub has level 6, each writing to its own file.
        IO.File.WriteAllText(sConf, "<LOG_CONF>" &
            "<LOGGER><CATEGORY>ALL</CATEGORY><LEVEL>2</LEVEL><OUT_PATH>" & m_sDir & "/all.log</OUT_PATH></LOGGER>" &
            "<LOGGER><CATEGORY>Srch.Sub</CATEGORY><LEVEL>6</LEVEL><OUT_PATH>" & m_sDir & "/sub.log</OUT_PATH></LOGGER></LOG_CONF>")
        ' The program's loggers are put back afterwards (their files stay open).
        Dim fldTop As FieldInfo = GetType(CLogMgr).GetField("ms_lgrTopLogger", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim oTop As Object = fldTop.GetValue(Nothing)
        Try
            CLogMgr.Init(sConf)
            ' "Srch.Sub.Deeper" takes the deepest configured step "Srch.Sub" and reports "Sub",
            ' while "Other.Sub" matches nothing and takes ALL.
            Dim lgrSub As CLogMgr.Logger = CLogMgr.GetLogger("Srch.Sub.Deeper")
            Dim lgrTop As CLogMgr.Logger = CLogMgr.GetLogger("Other.Sub")
            Assert.Equal("Sub", lgrSub.Category)
            Assert.Equal("ALL", lgrTop.Category)
            ' The traces go to sub.log; level 2 lets the error but not the info line into all.log.
            lgrSub.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            lgrTop.DmpInfo("an info", Me)
            lgrTop.DmpErr(New Exception("x"), "an error", Me)
            lgrSub.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        Finally
            ' The saved top logger is restored even when a step fails.
            fldTop.SetValue(Nothing, oTop)
        End Try
        Assert.Contains("TRACE_OUT,Tests.SearchTests,", ReadShared(m_sDir & "/sub.log"))
        Dim sAll As String = ReadShared(m_sDir & "/all.log")
        Assert.Contains("ERROR,Tests.SearchTests,", sAll)
        Assert.DoesNotContain("an info", sAll)
    End Sub
#End Region

End Class
