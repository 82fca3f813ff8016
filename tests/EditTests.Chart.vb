Imports Models
Imports Models.Logics.Exp
Imports Models.Mdl.Behavior
Imports System.Reflection

''' <summary> A behavior's logic chart: deleting and moving blocks, and the case block's cells and rows. </summary>
Partial Public Class EditTests

    ''' <summary>
    ''' In the chain x = 1; -> y = 2; -> x = 3; a deleted or cut block takes its flows with it (undo
    ''' brings them back), and Update and Generate write the rest of the chain in order.
    ''' </summary>
    <Fact>
    Public Sub ChartDeleteAndCut_BlockTakesItsFlows_RestGenerated()
        NewPrj()
        CMainCtrl.CurPrj.GenLang = CComEnumValue.EGenLang.C_LNG
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        BlockMenu(oChart, Blk(oChart, 0), TLogicElementConts.EElmMenu.ELM_ADD_DOWN)
        BlockMenu(oChart, Blk(oChart, 1), TLogicElementConts.EElmMenu.ELM_ADD_DOWN)
        For i As Integer = 0 To 2
            CType(Blk(oChart, i).Action, CActionCode).Code = {"x = 1;", "y = 2;", "x = 3;"}(i)
        Next
        Dim lstFlow As Mdl.Pos.CLineList = Logic(oChart).ConnectorPosList

        BlockMenu(oChart, Blk(oChart, 2), CComMnu.EMenu.DELETE)
        Assert.Equal(1, lstFlow.Count)
        Assert.Matches("^\s*x = 1;\s*y = 2;\s*$", Logic(oChart).MakeCode())
        Menu(CType(Fld(oChart, "m_mnuPanel"), Util.CMnu), CStr(CInt(CComMnu.EMenu.UNDO)))
        Assert.Equal(2, lstFlow.Count)
        Assert.Matches("^\s*x = 1;\s*y = 2;\s*x = 3;\s*$", Logic(oChart).MakeCode())

        BlockMenu(oChart, Blk(oChart, 0), CComMnu.EMenu.CUT)
        Assert.Equal(1, lstFlow.Count)
        WithDialogs(Sub() frm.Close(), DialogResult.Yes)
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.GEN, CMainMnuRes.Inst.GEN_SRC_CODE).PerformClick())
        Assert.Matches("\{\s*y = 2;\s*x = 3;\s*\}", IO.File.ReadAllText(CMainCtrl.CurPrj.GenDirPathAbs & "/Node/Component.c"))
    End Sub

    ''' <summary> A window message handed to the control's own window procedure, as the message loop does. </summary>
    Private Shared Sub WndMsg(ByVal v_ctl As Control, ByVal v_iMsg As Integer, ByVal v_iWParam As Integer)
        GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(v_ctl,
            {Message.Create(v_ctl.Handle, v_iMsg, New IntPtr(v_iWParam), New IntPtr(&H50005))})
    End Sub

    ''' <summary>
    ''' A case block's cell double-clicked and typed into: each key down and its character go to the
    ''' focused box; Enter ends the cell.
    ''' </summary>
    Private Shared Sub TypeInCell(ByVal v_oLbl As Object, ByVal v_sKeys As String)
        Dim lbl As Control = CType(Fld(v_oLbl, "lblLabel"), Control)
        For Each iMsg As Integer In {&H201, &H202, &H203, &H202}
            WndMsg(lbl, iMsg, If(iMsg = &H202, 0, 1))
        Next
        Dim fnFocused As Func(Of Control, Control) = Nothing
        fnFocused = Function(c) If(c.Focused, c, c.Controls.Cast(Of Control).Select(fnFocused).FirstOrDefault(Function(f) f IsNot Nothing))
        Dim txt As Control = fnFocused(MainForm())
        For Each ch As Char In v_sKeys
            WndMsg(txt, &H100, AscW(Char.ToUpper(ch)))
            WndMsg(txt, &H102, AscW(ch))
        Next
    End Sub

    ''' <summary>
    ''' A case block built by hand: target m, values 1 and 2 and a blank default typed into its
    ''' cells, two code cells; closing the editor (its button takes the focus) and Update keep them,
    ''' and Generate writes the switch.
    ''' </summary>
    <Fact>
    Public Sub CaseBlock_TypedTargetAndValues_KeptAndGenerated()
        NewPrj()
        CMainCtrl.CurPrj.GenLang = CComEnumValue.EGenLang.C_LNG
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        BlockMenu(oChart, Blk(oChart, 0), TLogicElementConts.EElmMenu.G_CASE)
        Dim pnl As Control = EditBlock(oChart, Blk(oChart, 0))
        Dim tbl As Object = Fld(Fld(pnl, "m_pnlLogicExpPanel"), "pnlCtlTbl")
        TypeInCell(tbl.ClmHeader(0), "m" & vbCr)
        TypeInCell(tbl(0, 0), "1" & vbCr)
        TypeInCell(tbl(1, 0), "2" & vbCr)
        TypeCode(Codes(pnl)(0), "a = 1;")
        TypeCode(Codes(pnl)(1), "a = 2;")
        Dim btn As Control = CType(Fld(Fld(pnl, "btnClose"), "btnBase"), Control)
        Assert.Empty(WithDialogs(Sub()
                                     WndMsg(btn, &H201, 1)
                                     WndMsg(btn, &H202, 0)
                                 End Sub))

        WithDialogs(Sub() frm.Close(), DialogResult.Yes)
        WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.GEN, CMainMnuRes.Inst.GEN_SRC_CODE).PerformClick())
        Assert.Matches("switch \( m \) \{\s*case 1:\s*a = 1;\s*break;\s*case 2:\s*a = 2;\s*break;\s*default:\s*break;\s*\}",
                       IO.File.ReadAllText(CMainCtrl.CurPrj.GenDirPathAbs & "/Node/Component.c"))
    End Sub

    ''' <summary>
    ''' Up to top on a case block's third row puts it first and moves the rows above it down one,
    ''' in the table and in the generated switch.
    ''' </summary>
    <Fact>
    Public Sub CaseBlock_RowUpToTop_ShiftsTheRowsAbove()
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        OpenBehavior(0, oChart)
        BlockMenu(oChart, Blk(oChart, 0), TLogicElementConts.EElmMenu.G_CASE)
        Dim pnl As Control = EditBlock(oChart, Blk(oChart, 0))
        Dim oExp As Object = Fld(pnl, "m_pnlLogicExpPanel")
        Dim tbl As Object = Fld(oExp, "pnlCtlTbl")
        Dim mnuRow As Util.CMnu = CType(Fld(oExp, "m_oRowMenu"), Util.CMnu)
        Menu(mnuRow, CStr(CInt(CComMnu.EMenu.ADD)), 1)
        TypeInCell(tbl.ClmHeader(0), "m" & vbCr)
        For i As Integer = 0 To 2
            TypeInCell(tbl(i, 0), CStr(i + 1) & vbCr)
            TypeCode(Codes(pnl)(i), "a = " & CStr(i + 1) & ";")
        Next

        Menu(mnuRow, CStr(CInt(CComMnu.EMenu.UP_TO_TOP)), 2)
        Assert.Equal({"3", "1", "2"}, Enumerable.Range(0, 3).Select(Function(i) CType(Fld(tbl(i, 0), "lblLabel"), Control).Text))
        Dim btn As Control = CType(Fld(Fld(pnl, "btnClose"), "btnBase"), Control)
        WithDialogs(Sub()
                        WndMsg(btn, &H201, 1)
                        WndMsg(btn, &H202, 0)
                    End Sub)
        Assert.Matches("case 3:\s*a = 3;\s*break;\s*case 1:\s*a = 1;\s*break;\s*case 2:\s*a = 2;", Logic(oChart).MakeCode())
    End Sub

    ''' <summary>
    ''' Two blocks taken in a rubber band and dragged together in Move mode: both blocks' records
    ''' take the new places.
    ''' </summary>
    <Fact>
    Public Sub ChartGroupDrag_MovesEveryBlockRecord()
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        OpenBehavior(0, oChart)
        AddBlock(oChart, CMnuElementPnl.EMenu.CODE, New Point(150, 120))
        Menu(CType(Fld(oChart, "m_mnuPanel"), Util.CMnu), CStr(CInt(CMnuElementPnl.EMenu.MODE_MOVE)))
        Dim ptA0 As Point = Blk(oChart, 0).Area.Location
        Dim ptA1 As Point = Blk(oChart, 1).Area.Location

        Drag(Field(oChart), New Point(3, 3), New Point(400, 250))
        Drag(Field(oChart), ptA1 + New Size(20, 10), ptA1 + New Size(70, 50))
        Assert.Equal(ptA0 + New Size(50, 40), Blk(oChart, 0).Area.Location)
        Assert.Equal(ptA1 + New Size(50, 40), Blk(oChart, 1).Area.Location)
    End Sub

End Class
