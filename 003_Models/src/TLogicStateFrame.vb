' Edit view for a logic state chart that hosts a chart panel and a zoom panel, and routes
' lifecycle calls, data transfer, name search and replace, and highlighting to the base class
' first and then to the chart panel. A radio selector of chart edit modes and the chart's EditMode
' are kept in step both ways. When an item is added, whether by click or by menu, both return to
' Move mode. Changes on the zoom panel rescale the chart.
Option Strict On

Imports Models.Logics.Exp

Public Class TLogicStateFrame
    Inherits Models.TActionBase

    Private m_oLogger As Util.CLogMgr.Logger = _
          Models.CMainCtrl.GetLogger("MdlMake.Worker.Logic.Std.Make")

    ''' <summary>
    ''' DirectCast throws if DataInfo holds a type other than CLogicState, so DataInfo must be that
    ''' type before any member that uses this property runs.
    ''' </summary>
    Private ReadOnly Property pDataInfo() As CLogicState
        Get
            Return DirectCast(Me.DataInfo, CLogicState)
        End Get
    End Property

    Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        ChkNmOnCode = False
        ' A match in the base data wins; the logic state data is searched only if the base finds
        ' nothing.
        If MyBase.ChkNmOnCode(v_sNm) Then Return True

        Return Me.pDataInfo.ChkNmOnCode(v_sNm)
    End Function

    Public Overrides Sub ReplaceNmOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
        MyBase.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
        pDataInfo.ReplaceNmOnCode(v_sBefNm, v_sAftNm)

        ' The chart title is refreshed last, so it reflects the names already replaced in both the
        ' base and the state data.
        Me.pnlChart.UpdateDscnTitle()
    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        Me.pnlChart.HighlightText(v_sTarget)
    End Sub

    ''' <summary>
    ''' MyBase is not called, so edit panels are placed inside the chart panel and not in the base
    ''' container.
    ''' </summary>
    Public Overrides Sub AddPanel(ByVal v_oPanel As TActionEditPanel)
        Me.pnlChart.AddControl(v_oPanel)
    End Sub


    Public Overrides Sub Init()
        MyBase.Init()
        Dim oMsgRes As CStdMsgRes = CStdMsgRes.Inst

        ' The order of the AddDataWithToolTip calls between AddBegin and AddEnd sets the order of
        ' the buttons. Fix is selected at the start.
        With Me.rdoEditModeSelect
            .AddBegin()
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.Fix, _
                     "", My.Resources.ResMdlIcon.StopHS, oMsgRes.TOOL_TIP_CHART_MODE_FIX)
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.Move, _
                     "", My.Resources.ResMdlIcon.PointerHS, oMsgRes.TOOL_TIP_CHART_MODE_MOVE)
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.State, _
                     "", My.Resources.ResMdlIcon.state, oMsgRes.TOOL_TIP_CHART_MODE_STATE)
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.Trans, _
                     "", My.Resources.ResMdlIcon.trans, oMsgRes.TOOL_TIP_CHART_MODE_TRANS)
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.Start, _
                     "", My.Resources.ResMdlIcon.start_state, oMsgRes.TOOL_TIP_CHART_MODE_START)
            .AddDataWithToolTip(TLogicStateConts.EChartEditMode.Memo, _
                     "", My.Resources.ResMdlIcon.TextboxHS, oMsgRes.TOOL_TIP_CHART_MODE_MEMO)
            .AddEnd()
            .SelectedData = TLogicStateConts.EChartEditMode.Fix
        End With

        Me.pnlChart.Init()
        ' The chart gets its parent after its own Init, so the chart can call back into this view.
        Me.pnlChart.SetParentCtrl(Me)
        Me.pnlZoom.Init()
    End Sub

    Public Overrides Sub EditViewClosed(ByVal v_recExpElm As Models.Logics.Exp.CActionBase, _
                                        ByVal v_pnlEdit As TActionEditPanel, ByVal v_oTagInfo As Object)
        Me.pnlChart.EditViewClosed(v_recExpElm, v_pnlEdit, v_oTagInfo)
    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        CStdMsgRes.InitRes()
        Me.pnlZoom.LoadCtlRes()
    End Sub

    Public Overrides Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.SetInfo(v_recLogicExp)
        Me.pnlChart.SetInfo(v_recLogicExp)
    End Sub

    Public Overrides Sub GetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.GetInfo(v_recLogicExp)
        Me.pnlChart.GetInfo(v_recLogicExp)

        With pDataInfo
            ' After the chart writes into the record, the state and transition position lists are
            ' passed to the chart to correct their links.
            pnlChart.CorrectPosLink(.StatePosList, .TransPosList)
        End With

    End Sub


    Public Overrides Function ChkValid() As Boolean
        ' No checks of its own are added, so the result is whatever the base check returns.
        ChkValid = MyBase.ChkValid()
        If ChkValid = False Then Return False

        Return True
    End Function

    Public Overrides Sub Term()
        MyBase.Term()
        Me.pnlChart.Term()
        Me.pnlZoom.Term()
    End Sub

    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()
        Me.pnlChart.UpdateDscnTitle()
    End Sub

    Private Sub rdoTool_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles rdoEditModeSelect.Selected
        ' v_oData is one of the EChartEditMode values registered in Init.
        Me.pnlChart.EditMode = CType(v_oData, TLogicStateConts.EChartEditMode)
    End Sub

    Private Sub FStdEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.pnlChart
            ' Keeps a 2-pixel margin on the right and bottom, for example client width 800 with
            ' Left 10 gives a width of 788.
            .Width = Me.ClientSize.Width - .Left - 2
            .Height = Me.ClientSize.Height - .Top - 2
        End With

    End Sub


    Private Sub pnlZoom_ScaleChanged(ByVal v_iPercent As Integer) Handles pnlZoom.ScaleChanged
        With Me.pnlChart
            .SetScale(v_iPercent)
            ' Combo positions are updated after the scale changes, so they match the new zoom.
            .UpdateComboPos()
        End With
    End Sub


    Private Sub pnlChart_EditModeChangedByMenu(ByVal v_eEditMode As TLogicStateConts.EChartEditMode) Handles pnlChart.EditModeChangedByMenu
        ' Mirrors a mode change made from the chart's menu into the selector.
        Me.rdoEditModeSelect.SelectedData = v_eEditMode
    End Sub

    Private Sub pnlChart_ItemAdded(ByVal v_oItem As BoxView.CElm) Handles pnlChart.ItemAdded
        ' Both the selector and the chart are switched only when the mode is not already Move.
        If Me.pnlChart.EditMode <> TLogicStateConts.EChartEditMode.Move Then
            Me.rdoEditModeSelect.SelectedData = TLogicStateConts.EChartEditMode.Move
            Me.pnlChart.EditMode = TLogicStateConts.EChartEditMode.Move
        End If
    End Sub

    Private Sub pnlChart_ItemAddedByMenu(ByVal v_recPos As Models.Mdl.Pos.CFigure) Handles pnlChart.ItemAddedByMenu
        ' Unlike ItemAdded, this handler always sets Move without checking the current mode.
        Me.rdoEditModeSelect.SelectedData = TLogicStateConts.EChartEditMode.Move
        Me.pnlChart.EditMode = TLogicStateConts.EChartEditMode.Move
    End Sub

End Class
