Imports System.IO
Imports System.Text.RegularExpressions
Imports Models
Imports Models.Mdl.Behavior
Imports Models.Logics.Exp

''' <summary>
''' Generate > Source, Build and Load (JOBS.md 19-20) through FMain's menus, on a C project made as
''' New Project does, and the rules they rest on.
''' </summary>
Public Class GenTests

    ''' <summary>
    ''' The expected C in the first test is this text after pFlat, with the generator putting spaces
    ''' inside each condition's brackets, as in "( a &gt; 0 )".
    ''' </summary>
    Private Const LOGIC_CODE As String = "if (a > 0) {" & vbCrLf & "g_iCnt = 1;" & vbCrLf & "} else {" & vbCrLf & "g_iCnt = 2;" & vbCrLf & "}" & vbCrLf & _
        "while (g_iCnt < 10) {" & vbCrLf & "g_iCnt++;" & vbCrLf & "}" & vbCrLf

    ''' <summary>
    ''' Set by every pMakePrj call, so tests must call pMakePrj before reading it; it leads to the
    ''' behavior's logic and, through ParentNode, to the component.
    ''' </summary>
    Private m_behStep As CBehavior

    ''' <summary>
    ''' The current project "ctl" (C), made as New Project does, with the component "ctl" (an
    ''' include and a variable) whose behavior "Step" has the logic that the Modeling item makes of
    ''' v_sCode (CMakeFragment.MakeElm, CActionMaker.MakeLogicExp).
    ''' </summary>
    Private Function pMakePrj(ByVal v_sCode As String) As CPrjInfo
        ' The main form is needed before the project exists, and its ChangePrjMenu is called once
        ' the project is current.
        Dim frm As Main.FMain = TestApp.MainForm()
        Dim infPrj As New CPrjInfo()
        ' A fresh GUID folder per call keeps each test's generated files apart; the path has no
        ' project extension, so "ctl" is the project folder and the project's name, and True
        ' clears the command lists.
        infPrj.ResetInfo(Path.Combine(Path.GetTempPath(), "hgen_" & Guid.NewGuid().ToString("N"), "ctl"), True)
        infPrj.InitPrj()
        infPrj.GenLang = CComEnumValue.EGenLang.C_LNG

        Dim comp As CComponent = CType(CComponent.GetNewRec(), CComponent)
        comp.Nm = "ctl"
        comp.InitOprt()
        infPrj.MdlCtrl.BehaviorRoot.AddChild(comp)
        comp.IncludeList.Add("<stdio.h>", Nothing)
        Dim oVar As CVariable = CType(CVariable.GetNewRec(), CVariable)
        oVar.Nm = "g_iCnt" : oVar.DataType = "int" : oVar.DefValInput = "0"
        comp.AddVar(oVar)

        ' A new behavior comes with an element at position 0 that is removed next, so the body
        ' holds only the logic made from v_sCode; BehaviorCText's expected body starts straight
        ' with the first added element.
        m_behStep = CType(comp.AddBehaviorNode(), CBehavior)
        m_behStep.Nm = "Step" : m_behStep.Arg = "int a"
        With m_behStep.ElementLogic
            .RemoveElm(CType(.ActionPosList.GetElm(0), CLogicElement.CPosAction))
            Dim blk As New CodeStruct.CodeElm.CBlockFunc
            ' The code text is parsed into a block, which becomes the Proc of a function block so
            ' that MakeLogicExp can turn it into logic elements of the behavior.
            blk.Proc = CType(CodeStruct.CMakeFragment.MakeElm(v_sCode), CodeStruct.CodeElm.CBlock)
            LogicExp.CActionMaker.MakeLogicExp(blk, m_behStep.ElementLogic)
        End With

        ' The project and model are written first; the changed flag is then cleared so that
        ' closing the project later does not stop at the MODEL_CHANGED question.
        Assert.True(infPrj.StorePrjAndMdl())
        infPrj.MdlCtrl.ResetMdlChanged()
        CMainCtrl.CurPrj = infPrj
        ' Enables the project menus, without which the Generate items could not be clicked.
        frm.ChangePrjMenu(True)
        Return infPrj
    End Function

    Private Function pPath(ByVal v_sPath As String, ByVal v_sFileNm As String) As String
        ' Joins with "/" and turns every backslash into "/", so "C:\t\gen" and "ctl.c" give
        ' "C:/t/gen/ctl.c" and compare equal with paths the program reports.
        Return (v_sPath & "/" & v_sFileNm).Replace("\"c, "/"c)
    End Function

    ''' <summary> Code with its whitespace runs made single spaces. </summary>
    Private Function pFlat(ByVal v_sCode As String) As String
        ' For example, "void Step(int a)\r\n{\r\n    if" becomes "void Step(int a) { if", so
        ' assertions do not depend on indentation or line ends.
        Return Regex.Replace(v_sCode, "\s+", " ").Trim()
    End Function

    Private Function pClickMenu(ByVal v_sItem As String, Optional ByVal v_answer As Action(Of Form) = Nothing) As List(Of String)
        ' Every message box shown while the Generate item runs is answered OK, or by v_answer when
        ' one is given, and the list returned holds the texts of the boxes seen.
        Return WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.GEN, v_sItem).PerformClick(), DialogResult.OK, v_answer)
    End Function

    <Fact>
    Public Sub GenerateSource_WritesCOrJavaShowsMessageAndOpensFolder()
        Dim infPrj As CPrjInfo = pMakePrj(LOGIC_CODE)
        ' Opened(sNote) later returns what the program asked to open, so the output folder is
        ' recorded instead of being shown.
        Dim sNote As String = FakeOpener()
        ' The message box: "Display output folder" ticked, then OK.
        Dim lstSeen As List(Of String) = pClickMenu(CMainMnuRes.Inst.GEN_SRC_CODE, _
            Sub(f)
                CType(f.Controls.Find("chkView", True).Single(), TComChkDef).Checked = True
                CType(f.Controls.Find("btnBase", True).Single(), Button).PerformClick()
            End Sub)
        Assert.Contains(CMainMsgRes.GEN_SRC_SUCCESS, lstSeen.Single())
        ' Both sides use "/" so the comparison holds whatever separator GenDirPathAbs uses.
        Assert.Equal(infPrj.GenDirPathAbs.Replace("\"c, "/"c), Opened(sNote))

        Dim sC As String = pFlat(File.ReadAllText(pPath(infPrj.GenDirPathAbs, "ctl.c")))
        ' The include comes first, then the variable with its default value "0", then the
        ' function.
        Assert.StartsWith("#include <stdio.h> int g_iCnt = 0;", sC)
        Assert.Contains("void Step(int a) { if ( a > 0 ) { g_iCnt = 1; } else { g_iCnt = 2; } while ( g_iCnt < 10 ) { g_iCnt++; } }", sC)
        Assert.Contains("extern void Step(int a);", File.ReadAllText(pPath(infPrj.GenDirPathAbs, "ctl.h")))

        ' In Java the component is a class, and its namespace the package line that opens the file.
        infPrj.GenLang = CComEnumValue.EGenLang.JAVA
        ' The namespace is set on the behavior's parent component, which the Java output turns
        ' into the package line.
        CType(m_behStep.ParentNode, CComponent).NameSpace_ = "ns1"
        pClickMenu(CMainMnuRes.Inst.GEN_SRC_CODE)
        Dim sJava As String = File.ReadAllText(pPath(infPrj.GenDirPathAbs, "ctl.java"))
        Assert.Contains("void Step(int a)", sJava)
        Assert.Matches("^package ns1;\s*import <stdio.h>;\s*class ctl\s*\{", sJava)

        ' A file that can't be written gives the failure message.
        File.Delete(pPath(infPrj.GenDirPathAbs, "ctl.java"))
        ' A folder with the output file's name makes writing ctl.java fail, so the single box must
        ' carry GEN_SRC_FAIL.
        Directory.CreateDirectory(pPath(infPrj.GenDirPathAbs, "ctl.java"))
        Assert.Contains(CMainMsgRes.GEN_SRC_FAIL, pClickMenu(CMainMnuRes.Inst.GEN_SRC_CODE).Single())
    End Sub

    ''' <summary> Generate > Source makes the output folder that a top-level component is written to. </summary>
    <Fact>
    Public Sub GenerateSource_MakesAMissingOutputFolder()
        Dim infPrj As CPrjInfo = pMakePrj(LOGIC_CODE)
        ' The generated-code folder is removed with its contents, so the success message and ctl.c
        ' show that generation creates it again.
        Directory.Delete(infPrj.GenDirPathAbs, True)
        Assert.Contains(CMainMsgRes.GEN_SRC_SUCCESS, pClickMenu(CMainMnuRes.Inst.GEN_SRC_CODE).Single())
        Assert.True(File.Exists(pPath(infPrj.GenDirPathAbs, "ctl.c")))
    End Sub

    <Fact>
    Public Sub GenerateBuildLoad_RunsGccAndTheLoadCommandInTheirFolders()
        Dim infPrj As CPrjInfo = pMakePrj(LOGIC_CODE)
        ' $src$ and $prj$ both stand for "ctl" here: the build compiles ctl.c into ctl.o inside
        ' the generated-code folder.
        infPrj.BuildCmdList.Add("gcc -Wall -c $src$.c -o $prj$.o", Nothing)
        infPrj.LoadDirPath = "load"
        Directory.CreateDirectory(pPath(infPrj.PrjDirPath, "load"))
        ' The load command runs in the "load" folder under the project folder, so "../gen" reaches
        ' the build's ctl.o; ctl_loaded.o turning up in load proves each command ran in its own
        ' folder.
        infPrj.LoadCmdList.Add("cp ../gen/$prj$.o $prj$_loaded.o", Nothing)

        Dim lstSeen As List(Of String) = pClickMenu(CMainMnuRes.Inst.GEN_BLD_LD)

        Assert.Contains(CMainMsgRes.LOAD_CMD_FINISHED, lstSeen.Single())
        Assert.True(File.Exists(pPath(infPrj.GenDirPathAbs, "ctl.o")))
        Assert.True(File.Exists(pPath(infPrj.PrjDirPath, "load/ctl_loaded.o")))
        ' On success no result list window is opened.
        Assert.Empty(MainForm().MdiChildren.OfType(Of FComListView)())
    End Sub

    <Fact>
    Public Sub GenerateBuild_CompileErrorListsItsLinesStopsTheListAndOpensTheFile()
        ' The undeclared identifier makes gcc fail on ctl.c.
        Dim infPrj As CPrjInfo = pMakePrj("g_iCnt = undeclared_x;" & vbCrLf)
        infPrj.BuildCmdList.Add("gcc -c $src$.c -o $prj$.o", Nothing)
        ' If this second command ran it would create after.txt in the generated-code folder; its
        ' absence shows the list stops at the first failing command.
        infPrj.BuildCmdList.Add("touch after.txt", Nothing)
        Dim sNote As String = FakeOpener()

        ' A compile error gives no message box; its lines go to the list window instead.
        Assert.Empty(pClickMenu(CMainMnuRes.Inst.GEN_AND_BLD))

        Assert.False(File.Exists(pPath(infPrj.GenDirPathAbs, "after.txt")))
        Dim lvw As ListView = CType(MainForm().MdiChildren.OfType(Of FComListView)().Single().Controls.Find("lvwInfo", True).Single(), ListView)
        Dim oItem As ListViewItem = lvw.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.Contains("error:"))
        Assert.Contains("undeclared_x", oItem.Text)
        oItem.Selected = True
        ' OnDoubleClick is protected, so it is invoked through reflection to act as the user's
        ' double-click on the selected error line, which opens ctl.c.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lvw, New Object() {EventArgs.Empty})
        Assert.Equal(pPath(infPrj.GenDirPathAbs, "ctl.c"), Opened(sNote))
    End Sub

    <Fact>
    Public Sub BuildAndLoad_NoCommandGivesMessageAndProjectConfiguration()
        pMakePrj(LOGIC_CODE)
        ' With no build or load commands, each item gives CMD_NONE and opens the project
        ' configuration on that item's tab.
        For Each sItem As String In New String() {CMainMnuRes.Inst.BLD, CMainMnuRes.Inst.LD}
            Assert.Contains(CMainMsgRes.CMD_NONE, pClickMenu(sItem).Single())
            Dim frm As FPrjInfo = MainForm().MdiChildren.OfType(Of FPrjInfo)().Single()
            Assert.Equal(If(sItem = CMainMnuRes.Inst.BLD, FPrjInfo.EViewTab.BLD_CMD, FPrjInfo.EViewTab.LOAD_CMD), frm.ViewTab)
            ' The form is closed, discarding with No, so the next pass finds exactly one FPrjInfo.
            WithDialogs(Sub() frm.Close(), DialogResult.No)
        Next
    End Sub

    <Fact>
    Public Sub Build_FailingCommandWithNoOutputNamesIt()
        pMakePrj(LOGIC_CODE).BuildCmdList.Add("false", Nothing)
        ' "false" exits with failure and prints nothing, so the message carries the command with
        ' both output parts empty.
        Assert.Contains(Util.CMsgMgr.MakeMsg(CMainMsgRes.CMD_FAILED, "false", "", ""), pClickMenu(CMainMnuRes.Inst.BLD).Single())
    End Sub

    <Fact>
    Public Sub BehaviorCText_IfElseLoopCaseAndTruthTable()
        ' The logic starts empty here and is built through the element API instead of parsed code.
        pMakePrj("")
        With m_behStep.ElementLogic
            CType(.AddNewElmPos(CActionBase.EElmType.G_IF_ELSE).Action, CLogicExpCondProcWithElse).MakeByCode("a > 0", "g_iCnt = 1;", "g_iCnt = 2;")
            CType(.AddNewElmPos(CActionBase.EElmType.LOOP_WHILE).Action, CActionLoopProc).MakeByCode("g_iCnt < 10", "g_iCnt++;")
            Dim oCase As CExpCaseProc = CType(.AddNewElmPos(CActionBase.EElmType.G_CASE).Action, CExpCaseProc)
            ' The case is cleared so only the two patterns added below appear, and the generator
            ' adds the default branch.
            oCase.Clear()
            oCase.Target = "a"
            oCase.AddPtrnWithCond("1", "g_iCnt = 3;")
            oCase.AddPtrnWithCond("2", "g_iCnt = 4;")
            ' Rows (T,T), (T,F) and (F,*) of the conditions a > 0 and a < 10.
            Dim oTruth As CLogicTruth = CType(.AddNewElmPos(CActionBase.EElmType.TRUTH).Action, CLogicTruth)
            ' A second condition is added so that TargetCond(1) exists below.
            oTruth.AddCond()
            With oTruth.PtrnTbl
                .TargetCond(0).ImportCode("a > 0")
                .TargetCond(1).ImportCode("a < 10")
                ' PtrnVal(row, condition): row 0 is (T,T), row 1 is (T,F), and row 2 has a > 0
                ' false with the second condition left as VAL_NONE.
                .PtrnVal(0, 0) = CCodeTblTargetCond.ETTblVal.VAL_T : .PtrnVal(0, 1) = CCodeTblTargetCond.ETTblVal.VAL_T
                .PtrnVal(1, 0) = CCodeTblTargetCond.ETTblVal.VAL_T : .PtrnVal(1, 1) = CCodeTblTargetCond.ETTblVal.VAL_F
                .PtrnVal(2, 0) = CCodeTblTargetCond.ETTblVal.VAL_F : .PtrnVal(2, 1) = CCodeTblTargetCond.ETTblVal.VAL_NONE
            End With
            For i As Integer = 0 To 2
                ' Row i gets the action g_iCnt = 5 + i: (T,T) gives 5 in the inner then-branch,
                ' (T,F) gives 6 in the inner else-branch, and (F,*) gives 7 in the outer
                ' else-branch.
                CType(oTruth.ProcList.Item(i), CLogicElement).ImportCode("g_iCnt = " & CStr(5 + i) & ";")
            Next
        End With

        ' The four elements appear in the order they were added.
        Assert.Equal("void Step(int a) { " & _
                     "if ( a > 0 ) { g_iCnt = 1; } else { g_iCnt = 2; } " & _
                     "while ( g_iCnt < 10 ) { g_iCnt++; } " & _
                     "switch ( a ) { case 1: g_iCnt = 3; break; case 2: g_iCnt = 4; break; default: break; } " & _
                     "if ( a > 0 ) { if ( a < 10 ) { g_iCnt = 5; } else { g_iCnt = 6; } } else { g_iCnt = 7; } }", _
                     pFlat(m_behStep.MakeCode()))
    End Sub

End Class
