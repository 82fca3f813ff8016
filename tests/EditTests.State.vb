Imports Models
Imports Models.Logics.Exp
Imports Models.Mdl.Behavior
Imports System.Reflection

Partial Public Class EditTests

    ''' <summary>
    ''' A behavior's block changed to a state model and double-clicked: its state chart opens.
    ''' Returns the chart's frame and field; v_bTrans adds the state STATE_2 and a transition to it
    ''' from STATE_0 (at 135,125), whose line passes 235,125.
    ''' </summary>
    Private Shared Function OpenStateChart(ByVal v_bTrans As Boolean, ByRef r_ctlField As Control) As Object
        NewPrj()
        Dim oChart As TLogicElementConts = Nothing
        Dim frm As FrmBehavior = OpenBehavior(0, oChart)
        BlockMenu(oChart, Blk(oChart, 0), TLogicElementConts.EElmMenu.LOGIC_STATE)
        DblClick(Field(oChart), 20, 30)
        Dim oFrame As Object = Fld(EditorOf(Fld(frm, "m_pnlLogicExp")), "m_pnlLogicExpPanel")
        Dim rdo As Object = Fld(oFrame, "rdoEditModeSelect")
        r_ctlField = Field(Fld(oFrame, "pnlChart"))
        If v_bTrans Then
            rdo.SelectedData = TLogicStateConts.EChartEditMode.State
            Drag(r_ctlField, New Point(300, 100), New Point(370, 150))
            rdo.SelectedData = TLogicStateConts.EChartEditMode.Trans
            Drag(r_ctlField, New Point(135, 125), New Point(335, 125))
            rdo.SelectedData = TLogicStateConts.EChartEditMode.Fix
        End If
        Return oFrame
    End Function

    ''' <summary> Click, then double-click, at a point of a chart's field. </summary>
    Private Shared Sub DblClick(ByVal v_ctl As Control, ByVal x As Integer, ByVal y As Integer)
        Mouse(v_ctl, "Down", x, y) : Mouse(v_ctl, "Up", x, y) : Mouse(v_ctl, "DoubleClick", x, y)
    End Sub

    ''' <summary> The editor panel last opened in a frame's chart. </summary>
    Private Shared Function EditorOf(ByVal v_oFrame As Object) As Control
        Dim lst As Util.CList = CType(Fld(v_oFrame, "m_lstEditingExpList"), Util.CList)
        Return CType(lst.Item(lst.Count - 1), Control)
    End Function

    ''' <summary> A state's editor opens on double-click; its ID, name and code come back when it is reopened. </summary>
    <Fact>
    Public Sub StateChart_StateEditor_KeepsNameAndCode()
        Dim ctlField As Control = Nothing
        Dim oFrame As Object = OpenStateChart(False, ctlField)
        DblClick(ctlField, 135, 125)
        Dim pnl As Control = EditorOf(oFrame)
        Fld(Fld(pnl, "m_pnlLogicExpPanel"), "txtNm").Text = "RUN"
        Fld(Fld(pnl, "m_pnlLogicExpPanel"), "txtDscn").Text = "running"
        TypeCode(Codes(pnl)(0), "x = 1;")
        Click(Fld(pnl, "btnClose"))

        DblClick(ctlField, 135, 125)
        pnl = EditorOf(oFrame)
        Assert.Equal({"RUN", "running", "x = 1;"}, {Fld(Fld(pnl, "m_pnlLogicExpPanel"), "txtNm").Text,
                     Fld(Fld(pnl, "m_pnlLogicExpPanel"), "txtDscn").Text, Fld(Codes(pnl)(0), "txtCode").Text})
    End Sub

    ''' <summary>
    ''' A transition's editor opens on double-click and the program stays idle (its frame is not
    ''' painted over and over); its condition guards the state change in the behavior's code.
    ''' </summary>
    <Fact>
    Public Sub StateChart_TransitionEditor_OpensIdleAndKeepsCondition()
        Dim ctlField As Control = Nothing
        Dim oFrame As Object = OpenStateChart(True, ctlField)
        DblClick(ctlField, 235, 125)
        Dim pnl As Control = EditorOf(oFrame)
        Dim oCondFrame As Control = CType(Fld(Fld(pnl, "m_pnlLogicExpPanel"), "m_pnlProcElm"), Control)
        ' A repaint loop keeps DoEvents from returning; hiding the frame after 100 paints ends it.
        Dim iPaint As Integer = 0
        AddHandler oCondFrame.Paint, Sub(o, e)
                                         iPaint += 1
                                         If iPaint > 100 Then oCondFrame.Hide()
                                     End Sub
        For i As Integer = 1 To 10
            Application.DoEvents() : Threading.Thread.Sleep(50)
        Next
        Assert.InRange(iPaint, 1, 100)

        TypeCode(Codes(pnl)(0), "a > 0")
        Click(Fld(pnl, "btnClose"))
        WithDialogs(Sub() oFrame.ParentForm.Close(), DialogResult.Yes)
        Assert.Matches("case BEHAVIOR_ELM_\d+_STATE_0:[^:]*if \( a > 0 \) \{\s*\w+ = BEHAVIOR_ELM_\d+_STATE_2;",
                       CType(CompNode().Nodes(0).Tag, CBehavior).ElementLogic.MakeCode())
    End Sub

    ''' <summary> A state's menu adds a state and a transition to it, whatever the chart's edit mode. </summary>
    <Fact>
    Public Sub StateChart_StateMenu_AddsStateWithTransition()
        Dim ctlField As Control = Nothing
        Dim oFrame As Object = OpenStateChart(False, ctlField)
        Dim oChart As Object = Fld(oFrame, "pnlChart")
        Dim oState As CLogicState = CType(Fld(oChart, "pDataInfo"), CLogicState)
        Fld(oFrame, "rdoEditModeSelect").SelectedData = TLogicStateConts.EChartEditMode.State
        Menu(CType(Fld(oChart, "m_mnuState"), Util.CMnu), CStr(TLogicStateConts.EStateAddDir.TO_RIGHT), oState.StatePosList.GetElm(1))
        WithDialogs(Sub() oFrame.ParentForm.Close(), DialogResult.Yes)
        Assert.Matches("case BEHAVIOR_ELM_\d+_STATE_0:[^:]*\w+ = BEHAVIOR_ELM_\d+_STATE_2;",
                       CType(CompNode().Nodes(0).Tag, CBehavior).ElementLogic.MakeCode())
    End Sub
End Class
