Imports System.IO
Imports Models
Imports Models.Mdl
Imports Models.Mdl.Behavior
Imports Models.Logics.Exp

''' <summary>
''' Generate > Source, Build and Load (JOBS.md 19-20) through FMain's menus.
''' </summary>
Public Class GenTests

    Private Const LOGIC_CODE As String = "if (a > 0) {" & vbCrLf & "g_iCnt = 1;" & vbCrLf & "} else {" & vbCrLf & "g_iCnt = 2;" & vbCrLf & "}" & vbCrLf & _
        "while (g_iCnt < 10) {" & vbCrLf & "g_iCnt++;" & vbCrLf & "}" & vbCrLf

    ''' <summary>
    ''' A project made as New Project does, with a component (an include and a variable) and a
    ''' behavior whose logic the Modeling item's parser made from LOGIC_CODE; it is current.
    ''' </summary>
    Private Function pMakePrj() As CPrjInfo
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "hgen_" & Guid.NewGuid().ToString("N"), "p1")
        Dim infPrj As New CPrjInfo()
        infPrj.ResetInfo(sDir, True)
        infPrj.InitPrj()

        Dim comp As CComponent = CType(CComponent.GetNewRec(), CComponent)
        comp.Nm = "ctl"
        comp.InitOprt()
        infPrj.MdlCtrl.BehaviorRoot.AddChild(comp)
        comp.IncludeList.Add("<stdio.h>", Nothing)
        Dim oVar As CVariable = CType(CVariable.GetNewRec(), CVariable)
        oVar.Nm = "g_iCnt" : oVar.DataType = "int" : oVar.DefValInput = "0"
        comp.AddVar(oVar)

        Dim beh As CBehavior = CType(comp.AddBehaviorNode(), CBehavior)
        beh.Nm = "Step" : beh.Arg = "int a"
        With beh.ElementLogic
            .RemoveElm(CType(.ActionPosList.GetElm(0), CLogicElement.CPosAction))
            Dim blk As New CodeStruct.CodeElm.CBlockFunc
            blk.Proc = CType(CodeStruct.CMakeFragment.MakeElm(LOGIC_CODE), CodeStruct.CodeElm.CBlock)
            LogicExp.CActionMaker.MakeLogicExp(blk, beh.ElementLogic)
        End With

        infPrj.StorePrjAndMdl()
        CMainCtrl.CurPrj = infPrj
        TestApp.MainForm().ChangePrjMenu(True)
        Return infPrj
    End Function

    <Fact>
    Public Sub Explore()
        TestApp.MainForm()
        Dim infPrj As CPrjInfo = pMakePrj()
        Dim bRes As Boolean = infPrj.CodeGen()
        File.WriteAllText("/tmp/hgen_explore.txt", bRes & vbLf & infPrj.GenDirPathAbs & vbLf & _
            String.Join(vbLf, Directory.GetFiles(infPrj.PrjDirPath, "*", SearchOption.AllDirectories)))
    End Sub

End Class
