Imports Models
Imports Models.Logics.Exp
Imports Models.Mdl.Behavior
Imports System.Reflection

''' <summary>
''' The model editing jobs from the model manager: a behavior's logic chart (FrmBehavior),
''' Modeling, the component editor (FrmComponent) and the node options (FEffector); and the rules
''' the charts rest on (block type change, flow linking, code made into logic).
''' </summary>
Public Class EditTests
    Implements IDisposable

    ''' <summary> Each test ends with its project closed, its changes dropped. </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClosePrj()
    End Sub

#Region "Helpers"
    Private Shared Sub Click(ByVal v_btn As Object)
        CType(Fld(v_btn, "btnBase"), Button).PerformClick()
    End Sub

    ''' <summary> Mouse down/move/up (and the click of an up) on a control, as the user's mouse. </summary>
    Private Shared Sub Mouse(ByVal v_ctl As Object, ByVal v_sKind As String, ByVal x As Integer, ByVal y As Integer)
        Dim e As New MouseEventArgs(MouseButtons.Left, If(v_sKind = "Move", 0, 1), x, y, 0)
        Dim t As Type = GetType(Control)
        t.GetMethod("OnMouse" & v_sKind, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(v_ctl, {e})
        If v_sKind = "Up" Then t.GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(v_ctl, {e})
    End Sub

    Private Shared Sub Drag(ByVal v_ctl As Object, ByVal v_pntFr As Point, ByVal v_pntTo As Point)
        Mouse(v_ctl, "Down", v_pntFr.X, v_pntFr.Y)
        For i As Integer = 1 To 5
            Mouse(v_ctl, "Move", v_pntFr.X + (v_pntTo.X - v_pntFr.X) * i \ 5, v_pntFr.Y + (v_pntTo.Y - v_pntFr.Y) * i \ 5)
        Next
        Mouse(v_ctl, "Up", v_pntTo.X, v_pntTo.Y)
    End Sub

    ''' <summary> A code box shows its code read-only until double-clicked; then the code is typed. </summary>
    Private Shared Sub TypeCode(ByVal v_ac As Control, ByVal v_sCode As String)
        Dim txt As Control = CType(Fld(v_ac, "txtCode"), Control)
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(
            Fld(Fld(txt, "txtData"), "txtData"), {New MouseEventArgs(MouseButtons.Left, 2, 2, 2, 0)})
        txt.Text = v_sCode
    End Sub

    ''' <summary> The code boxes of an editor panel: its condition boxes first, then the others. </summary>
    Private Shared Function Codes(ByVal v_ctl As Control) As List(Of Control)
        Dim fnAll As Func(Of Control, IEnumerable(Of Control)) = Nothing
        fnAll = Function(c) c.Controls.OfType(Of Control).SelectMany(Function(ch) If(TypeOf ch Is TActionCode, {ch}, fnAll(ch)))
        Dim fnInCond As Func(Of Control, Boolean) = Function(c) c.Parent IsNot Nothing AndAlso (TypeOf c.Parent Is TSubActionCondElmBase OrElse fnInCond(c.Parent))
        Return fnAll(v_ctl).OrderBy(Function(c) If(fnInCond(c), 0, 1)).ToList()
    End Function

    Private Shared Sub EditCell(ByVal v_grd As TComGrdDef, ByVal r As Integer, ByVal c As Integer, ByVal v_s As String)
        Dim dg As DataGridView = CType(Fld(v_grd, "grdView"), DataGridView)
        dg.CurrentCell = dg(c, r)
        dg.BeginEdit(True)
        dg.EditingControl.Text = v_s
        dg.EndEdit()
    End Sub

    Private Shared Function CompNode() As TreeNode
        Return Tree().Nodes(0).Nodes(0).Nodes(0)
    End Function

    ''' <summary> Save Project, Close Project, and open it again from the recent-projects list. </summary>
    Private Shared Function SaveAndReopen() As CComponent
        MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.SAVE).PerformClick()
        ClosePrj()
        MenuPath(CMainMnuRes.Inst.FILE).DropDownItems.OfType(Of ToolStripItem)().First(Function(m) m.Text.StartsWith("&1 ")).PerformClick()
        Return CType(CompNode().Tag, CComponent)
    End Function

    ''' <summary>
    ''' Opens the behavior's editor from the model manager and closes the code editor that a
    ''' one-block logic opens by itself, showing the chart. Returns the form and its chart.
    ''' </summary>
    Private Shared Function OpenBehavior(ByVal v_iIdx As Integer, ByRef r_oChart As TLogicElementConts) As FrmBehavior
        TreeMenu(CompNode().Nodes(v_iIdx), CStr(CInt(CComMnu.EMenu.EDIT)))
        Dim frm As FrmBehavior = MainForm().MdiChildren.OfType(Of FrmBehavior)().Single()
        Dim oFrame As Object = Fld(frm, "m_pnlLogicExp")
        r_oChart = CType(Fld(oFrame, "pnlChart"), TLogicElementConts)
        Dim lst As Util.CList = CType(Fld(oFrame, "m_lstEditingExpList"), Util.CList)
        If lst.Count > 0 Then Click(Fld(lst.Item(0), "btnClose"))
        Return frm
    End Function

    Private Shared Function Logic(ByVal v_oChart As TLogicElementConts) As CLogicElement
        Return CType(v_oChart.DataInfo, CLogicElement)
    End Function

    Private Shared Function Blk(ByVal v_oChart As TLogicElementConts, ByVal v_iIdx As Integer) As CLogicElement.CPosAction
        Return CType(Logic(v_oChart).ActionPosList.GetElm(v_iIdx), CLogicElement.CPosAction)
    End Function

    ''' <summary> The chart's right-click menu on the field: a new block of the kind at v_pnt. </summary>
    Private Shared Sub AddBlock(ByVal v_oChart As TLogicElementConts, ByVal v_eKind As CMnuElementPnl.EMenu, ByVal v_pnt As Point)
        Dim mnu As Util.CMnu = CType(Fld(v_oChart, "m_mnuPanel"), Util.CMnu)
        mnu.RealPos = v_pnt
        Menu(mnu, CStr(CInt(v_eKind)))
    End Sub

    ''' <summary> The block's menu item v_eKey (edit, delete, a type, Modeling...). </summary>
    Private Shared Sub BlockMenu(ByVal v_oChart As TLogicElementConts, ByVal v_oBlk As Object, ByVal v_iKey As Integer)
        Menu(CType(Fld(v_oChart, "m_mnuAction"), Util.CMnu), CStr(v_iKey), v_oBlk)
    End Sub

    ''' <summary> Opens the block's editor panel in the chart and returns it. </summary>
    Private Shared Function EditBlock(ByVal v_oChart As TLogicElementConts, ByVal v_oBlk As Object) As Control
        BlockMenu(v_oChart, v_oBlk, CComMnu.EMenu.EDIT)
        Dim lst As Util.CList = CType(Fld(Fld(v_oChart.ParentForm, "m_pnlLogicExp"), "m_lstEditingExpList"), Util.CList)
        Return CType(lst.Item(lst.Count - 1), Control)
    End Function

    Private Shared Function Field(ByVal v_oChart As Object) As Control
        Return CType(Fld(Fld(v_oChart, "pnlBoxView"), "pnlChrt"), Control)
    End Function
#End Region

#Region "Jobs"
    ''' <summary>
    ''' An if-else and a loop block added on the chart, linked by a flow drawn with the mouse,
    ''' their conditions and code typed into their editors; closing the form updates it and
    ''' rewrites the component's .mdl, and the reopened model gives the same code.
    ''' </summary>
    <Fact>
    Public Sub BehaviorChart_IfElseAndLoopWithFlow_WrittenAndReopened()
        Dim sDir As String = NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        CType(Fld(frm, "txtComment"), Control).Text = "step"
        CType(Fld(frm, "txtArg"), Control).Text = "int a"

        AddBlock(oChart, CMnuElementPnl.EMenu.G_IF_ELSE, New Point(150, 20))
        AddBlock(oChart, CMnuElementPnl.EMenu.CODE, New Point(150, 120))
        BlockMenu(oChart, Blk(oChart, 2), TLogicElementConts.EElmMenu.G_LOOP)
        Menu(CType(Fld(oChart, "m_mnuPanel"), Util.CMnu), CStr(CInt(CMnuElementPnl.EMenu.MODE_FLOW)))
        Drag(Field(oChart), New Point(175, 45), New Point(175, 145))
        ' What the chart's paint draws (its paint hides a failure).
        Using bmp As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(bmp)
            oChart.ItemMgr.DrawItem(g)
        End Using

        Dim pnl As Control = EditBlock(oChart, Blk(oChart, 1))
        Dim lstCode As List(Of Control) = Codes(pnl)
        TypeCode(lstCode(0), "a > 0")
        TypeCode(lstCode(1), "b = 1;")
        TypeCode(lstCode(2), "b = 2;")
        Click(Fld(pnl, "btnClose"))
        pnl = EditBlock(oChart, Blk(oChart, 2))
        TypeCode(Codes(pnl)(0), "i < 10")
        TypeCode(Codes(pnl)(1), "i++;")
        Click(Fld(pnl, "btnClose"))

        Dim cmbZoom As ComboBox = CType(Fld(Fld(Fld(frm, "m_pnlLogicExp"), "pnlZoom"), "cmbScale"), ComboBox)
        cmbZoom.SelectedItem = 50
        Assert.Equal(New Point(200, 200), CType(Fld(oChart, "pnlBoxView"), BoxView.TField).GetRealPosWithScale(New Point(100, 100)))
        cmbZoom.SelectedItem = 100

        Assert.Contains("Update?", WithDialogs(Sub() frm.Close(), DialogResult.Yes).Single())
        Dim sCode As String = CType(CompNode().Nodes(0).Tag, CBehavior).ElementLogic.MakeCode()
        Assert.Matches("if \( a > 0 \) \{\s*b = 1;\s*\}\s*else \{\s*b = 2;\s*\}\s*while \( i < 10 \) \{\s*i\+\+;", sCode)
        Assert.Contains("a &gt; 0", IO.File.ReadAllText(sDir & "/mdl/behavior/Node/Component.mdl"))

        Dim oBehavior As CBehavior = CType(SaveAndReopen().ChildNodes.GetElm(0), CBehavior)
        Assert.Equal({"step", "int a", sCode}, {oBehavior.Dscn, oBehavior.Arg, oBehavior.ElementLogic.MakeCode()})
    End Sub

    ''' <summary> Modeling on a code block replaces it by the if-else and loop blocks of its code. </summary>
    <Fact>
    Public Sub Modeling_CodeBlockBecomesIfElseAndLoopBlocks()
        NewPrj()
        TreeMenu(CompNode().Nodes(0), CStr(CInt(CComMnu.EMenu.EDIT)))
        Dim frm As FrmBehavior = MainForm().MdiChildren.OfType(Of FrmBehavior)().Single()
        ' The lone code block opens in its editor; its code is typed there and the editor closed.
        Dim pnl As Control = CType(CType(Fld(Fld(frm, "m_pnlLogicExp"), "m_lstEditingExpList"), Util.CList).Item(0), Control)
        TypeCode(Codes(pnl)(0), "if (x > 0) {" & vbLf & "y = 1;" & vbLf & "} else {" & vbLf & "y = 2;" & vbLf & "}" & vbLf & "while (k) {" & vbLf & "k--;" & vbLf & "}")
        Click(Fld(pnl, "btnClose"))
        Dim oChart As TLogicElementConts = CType(Fld(Fld(frm, "m_pnlLogicExp"), "pnlChart"), TLogicElementConts)

        BlockMenu(oChart, Blk(oChart, 0), TLogicElementConts.EElmMenu.MODELING)

        Assert.Equal({CActionBase.EElmType.G_IF_ELSE, CActionBase.EElmType.LOOP_WHILE},
                     Logic(oChart).ActionPosList.Cast(Of CLogicElement.CPosAction).Select(Function(p) p.Action.ElmType).ToArray())
        Assert.Matches("if \( x > 0 \) \{\s*y = 1;\s*\}\s*else \{\s*y = 2;\s*\}\s*while \( k \) \{\s*k--;", Logic(oChart).MakeCode())
    End Sub

    ''' <summary>
    ''' FrmComponent's comment, namespace, attributes, an include and a variable are written to the
    ''' component's .mdl on update and read back; its behaviors stay as they were.
    ''' </summary>
    <Fact>
    Public Sub Component_IncludeAndVariable_WrittenAndReopened()
        Dim sDir As String = NewPrj()
        TreeMenu(CompNode(), CStr(CInt(CComMnu.EMenu.EDIT)))
        Dim frm As FrmComponent = MainForm().MdiChildren.OfType(Of FrmComponent)().Single()
        CType(Fld(frm, "txtComment"), Control).Text = "counter unit"
        CType(Fld(frm, "txtNameSpace"), Control).Text = "ns1"
        CType(Fld(frm, "txtPreAttr"), Control).Text = "public"
        CType(Fld(frm, "txtPostAttr"), Control).Text = "extends Base"
        EditCell(CType(Fld(frm, "grdInc"), TComGrdDef), 0, 0, "<stdio.h>")
        Dim grdVar As TComGrdDef = CType(Fld(frm, "grdVar"), TComGrdDef)
        EditCell(grdVar, 0, 0, "int") : EditCell(grdVar, 0, 1, "g_cnt") : EditCell(grdVar, 0, 2, "count") : EditCell(grdVar, 0, 3, "0")

        Assert.Contains("Update?", WithDialogs(Sub() frm.Close(), DialogResult.Yes).Single())
        Assert.Contains("g_cnt", IO.File.ReadAllText(sDir & "/mdl/behavior/Node/Component.mdl"))
        ' The behaviors are not edited through the component and are kept, not added again.
        Assert.Equal(2, CompNode().Nodes.Count)

        Dim comp As CComponent = SaveAndReopen()
        Assert.Equal({"counter unit", "ns1", "public", "extends Base", "<stdio.h>"},
                     {comp.Dscn, comp.NameSpace_, comp.PreAttr, comp.PostAttr, CStr(comp.IncludeList(0))})
        Dim oVar As CVariable = CType(comp.VarList.Cast(Of Object).Single(), CVariable)
        Assert.Equal({"int", "g_cnt", "count", "0"}, {oVar.DataType, oVar.Nm, oVar.Dscn, oVar.DefValInput})
        Assert.Equal(2, comp.ChildNodes.Count)
    End Sub

    ''' <summary>
    ''' The folder's options: a macro typed into its grid, a parameter added and edited in
    ''' FComModifier (with its formula and replacer help), shown in the settings; written to the
    ''' folder's _option.opt on update and read back.
    ''' </summary>
    <Fact>
    Public Sub NodeOptions_MacroAndParameter_SavedAsOptionFile()
        Dim sDir As String = NewPrj()
        TreeMenu(Tree().Nodes(0).Nodes(0), "Option")
        Dim frm As FEffector = MainForm().MdiChildren.OfType(Of FEffector)().Single()
        Dim tab As TabControl = CType(Fld(frm, "tabBase"), TabControl)
        tab.SelectedTab = CType(Fld(frm, "tabMacro"), TabPage)
        Dim grdMacro As TComGrdDef = CType(Fld(Fld(frm, "pnlMacroList"), "grdList"), TComGrdDef)
        EditCell(grdMacro, 0, 0, "MAX_CNT") : EditCell(grdMacro, 0, 1, "10")

        tab.SelectedTab = CType(Fld(frm, "tabParamCreate"), TabPage)
        Dim bpnl As Object = Fld(Fld(frm, "pnlParamMake"), "bpnlDetailEdit")
        Click(Fld(bpnl, "btnAdd"))
        Click(Fld(bpnl, "btnEdit"))
        Dim frmParam As FComModifier = MainForm().MdiChildren.OfType(Of FComModifier)().Single()
        CType(Fld(frmParam, "txtNm"), Control).Text = "P_LEN"
        CType(Fld(frmParam, "txtDefVal"), Control).Text = "8"
        Assert.Contains("Formula", WithDialogs(Sub() Click(Fld(Fld(frmParam, "pnlFormula"), "btnFormulaHelp"))).Single())
        Assert.Contains("parameter", WithDialogs(Sub() Click(Fld(frmParam, "btnMacroHelp"))).Single())
        Click(Fld(frmParam, "btnOk"))
        Assert.True(frmParam.IsDisposed)
        Assert.Equal("P_LEN", CType(frm.DataInfo, Mdl.CMdlEffector).ParamSettings.Key(0))

        Assert.Contains("Update?", WithDialogs(Sub() frm.Close(), DialogResult.Yes).Single())
        Dim sOpt As String = IO.File.ReadAllText(sDir & "/mdl/behavior/Node/_option.opt")
        Assert.Contains("MAX_CNT", sOpt)
        Assert.Contains("P_LEN", sOpt)

        SaveAndReopen()
        With CType(Tree().Nodes(0).Nodes(0).Tag, Mdl.CNode).Effector
            Assert.Equal("10", CType(.MacroList.GetElm(0), Mdl.CSubMacroInf).Val)
            Assert.Equal("8", CType(.ParamList.GetElm(0), Mdl.CSubParamInf).DefVal)
        End With
    End Sub
#End Region

#Region "Rules"
    ''' <summary>
    ''' A block's type change through its menu builds the new action from the old one's code (a
    ''' code block's code becomes the if's body, an if's condition and body the loop's) and puts
    ''' it in the behavior's action list; a state block's editor takes a memo (FrmLogicExpMemo).
    ''' </summary>
    <Fact>
    Public Sub BlockTypeChange_KeepsCodeAndRegistersAction_StateTakesMemo()
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        Dim oBlk As CLogicElement.CPosAction = Blk(oChart, 0)
        CType(oBlk.Action, CActionCode).Code = "b = 1;"
        Dim oOld As CActionBase = oBlk.Action

        BlockMenu(oChart, oBlk, TLogicElementConts.EElmMenu.G_IF)
        CType(oBlk.Action, CActionCondProc).Cond.CondExp.ImportCode("a")
        Assert.Matches("^if \( a \) \{\s*b = 1;\s*\}\s*$", oBlk.Action.MakeCode())
        BlockMenu(oChart, oBlk, TLogicElementConts.EElmMenu.G_LOOP)
        Assert.Matches("^while \( a \) \{\s*b = 1;\s*\}\s*$", oBlk.Action.MakeCode())
        Dim lstActions As Mdl.CSubElmList = oBlk.Action.ParentBehaviorInfo.ExpList
        Assert.True(lstActions.GetIdx(oBlk.Action) >= 0)
        Assert.True(lstActions.GetIdx(oOld) < 0)

        BlockMenu(oChart, oBlk, TLogicElementConts.EElmMenu.LOGIC_STATE)
        Dim pnl As Control = EditBlock(oChart, oBlk)
        Dim oStateFrame As Object = Fld(pnl, "m_pnlLogicExpPanel")
        Dim oStateChart As Object = Fld(oStateFrame, "pnlChart")
        Fld(oStateFrame, "rdoEditModeSelect").SelectedData = TLogicStateConts.EChartEditMode.Memo
        Mouse(Field(oStateChart), "Down", 300, 60) : Mouse(Field(oStateChart), "Up", 300, 60)
        Fld(oStateFrame, "rdoEditModeSelect").SelectedData = TLogicStateConts.EChartEditMode.Fix
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(
            Field(oStateChart), {New MouseEventArgs(MouseButtons.Left, 2, 310, 70, 0)})
        Dim frmMemo As FrmLogicExpMemo = MainForm().MdiChildren.OfType(Of FrmLogicExpMemo)().Single()
        Fld(frmMemo, "pnlMemo").Val = "idle until start"
        Click(Fld(frmMemo, "btnOk"))
        Assert.Equal("idle until start", CType(CType(oBlk.Action, CLogicState).MemoList.GetElm(0), Mdl.CSubChrtMemoInf).Memo)
    End Sub

    ''' <summary>
    ''' A flow drawn in Flow mode is kept only when both ends are on blocks, and links them (the
    ''' code then runs from one to the other); a flow ending on the field is dropped. Deleting a
    ''' flow is undone and redone from the field's menu.
    ''' </summary>
    <Fact>
    Public Sub FlowLinking_KeptOnlyBetweenBlocks_DeleteUndoRedo()
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        AddBlock(oChart, CMnuElementPnl.EMenu.CODE, New Point(150, 120))
        CType(Blk(oChart, 0).Action, CActionCode).Code = "a = 1;"
        CType(Blk(oChart, 1).Action, CActionCode).Code = "b = 2;"
        Dim mnuPnl As Util.CMnu = CType(Fld(oChart, "m_mnuPanel"), Util.CMnu)
        Menu(mnuPnl, CStr(CInt(CMnuElementPnl.EMenu.MODE_FLOW)))
        Dim lstFlow As Mdl.Pos.CLineList = Logic(oChart).ConnectorPosList

        Drag(Field(oChart), New Point(60, 60), New Point(400, 250))
        Assert.Equal(0, lstFlow.Count)
        Drag(Field(oChart), New Point(60, 60), New Point(175, 145))
        Dim oFlow As Mdl.Pos.CLine = CType(lstFlow.GetElm(0), Mdl.Pos.CLine)
        Assert.Same(Blk(oChart, 0), oFlow.PosAreaFrom)
        Assert.Same(Blk(oChart, 1), oFlow.PosAreaTo)
        ' A block with an incoming flow is reached through it, after its predecessor.
        Assert.Matches("^\s*a = 1;\s*b = 2;\s*$", Logic(oChart).MakeCode())

        Menu(CType(Fld(oChart, "m_mnuConnector"), Util.CMnu), CStr(CInt(CComMnu.EMenu.DELETE)), oFlow)
        Assert.Equal(0, lstFlow.Count)
        Menu(mnuPnl, CStr(CInt(CComMnu.EMenu.UNDO)))
        Assert.Same(oFlow, lstFlow.GetElm(0))
        Menu(mnuPnl, CStr(CInt(CComMnu.EMenu.REDO)))
        Assert.Equal(0, lstFlow.Count)
    End Sub

    ''' <summary>
    ''' The Modeling parser's mapping of code to blocks: an if / else if / else chain gives an
    ''' if-elseif block, a switch a case block, a for a count loop, other statements a code block.
    ''' </summary>
    <Fact>
    Public Sub CodeToLogic_ChainSwitchForAndStatement()
        Dim sCode As String = "if (a) { b(); } else if (c) { d(); } else { e(); }" & vbLf &
                              "switch (m) { case 1: f(); break; default: break; }" & vbLf &
                              "for (i = 0; i < 3; i++) { g(); }" & vbLf & "h();"
        Dim oFunc As New CodeStruct.CodeElm.CBlockFunc
        oFunc.Proc = CType(CodeStruct.CMakeFragment.MakeElm(sCode), CodeStruct.CodeElm.CBlock)
        ' As Modeling does, the new logic shares a behavior's action list.
        Dim oBehavior As CBehavior = CType(CBehavior.GetNewRec(), CBehavior)
        oBehavior.InitOprt()
        Dim oLogic As New CLogicElement With {.ParentBehaviorInfo = oBehavior.ElementLogic.ParentBehaviorInfo}
        LogicExp.CActionMaker.MakeLogicExp(oFunc, oLogic)

        Assert.Equal({CActionBase.EElmType.G_MULTI_COND, CActionBase.EElmType.G_CASE, CActionBase.EElmType.LOOP_FOR, CActionBase.EElmType.CODE},
                     oLogic.ActionPosList.Cast(Of CLogicElement.CPosAction).Select(Function(p) p.Action.ElmType).ToArray())
    End Sub
#End Region

End Class
