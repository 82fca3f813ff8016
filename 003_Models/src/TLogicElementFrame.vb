' Hosts a flow-chart editor for one logic element expression, made of a mode selector, a chart
' panel and a zoom panel. Lifecycle calls (Init, SetInfo, GetInfo, Term) run the base class first
' and then pass on to the chart. Name checks and replacements go to both the base and the element
' data. Clicks on arrows and blocks are cast to connector or action positions and raised again as
' flow or element events. The edit mode is kept in step between the radio buttons and the chart in
' both directions.
Imports Util.CLogMgr
Partial Public Class TLogicElementFrame
    Inherits Models.TActionBase

    '=========================================================================
    ' 定数定義
    '=========================================================================
    ' ログ出力
    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Worker.Logic.Std.Make")

    '=========================================================================
    ' クラス変数宣言
    '=========================================================================

    '=========================================================================
    ' プロパティ定義
    '=========================================================================

    Private ReadOnly Property pDataInfo() As Models.Logics.Exp.CLogicElement
        Get
            ' Exposes the data held by the base class as a logic element, so that element-level
            ' name checks and replacements can be called on it.
            Return Me.DataInfo
        End Get
    End Property

    '=========================================================================
    ' オーバーライド処理
    '=========================================================================

    '-------------------------------------------------------------------------
    ' 出力条件確認処理
    '-------------------------------------------------------------------------
    Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        ' The base's own names are checked first, and the element data is searched only when the
        ' base finds no match.
        If MyBase.ChkNmOnCode(v_sNm) = True Then Return True
        Return Me.pDataInfo.ChkNmOnCode(v_sNm)
    End Function

    Public Overrides Sub ReplaceNmOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String)

        MyBase.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
        ' The element data is renamed before the chart titles are refreshed, so the chart shows
        ' the new name.
        Me.pDataInfo.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
        Me.pnlChart.UpdateDscnTitle()

    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)

        MyBase.HighlightText(v_sTarget)
        ' Highlighting is applied to the base view and also to every item drawn in the chart.
        Me.pnlChart.HighlightText(v_sTarget)

    End Sub

    Public Overrides Sub AddPanel(ByVal v_oPanel As Models.TActionEditPanel)
        ' Edit panels are placed on the chart panel, not directly on this frame.
        Me.pnlChart.AddControl(v_oPanel)
    End Sub

    '-------------------------------------------------------------------------
    ' 初期処理
    '-------------------------------------------------------------------------
    Public Overrides Sub Init()
        ' Holds the message resources that supply the tooltip text for the mode buttons below.
        Dim oMsg As CMsgResLogics = CMsgResLogics.Inst

        MyBase.Init()

        ' モードボタン設定
        Dim btns As Models.TComRdoEnum = Me.rdoEditModeSelect
        ' AddBegin and AddEnd enclose the four entries. Each has empty text, so a button shows
        ' only its icon and tooltip, in the order Fix, Move, Elm, Flow.
        btns.AddBegin()

        btns.AddDataWithToolTip(Models.TLogicElementConts.EChartEditMode.Fix, "", My.Resources.ResMdlIcon.StopHS, oMsg.TOOL_TIP_CHART_MODE_FIX)
        btns.AddDataWithToolTip(Models.TLogicElementConts.EChartEditMode.Move, "", My.Resources.ResMdlIcon.PointerHS, oMsg.TOOL_TIP_CHART_MODE_MOVE)
        btns.AddDataWithToolTip(Models.TLogicElementConts.EChartEditMode.Elm, "", My.Resources.ResMdlIcon.seq_elm, oMsg.TOOL_TIP_CHART_MODE_ELM)
        btns.AddDataWithToolTip(Models.TLogicElementConts.EChartEditMode.Flow, "", My.Resources.ResMdlIcon.seq_flow, oMsg.TOOL_TIP_CHART_MODE_FLOW)
        btns.AddEnd()

        ' モードボタン選択
        btns.SelectedData = Models.TLogicElementConts.EChartEditMode.Fix

        ' 図の初期化
        Me.pnlChart.Init()
        ' The zoom panel is initialised after the chart, which receives scale changes from it.
        Me.pnlZoom.Init()

    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        CStdMsgRes.InitRes() 'v20.0 未保存画面での閉じる対応 チェックメソッドでメッセージを使用するため

        'ｺﾝﾄﾛｰﾙの更新
        Me.pnlZoom.LoadCtlRes()
    End Sub

    '-------------------------------------------------------------------------
    ' 設定処理
    '-------------------------------------------------------------------------
    Public Overrides Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        ' Plain SetInfo always allows the single-element editor to open automatically. Callers
        ' that must not open it use SetInfoExt with False.
        Me.SetInfoExt(v_recLogicExp, True)
    End Sub

    Public Sub SetInfoExt(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase, ByVal v_bSingleElmSeq As Boolean)
        ' The base stores the data first. Any open editor is then closed before the chart is
        ' rebuilt, so no panel stays attached to the previous data.
        MyBase.SetInfo(v_recLogicExp)


        ' 一旦コードエディタを消す
        Me.CloseEditingPanel()

        ' 図の再設定
        Me.pnlChart.SetInfo(v_recLogicExp)

        ' 要素が一つの場合、そのエディタを自動表示する
        If v_bSingleElmSeq = True Then
            ' With the flag True, DirectCast requires the data to be a CLogicElement; any other
            ' type throws InvalidCastException.
            With DirectCast(v_recLogicExp, Models.Logics.Exp.CLogicElement)
                If .IsSingleElm = True Then
                    ' ElmType 0 is the type that ViewElmEditPanel opens in comment mode, so a lone
                    ' element of that type gets no automatic editor.
                    If .GetSingleElm.Action.ElmType <> 0 Then
                        Me.pnlChart.ViewElmEditPanelSub(.GetSingleElm, True)
                    End If
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Opens the editor for one chart block in the given area. Comment mode is chosen from ElmType:
    ''' for example, ElmType 0 sets bCommnet to True, and any other value leaves it False.
    ''' </summary>
    Public Overloads Sub ViewElmEditPanel(ByVal v_recExpElm As Models.Logics.Exp.CLogicElement.CPosAction, ByVal v_rctEditArea As Rectangle, ByVal v_bMaximized As Boolean)

        With v_recExpElm
            Dim bCommnet As Boolean = False
            If .Action.ElmType = 0 Then bCommnet = True
            Me.ViewEditPanelOfExp(.Action, v_recExpElm, v_rctEditArea, v_bMaximized, False, bCommnet)
        End With

    End Sub

    '-------------------------------------------------------------------------
    ' 取得処理
    '-------------------------------------------------------------------------
    Public Overrides Sub GetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.GetInfo(v_recLogicExp)
        ' The base fills its fields first, then the chart writes its own state into the same
        ' object.
        Me.pnlChart.GetInfo(v_recLogicExp)
    End Sub

    '-------------------------------------------------------------------------
    ' 確認処理
    '-------------------------------------------------------------------------
    Public Overrides Function ChkValid() As Boolean
        ' Only the base checks apply; the chart adds no validation of its own.
        If MyBase.ChkValid() = False Then Return False

        Return True
    End Function

    '-------------------------------------------------------------------------
    ' 終期処理
    '-------------------------------------------------------------------------
    Public Overrides Sub Term()
        ' Base termination runs before the chart and the zoom panel are terminated, the reverse of
        ' the order used in Init.
        MyBase.Term()

        ' 図の終期化
        Me.pnlChart.Term()
        Me.pnlZoom.Term()
    End Sub

    '項目の名称の更新
    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()
        Me.pnlChart.UpdateDscnTitle()
    End Sub

    Protected Overrides Sub pUpdateView()

        MyBase.pUpdateView()
        ' Every view update also refreshes the item titles drawn in the chart.
        Me.pnlChart.UpdateDscnTitle()

    End Sub

    Public Overrides Sub EditViewClosed(ByVal v_recExpElm As Models.Logics.Exp.CActionBase, ByVal v_pnlEdit As Models.TActionEditPanel, ByVal v_oTagInfo As Object)
        ' Editor-closed notifications are handled only by the chart.
        Me.pnlChart.EditViewClosed(v_recExpElm, v_pnlEdit, v_oTagInfo)
    End Sub

    '=========================================================================
    ' UI イベント処理
    '=========================================================================

    Private Sub rdoTool_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles rdoEditModeSelect.Selected
        ' v_oData is one of the EChartEditMode values added in Init, and it is passed to the chart
        ' unchanged.
        Me.pnlChart.EditMode = v_oData
    End Sub

    Private Sub TLogicElementFrame_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The chart is repainted every time this frame paints.
        ' The chart has its own back colour (designer), so its repaint does not paint this frame again.
        Me.pnlChart.Refresh()
    End Sub

    Private Sub FStdEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.pnlChart
            ' Keeps a 2-pixel margin on the right and bottom. For example, a client width of 800
            ' with the chart at Left 10 gives a width of 788.
            .Width = Me.ClientSize.Width - .Left - 2
            .Height = Me.ClientSize.Height - .Top - 2
        End With
    End Sub

    Private Sub pnlZoom_ScaleChanged(ByVal v_iPercent As Integer) Handles pnlZoom.ScaleChanged
        ' The percentage from the zoom panel is the chart's scale.
        Me.pnlChart.SetScale(v_iPercent)
    End Sub

    '=========================================================================
    ' その他イベント処理
    '=========================================================================

    Private Sub pnlChart_ArrowClick(ByVal v_recPosDir As Models.Mdl.Pos.CLine) Handles pnlChart.ArrowSelected
        ' Every arrow from the chart is assumed to be a connector position; any other line type
        ' makes DirectCast throw.
        Me.RaiseFlowSelected(DirectCast(v_recPosDir, Models.Logics.Exp.CLogicElement.CPosConnector))
    End Sub

    Private Sub pnlChart_ArrowDblClick(ByVal v_recPosDir As Models.Mdl.Pos.CLine) Handles pnlChart.ArrowDblClick
        Me.RaiseFlowDblClick(DirectCast(v_recPosDir, Models.Logics.Exp.CLogicElement.CPosConnector))
    End Sub

    Private Sub pnlChart_BlockClick(ByVal v_recPosArea As Models.Mdl.Pos.CRect) Handles pnlChart.BlockSelected
        ' Every block from the chart is assumed to be an action position, as for arrows above.
        Me.RaiseElmSelected(DirectCast(v_recPosArea, Logics.Exp.CLogicElement.CPosAction))
    End Sub

    Private Sub pnlChart_BlockDblClick(ByVal v_recPosArea As Models.Mdl.Pos.CRect) Handles pnlChart.BlockDblClick
        Me.RaiseElmDblClick(DirectCast(v_recPosArea, Logics.Exp.CLogicElement.CPosAction))
    End Sub

    Private Sub pnlChart_EditModeChangedByMenu(ByVal v_eEditMode As Models.TLogicElementConts.EChartEditMode) Handles pnlChart.EditModeChangedByMenu
        ' Keeps the buttons showing the mode that the chart's menu selected.
        Me.rdoEditModeSelect.SelectedData = v_eEditMode
    End Sub

    Private Sub pnlChart_ItemAdded(ByVal v_oItem As BoxView.CElm) Handles pnlChart.ItemAdded
        ' 初回だけ呼ばれる
        If Me.pnlChart.EditMode <> TLogicElementConts.EChartEditMode.Move Then
            Me.rdoEditModeSelect.SelectedData = Models.TLogicElementConts.EChartEditMode.Move
            Me.pnlChart.EditMode = Models.TLogicElementConts.EChartEditMode.Move
        End If
    End Sub

    Private Sub pnlChart_ItemAddedByMenu(ByVal v_recPos As Models.Mdl.Pos.CFigure) Handles pnlChart.ItemAddedByMenu
        ' Unlike ItemAdded, this switches to Move whatever the current mode.
        Me.rdoEditModeSelect.SelectedData = Models.TLogicElementConts.EChartEditMode.Move
        Me.pnlChart.EditMode = Models.TLogicElementConts.EChartEditMode.Move
    End Sub

    Private Sub pnlChart_ElmEditRequest(ByVal v_recExpElm As Models.Logics.Exp.CLogicElement.CPosAction, ByVal v_bMaxmized As Boolean) Handles pnlChart.ElmEditRequest
        With v_recExpElm

            ' The area starts as the block's own rectangle, and the editor is maximized if the
            ' block stores that flag or the request asks for it. When not maximized, a stored edit
            ' area replaces the block rectangle. For example: request False, flag False and
            ' HasEditArea True gives EditArea, not maximized; request True gives Area, maximized.
            Dim rctEditArea As Rectangle = .Area
            Dim bMaximized As Boolean = .EditAreaIsMaxized
            If v_bMaxmized = True Then bMaximized = True
            If bMaximized = False AndAlso .HasEditArea = True Then rctEditArea = .EditArea

            Me.ViewElmEditPanel(v_recExpElm, rctEditArea, bMaximized)
        End With
    End Sub

End Class
