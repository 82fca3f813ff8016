' Shows a condition-and-processing action as two stacked editors in a split container, with a
' condition panel in the top pane and a processing panel in the bottom pane. SetInfo must run
' first, because it builds both panels from the record's Cond and ProcExp parts and sizes the
' split from the record's row heights. The other overrides then forward menu, edit-mode, highlight
' and termination calls to those two panels. GetInfo writes the panel contents and the current
' split sizes back into the same kind of record, and element and flow events from the processing
' panel are re-raised as this control's own.
Option Strict On
Option Explicit On

Imports Models.Logics.Exp
Public Class TActionCondProc
    Inherits TActionBase
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '   Const Def
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '-------------------------------------------------------------------------------
    '   リソースロード
    '-------------------------------------------------------------------------------
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
    End Sub

    '-------------------------------------------------------------------------------
    '   挿入メニューの設定
    '   [引数]
    '       v_mnuInsertMenu : 挿入メニュー
    '-------------------------------------------------------------------------------
    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        ' The base is set up first, then the same menus are handed to each sub-panel, so insertion
        ' and selection work inside both the condition editor and the processing editor.
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)

        m_pnlCondElm.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        m_pnlProcElm.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    End Sub
    '-------------------------------------------------------------------------------
    '   編集モード設定
    '   [引数]
    '       v_bEditable : 編集するか否か
    '-------------------------------------------------------------------------------
    Public Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)

        ' Both panels take the same flag, so the condition part and the processing part become
        ' editable or read-only together.
        m_pnlCondElm.SetEditMode(v_bEditable)
        m_pnlProcElm.SetEditMode(v_bEditable)
    End Sub
    '-------------------------------------------------------------------------------
    '   情報設定
    '   [引数]
    '       v_recLogicExp : 設定する情報
    '-------------------------------------------------------------------------------
    Public Overrides Sub SetInfo( _
            ByVal v_recLogicExp As Logics.Exp.CActionBase _
        )
        MyBase.SetInfo(v_recLogicExp)

        ' Layout is suspended while the panels are created, docked and added, so the control is
        ' laid out once at ResumeLayout instead of after each change.
        Me.SuspendLayout()
        ' DirectCast throws InvalidCastException if the record is not a CActionCondProc, so
        ' callers must pass the matching record type.
        Dim recElm As CActionCondProc = DirectCast(v_recLogicExp, CActionCondProc)

        '-----------------------------------------------------------------------
        '   情報の設定
        '-----------------------------------------------------------------------
        '   条件式
        With recElm.TblSize
            Dim iTotalHeight As Integer = .GetTotalHeight()
            ' The top pane gets the condition row's share of the container height: a 300-pixel
            ' container with row heights 40 and 80 (total 120) gives CInt(300 * 40 / 120) = 100.
            ' GetTotalHeight must not be zero, or the quotient is not finite and CInt throws
            ' OverflowException.
            Dim iCellHeight As Integer = CInt(spltBase.Height * .CellHeightAry(0) / iTotalHeight)
            spltBase.SplitterDistance = iCellHeight
        End With
        ' The panel made from the condition must be a TSubActionCondElmBase, otherwise DirectCast
        ' throws.
        m_pnlCondElm = DirectCast(pCreatePanel(recElm.Cond), TSubActionCondElmBase)
        m_pnlCondElm.Dock = DockStyle.Fill

        '   処理式
        m_pnlProcElm = pCreatePanel(recElm.ProcExp)
        m_pnlProcElm.Dock = DockStyle.Fill

        '   追加
        spltBase.Panel1.Controls.Add(m_pnlCondElm)
        spltBase.Panel2.Controls.Add(m_pnlProcElm)

        Me.ResumeLayout()
    End Sub

    '-------------------------------------------------------------------------------
    '   情報取得
    '   [引数]
    '       v_recLogicExp : 取得する情報
    '-------------------------------------------------------------------------------
    Public Overrides Sub GetInfo( _
            ByVal v_recLogicExp As Logics.Exp.CActionBase _
        )
        MyBase.GetInfo(v_recLogicExp)
        Dim recElm As CActionCondProc = DirectCast(v_recLogicExp, CActionCondProc)

        '-----------------------------------------------------------------------
        '   情報の取得
        '-----------------------------------------------------------------------
        '   条件式
        m_pnlCondElm.GetInfo(recElm.Cond)

        '   処理式
        m_pnlProcElm.GetInfo(recElm.ProcExp)

        '   パネルサイズ
        With recElm.TblSize
            ' The stored sizes are the current pixel sizes, so a 300-pixel split at 100 stores 100
            ' and 200; SetInfo at the same height then gives back 300 * 100 / 300 = 100.
            .CellHeightAry(0) = spltBase.SplitterDistance
            .CellHeightAry(1) = spltBase.Height - spltBase.SplitterDistance
            .CellWidthAry(0) = spltBase.Width
        End With
    End Sub
    '-------------------------------------------------------------------------------
    '   終了処理
    '-------------------------------------------------------------------------------
    Public Overrides Sub Term()
        MyBase.Term()

        m_pnlCondElm.Term()
        m_pnlProcElm.Term()
    End Sub
    '-------------------------------------------------------------------------------
    '   有効条件チェック
    '   [戻り値]
    '       True：有効
    '-------------------------------------------------------------------------------
    Public Overrides Function ChkValid() As Boolean

        '   セミコロンが付与されているか？
        If m_pnlProcElm.pSemiColonChk() = False Then
            Return False
        End If

        Return True
    End Function
    '-------------------------------------------------------------------------------
    '   キーワード検索で見つかった場合、表示を切り替える
    '   [引数]
    '       v_sTarget : 検索ワード
    '-------------------------------------------------------------------------------
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        ' The search word goes to the base and to both panels, so a match in either part is
        ' highlighted.
        MyBase.HighlightText(v_sTarget)
        m_pnlCondElm.HighlightText(v_sTarget)
        m_pnlProcElm.HighlightText(v_sTarget)
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '   Public Method
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '-------------------------------------------------------------------------------
    '   コンストラクタ
    '-------------------------------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        spltBase.Dock = DockStyle.Fill
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '   Private Method
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '-------------------------------------------------------------------------------
    '   要素選択イベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_ElmClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction) Handles m_pnlProcElm.ElmSelected
        ' These four handlers relay the processing panel's element and flow events through the
        ' base class's Raise methods, so the owner sees them as events of this action;
        ' condition-panel events are not relayed here.
        RaiseElmSelected(v_recElm)
    End Sub
    '-------------------------------------------------------------------------------
    '   要素ダブルクリックイベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction) Handles m_pnlProcElm.ElmDblClick
        RaiseElmDblClick(v_recElm)
    End Sub
    '-------------------------------------------------------------------------------
    '   フロー選択イベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_FlowClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector) Handles m_pnlProcElm.FlowSelected
        RaiseFlowSelected(v_recFlow)
    End Sub
    '-------------------------------------------------------------------------------
    '   フローダブルクリックイベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector) Handles m_pnlProcElm.FlowDblClick
        RaiseFlowDblClick(v_recFlow)
    End Sub
End Class
