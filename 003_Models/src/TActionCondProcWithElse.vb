' Shows a condition action with a true branch and an else branch. A condition panel sits in the
' top pane of a split container, and below it a 2-by-2 table holds a "T" label with the ProcExp
' panel and an "F" label with the ElseProcExp panel. SetInfo builds all panels and sizes the split
' and the table from the record, and must run before the other overrides, which forward menu,
' edit-mode, highlight, validity and termination calls to the three panels. Both branch panels
' share one set of handlers that re-raise their element and flow events as this control's own;
' SetInfo attaches these handlers and Term detaches them.
Option Strict On
Option Explicit On

Imports Models.Logics.Exp
Imports Models.Logics
Imports Models.Mdl.Sb
Public Class TActionCondProcWithElse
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
    ''' <summary>
    ''' The branch panels have no fields of their own. Each property reads and writes a cell of
    ''' pnlCtlTbl, cell (0, 1) for the true branch and cell (1, 1) for the else branch, and reading
    ''' throws InvalidCastException if the cell holds a control that is not a TActionBase.
    ''' </summary>
    Private Property pProcPanelT() As TActionBase
        Get
            Return DirectCast(pnlCtlTbl(0, 1), TActionBase)
        End Get
        Set(ByVal value As TActionBase)
            pnlCtlTbl(0, 1) = value
        End Set
    End Property
    Private Property pProcPanelF() As TActionBase
        Get
            Return DirectCast(pnlCtlTbl(1, 1), TActionBase)
        End Get
        Set(ByVal value As TActionBase)
            pnlCtlTbl(1, 1) = value
        End Set
    End Property
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '   Protected Method
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '-------------------------------------------------------------------------------
    '   挿入メニューの設定
    '   [引数]
    '       v_mnuInsertMenu : 挿入メニュー
    '-------------------------------------------------------------------------------
    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        ' The same insert and selection menus go to the condition panel and to both branch panels,
        ' so insertion works in each of the three editors.
        m_pnlCondElm.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        pProcPanelT.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        pProcPanelF.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    End Sub
    '-------------------------------------------------------------------------------
    '   編集モード設定
    '   [引数]
    '       v_bEditable : 編集するか否か
    '-------------------------------------------------------------------------------
    Public Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)

        m_pnlCondElm.SetEditMode(v_bEditable)
        pProcPanelT.SetEditMode(v_bEditable)
        pProcPanelF.SetEditMode(v_bEditable)
    End Sub
    '-------------------------------------------------------------------------------
    '   終了処理
    '-------------------------------------------------------------------------------
    Public Overrides Sub Term()
        MyBase.Term()

        ' Handlers are removed from the same panel instances that SetInfo attached them to, and
        ' this happens before those panels are terminated, so the terminated panels no longer call
        ' back into this control.
        With pProcPanelT
            RemoveHandler .ElmSelected, AddressOf m_pnlProcElm_ElmClick
            RemoveHandler .ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            RemoveHandler .FlowSelected, AddressOf m_pnlProcElm_FlowClick
            RemoveHandler .FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
        End With
        With pProcPanelF
            RemoveHandler .ElmSelected, AddressOf m_pnlProcElm_ElmClick
            RemoveHandler .ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            RemoveHandler .FlowSelected, AddressOf m_pnlProcElm_FlowClick
            RemoveHandler .FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
        End With

        '   各パネルの終了処理
        m_pnlCondElm.Term()
        pProcPanelT.Term()
        pProcPanelF.Term()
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

        Me.SuspendLayout()
        ' The table's layout is suspended as well, since its cells are reset, resized and refilled
        ' below.
        pnlCtlTbl.SuspendLayout()
        ' The record must be a CLogicExpCondProcWithElse, or DirectCast throws
        ' InvalidCastException.
        Dim recElm As CLogicExpCondProcWithElse = DirectCast(v_recLogicExp, CLogicExpCondProcWithElse)

        '-----------------------------------------------------------------------
        '   情報の設定
        '-----------------------------------------------------------------------
        '   条件式
        With recElm.TblSize
            Dim iTotalHeight As Integer = .GetTotalHeight()
            ' This is the same proportional split as the single-branch action: a 300-pixel
            ' container with a condition row of 40 out of a total of 160 gives CInt(300 * 40 /
            ' 160) = 75. A zero total makes CInt throw OverflowException.
            Dim iCellHeight As Integer = CInt(spltBase.Height * .CellHeightAry(0) / iTotalHeight)
            spltBase.SplitterDistance = iCellHeight
        End With
        With recElm
            m_pnlCondElm = DirectCast(pCreatePanel(.Cond), TSubActionCondElmBase)
            m_pnlCondElm.Dock = DockStyle.Fill

            '   処理式
            pnlCtlTbl.ResetTbl(2, 2)

            '   大きさ
            Dim tblSize As CTblSize = DirectCast(.TblSize.Clone(), CTblSize)
            ' Row 0 of the record sizes the condition pane through the splitter, so it is removed
            ' here, and the remaining rows and columns size the table's cells.
            tblSize.RemoveRow(0)
            pnlCtlTbl.SetCellSizeAry(tblSize)

            Dim lbl As TComLblDef
            lbl = pCreateCondLabel("T")
            lbl.BackColor = .GetViewBgColorExt(CApConf.ELogicExpColor.COND_T)
            ' The first index pairs a label with its branch panel. Index 0 holds the "T" label and
            ' the ProcExp panel, and index 1 holds the "F" label and the ElseProcExp panel; each
            ' label is coloured from the record's COND_T or COND_F setting.
            pnlCtlTbl(0, 0) = lbl
            pProcPanelT = pCreatePanel(.ProcExp)

            lbl = pCreateCondLabel("F")
            lbl.BackColor = .GetViewBgColorExt(CApConf.ELogicExpColor.COND_F)
            pnlCtlTbl(1, 0) = lbl
            pProcPanelF = pCreatePanel(.ElseProcExp)
        End With

        With pProcPanelT
            ' The branch panels live in table cells rather than in WithEvents fields, so Handles
            ' cannot be used. Both panels are wired by hand to the same four handlers, and Term
            ' removes exactly these handlers.
            AddHandler .ElmSelected, AddressOf m_pnlProcElm_ElmClick
            AddHandler .ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            AddHandler .FlowSelected, AddressOf m_pnlProcElm_FlowClick
            AddHandler .FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
        End With
        With pProcPanelF
            AddHandler .ElmSelected, AddressOf m_pnlProcElm_ElmClick
            AddHandler .ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            AddHandler .FlowSelected, AddressOf m_pnlProcElm_FlowClick
            AddHandler .FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
        End With

        m_pnlCondElm.AjustPanel()

        '   条件式を追加
        spltBase.Panel1.Controls.Add(m_pnlCondElm)

        pnlCtlTbl.ResumeLayout()
        Me.ResumeLayout()
    End Sub

    '-------------------------------------------------------------------------------
    '   条件部ラベルを作成
    '   [戻り値]
    '       作成したラベル
    '-------------------------------------------------------------------------------
    Private Function pCreateCondLabel(ByVal v_sTitle As String) As TComLblDef
        ' A TComLblDef2 is built but returned as TComLblDef, with its title centred both
        ' horizontally and vertically and shown in bold.
        Dim lbl As New TComLblDef2()
        lbl.TextAlign = TComLblDef.ETextAlign.CENTER
        lbl.TextAlignV = TComLblDef.ETextAlignV.CENTER
        lbl.Text = v_sTitle
        lbl.FontBold = True
        lbl.ChangeFontSize(2)

        Return lbl
    End Function
    '-------------------------------------------------------------------------------
    '   情報取得
    '   [引数]
    '       v_recLogicExp : 取得する情報
    '-------------------------------------------------------------------------------
    Public Overrides Sub GetInfo( _
            ByVal v_recLogicExp As Logics.Exp.CActionBase _
        )
        ' Fills the record's condition and both branch expressions from the panels that SetInfo
        ' created, then stores the current sizes.
        Dim recElm As CLogicExpCondProcWithElse = DirectCast(v_recLogicExp, CLogicExpCondProcWithElse)

        '-----------------------------------------------------------------------
        '   情報の取得
        '-----------------------------------------------------------------------
        With recElm
            '   条件式
            m_pnlCondElm.GetInfo(.Cond)

            '   処理式
            pProcPanelT.GetInfo(.ProcExp)
            pProcPanelF.GetInfo(.ElseProcExp)
        End With

        '   パネルサイズ
        With recElm.TblSize
            ' Record row 0 takes the splitter distance. Record rows 2 and 3 take entries 1 and 2
            ' of the table's heights, read back through GetCellSizeAry, and record columns 0 and 1
            ' take the table's column widths. Record row 1 is not written here and keeps its
            ' value.
            .CellHeightAry(0) = spltBase.SplitterDistance

            Dim recPnlSize As New CTblSize
            pnlCtlTbl.GetCellSizeAry(recPnlSize)

            .CellHeightAry(2) = recPnlSize.CellHeightAry(1)
            .CellHeightAry(3) = recPnlSize.CellHeightAry(2)
            .CellWidthAry(0) = recPnlSize.CellWidthAry(0)
            .CellWidthAry(1) = recPnlSize.CellWidthAry(1)
        End With
    End Sub
    '-------------------------------------------------------------------------------
    '   キーワード検索で見つかった場合、表示を切り替える
    '   [引数]
    '       v_sTarget : 検索ワード
    '-------------------------------------------------------------------------------
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        ' The search word reaches the base, the condition panel and both branches.
        MyBase.HighlightText(v_sTarget)
        m_pnlCondElm.HighlightText(v_sTarget)
        pProcPanelT.HighlightText(v_sTarget)
        pProcPanelF.HighlightText(v_sTarget)
    End Sub
    '-------------------------------------------------------------------------------
    '   有効条件チェック
    '   [戻り値]
    '       True：有効
    '-------------------------------------------------------------------------------
    Public Overrides Function ChkValid() As Boolean

        '   セミコロンが付与されているか？
        If pProcPanelT.pSemiColonChk() = False Then
            Return False
        End If

        If pProcPanelF.pSemiColonChk() = False Then
            Return False
        End If

        Return True
    End Function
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
        pnlCtlTbl.FitSize = True
        spltBase.Dock = DockStyle.Fill
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '   Private Method
    '+++++++++++++++++++++++++++++++++++++++++++++++++++
    '-------------------------------------------------------------------------------
    '   要素選択イベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_ElmClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        ' These handlers are shared by both branch panels, so a relayed event carries only the
        ' element or connector, not which branch raised it.
        RaiseElmSelected(v_recElm)
    End Sub
    '-------------------------------------------------------------------------------
    '   要素ダブルクリックイベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        RaiseElmDblClick(v_recElm)
    End Sub
    '-------------------------------------------------------------------------------
    '   フロー選択イベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_FlowClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseFlowSelected(v_recFlow)
    End Sub
    '-------------------------------------------------------------------------------
    '   フローダブルクリックイベント
    '-------------------------------------------------------------------------------
    Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseFlowDblClick(v_recFlow)
    End Sub
End Class
