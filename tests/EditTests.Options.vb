Imports Models
Imports Models.Logics.Exp
Imports Models.Mdl.Behavior
Imports System.Reflection

''' <summary>
''' Case and truth-table blocks through the behavior's update, and the node options: a code
''' modifier's text settings, its checks on OK, and the reach of a node's options in generation.
''' </summary>
Partial Public Class EditTests

#Region "Helpers"
    ''' <summary> Generate > Source; the text of the generated file v_sFileNm. </summary>
    Private Shared Function GenSrc(ByVal v_sFileNm As String) As String
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.GEN, CMainMnuRes.Inst.GEN_SRC_CODE).PerformClick())
        Return IO.File.ReadAllText(IO.Directory.GetFiles(CMainCtrl.CurPrj.GenDirPathAbs, v_sFileNm, IO.SearchOption.AllDirectories).Single())
    End Function

    Private Shared Function OptionForm(ByVal v_nd As TreeNode) As FEffector
        TreeMenu(v_nd, "Option")
        Return MainForm().MdiChildren.OfType(Of FEffector)().Single()
    End Function

    ''' <summary> The Option form's modifier tab: Add, then Edit (FComModifier) of the new one. </summary>
    Private Shared Function NewModifier(ByVal v_frm As FEffector, ByVal v_sNm As String, ByVal v_sDef As String) As FComModifier
        CType(Fld(v_frm, "tabBase"), TabControl).SelectedTab = CType(Fld(v_frm, "tabParamCreate"), TabPage)
        Dim bpnl As Object = Fld(Fld(v_frm, "pnlParamMake"), "bpnlDetailEdit")
        Click(Fld(bpnl, "btnAdd"))
        CType(Fld(Fld(Fld(v_frm, "pnlParamMake"), "grdParamList"), "grdList"), TComGrdDef).SetCellSelected(
            CType(v_frm.DataInfo, Mdl.CMdlEffector).ParamList.Count - 1, 0)
        Click(Fld(bpnl, "btnEdit"))
        Dim frmParam As FComModifier = MainForm().MdiChildren.OfType(Of FComModifier)().Single()
        CType(Fld(frmParam, "txtNm"), Control).Text = v_sNm
        CType(Fld(frmParam, "txtDefVal"), Control).Text = v_sDef
        Return frmParam
    End Function

    ''' <summary> The text box of the v_iIdx-th setting on the Option form's settings tab. </summary>
    Private Shared Function SettingTxt(ByVal v_frm As FEffector, ByVal v_iIdx As Integer) As Control
        Return CType(Fld(CType(Fld(Fld(v_frm, "pnlParamSelect"), "m_lstItem"), Util.CList).Item(v_iIdx), "txtVal"), Control)
    End Function

    ''' <summary> The node's Option form: the replacer v_sNm = v_sVal typed into its first row, then updated. </summary>
    Private Shared Sub SetReplacer(ByVal v_nd As TreeNode, ByVal v_sNm As String, ByVal v_sVal As String)
        Dim frm As FEffector = OptionForm(v_nd)
        CType(Fld(frm, "tabBase"), TabControl).SelectedTab = CType(Fld(frm, "tabMacro"), TabPage)
        Dim grd As TComGrdDef = CType(Fld(Fld(frm, "pnlMacroList"), "grdList"), TComGrdDef)
        EditCell(grd, 0, 0, v_sNm) : EditCell(grd, 0, 1, v_sVal)
        WithDialogs(Sub() frm.Close(), DialogResult.Yes)
    End Sub

    ''' <summary> The code of the first block of the component's first behavior. </summary>
    Private Shared Sub SetCode(ByVal v_ndComp As TreeNode, ByVal v_sCode As String)
        Dim oLogic As CLogicElement = CType(v_ndComp.Nodes(0).Tag, CBehavior).ElementLogic
        CType(CType(oLogic.ActionPosList.GetElm(0), CLogicElement.CPosAction).Action, CActionCode).Code = v_sCode
    End Sub
#End Region

    ''' <summary>
    ''' A case block with three cases and a truth table keep their actions through the behavior's
    ''' update, save and reopen; the generated source has the case bodies.
    ''' </summary>
    <Fact>
    Public Sub CaseAndTruthBlocks_KeepActionsThroughUpdateAndReopen()
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        AddBlock(oChart, CMnuElementPnl.EMenu.G_CASE, New Point(150, 120))
        AddBlock(oChart, CMnuElementPnl.EMenu.LOGIC_TRUTH, New Point(150, 250))
        Dim oCase As CExpCaseProc = CType(Blk(oChart, 1).Action, CExpCaseProc)
        oCase.Clear()
        oCase.Target = "m"
        For i As Integer = 1 To 3
            oCase.AddPtrnWithCond(CStr(i), "c = " & CStr(10 * i) & ";")
        Next
        Dim oTruth As CLogicTruth = CType(Blk(oChart, 2).Action, CLogicTruth)
        oTruth.PtrnTbl.TargetCond(0).ImportCode("a > 0")
        For i As Integer = 0 To 2
            CType(oTruth.ProcList.Item(i), CLogicElement).ImportCode("t = " & CStr(i) & ";")
        Next
        Dim sCode As String = Logic(oChart).MakeCode()
        Assert.Matches("case 3:\s*c = 30;[\s\S]*t = 2;", sCode)

        Assert.Contains("Update?", WithDialogs(Sub() frm.Close(), DialogResult.Yes).Single())
        Assert.Equal(sCode, CType(CompNode().Nodes(0).Tag, CBehavior).ElementLogic.MakeCode())
        SaveAndReopen()
        Assert.Equal(sCode, CType(CompNode().Nodes(0).Tag, CBehavior).ElementLogic.MakeCode())
        Assert.Matches("case 3:\s*c = 30;", GenSrc("Component.java"))
        ' The chart draws the truth table's actions again.
        OpenBehavior(0, oChart)
    End Sub

    ''' <summary>
    ''' Text settings of two code modifiers show their defaults, take what is typed, and keep it
    ''' through the options' update, Save, Close and Open Project; the options then close without asking.
    ''' </summary>
    <Fact>
    Public Sub ModifierTextSettings_ShowDefaultsAndKeepTypedValue()
        NewPrj()
        Dim frm As FEffector = OptionForm(Tree().Nodes(0).Nodes(0))
        Click(Fld(NewModifier(frm, "P_A", "5"), "btnOk"))
        Click(Fld(NewModifier(frm, "P_B", "1"), "btnOk"))
        Assert.Equal({"5", "1"}, {SettingTxt(frm, 0).Text, SettingTxt(frm, 1).Text})
        SettingTxt(frm, 1).Text = "7"
        Assert.Contains("Update?", WithDialogs(Sub() frm.Close(), DialogResult.Yes).Single())
        SaveAndReopen()

        frm = OptionForm(Tree().Nodes(0).Nodes(0))
        Assert.Equal({"5", "7"}, {SettingTxt(frm, 0).Text, SettingTxt(frm, 1).Text})
        Assert.Empty(WithDialogs(Sub() frm.Close(), DialogResult.No))
    End Sub

    ''' <summary>
    ''' FComModifier's OK: a name that another modifier has, and a default that is not one of the
    ''' choices' code values (a pull-down's Value column, a check box's 1 or 0), are warned of and the
    ''' form stays open; the defaults 8 and 0 are saved, and the pull-down's is shown on the settings tab.
    ''' </summary>
    <Fact>
    Public Sub ModifierOk_WarnsOfDuplicateNameAndUnlistedDefault()
        NewPrj()
        Dim frm As FEffector = OptionForm(Tree().Nodes(0).Nodes(0))
        Click(Fld(NewModifier(frm, "P_A", "5"), "btnOk"))
        Dim frmParam As FComModifier = NewModifier(frm, "P_A", "high")
        Assert.Contains("is duplicated", WithDialogs(Sub() Click(Fld(frmParam, "btnOk"))).Single())
        CType(Fld(frmParam, "txtNm"), Control).Text = "P_B"
        CType(Fld(frmParam, "cmbInputMode"), TComCmbEnum).SelectedKey = CStr(CInt(CComEnumValue.InputMode.SLCT))
        Dim grd As TComGrdDef = CType(Fld(frmParam, "grdChoices"), TComGrdDef)
        EditCell(grd, 0, 0, "low") : EditCell(grd, 0, 1, "2") : EditCell(grd, 1, 0, "high") : EditCell(grd, 1, 1, "8")
        Assert.Contains("Default", WithDialogs(Sub() Click(Fld(frmParam, "btnOk"))).Single())
        CType(Fld(frmParam, "txtDefVal"), Control).Text = "8"
        Assert.Empty(WithDialogs(Sub() Click(Fld(frmParam, "btnOk"))))
        ' The new pull-down on the settings tab shows the default's row.
        Dim pnlSet As Object = CType(Fld(Fld(frm, "pnlParamSelect"), "m_lstItem"), Util.CList).Item(1)
        Assert.Equal("high", CType(Fld(pnlSet, "cmbVal"), Control).Controls(0).Text)

        frmParam = NewModifier(frm, "P_C", "2")
        CType(Fld(frmParam, "cmbInputMode"), TComCmbEnum).SelectedKey = CStr(CInt(CComEnumValue.InputMode.CHK))
        Assert.Contains("Default", WithDialogs(Sub() Click(Fld(frmParam, "btnOk"))).Single())
        Assert.False(frmParam.IsDisposed)
        CType(Fld(frmParam, "txtDefVal"), Control).Text = "0"
        Assert.Empty(WithDialogs(Sub() Click(Fld(frmParam, "btnOk"))))
        Assert.True(frmParam.IsDisposed)
        Dim lstParam As Object = CType(frm.DataInfo, Mdl.CMdlEffector).ParamList
        Assert.Equal({"8", "0"}, {CType(lstParam.GetElm(1), Mdl.CSubParamInf).DefVal, CType(lstParam.GetElm(2), Mdl.CSubParamInf).DefVal})
    End Sub

    ''' <summary>
    ''' Generate > Source: a component's own replacer holds for it only; the component generated
    ''' after it gets its folder's value.
    ''' </summary>
    <Fact>
    Public Sub GenerateSource_ComponentOptionsHoldForItOnly()
        NewPrj()
        TreeMenu(Tree().Nodes(0).Nodes(0), "AddComponent")
        TreeMenu(Tree().Nodes(0).Nodes(0).Nodes(1), "AddBehavior")
        SetReplacer(Tree().Nodes(0).Nodes(0), "LIMIT", "50")
        SetReplacer(CompNode(), "LIMIT", "75")
        SetCode(CompNode(), "int w = LIMIT;")
        SetCode(Tree().Nodes(0).Nodes(0).Nodes(1), "int w = LIMIT;")

        Assert.Contains("int w = 75;", GenSrc("Component.java"))
        Assert.Contains("int w = 50;", GenSrc("Component_1.java"))
    End Sub

End Class
