' Edits a formula either as one plain expression in a text box or as condition/value pairs in a
' two-column grid, and a check box switches between the two views. SetFormulaList fills whichever
' view fits the given CListStr, GetFormulaList writes the current view back into a caller-owned
' list, and ChkErr validates each entry before the caller accepts the edit. Validation and the
' assist menu both go through m_recParam, which is only assigned by SetParam, so SetParam must be
' called before either is used. A right-click menu on the grid inserts, deletes and reorders rows.
Imports Util
Public Class TComFormulaEdit
    Inherits TComCtrlDef
    '------------------------------------------------------------------------------------------------------------
    'メンバー
    '------------------------------------------------------------------------------------------------------------
    Private m_recParam As Mdl.CSubParamInf  'パラメータ情報。自前では生成せず外部から供給される。

    '------------------------------------------------------------------------------------------------------------
    'プロパティ
    '------------------------------------------------------------------------------------------------------------
    Private WithEvents m_mnuRegFormulaAdd As New CComMnuMakeFormula '式追加メニュー
    ''' <summary>
    ''' Set up in the constructor with insert and up/down entries and no edit entry; its LinkData
    ''' carries the right-clicked row index to the click handler.
    ''' </summary>
    Private WithEvents m_mnuGrdEdit As New CComMnu  'リンクテーブルの更新系メニュー

    '------------------------------------------------------------------------------------------------------------
    'デリゲート・イベント
    '------------------------------------------------------------------------------------------------------------


    '------------------------------------------------------------------------------------------------------------
    'メソッド・静的
    '------------------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------------------
    'パブリックメソッド
    '------------------------------------------------------------------------------------------------------------
    Public Sub SetFormulaMenu(ByVal v_mnuRegFormulaAdd As CComMnuMakeFormula)
        ' Because the field is WithEvents, assigning it moves the FormulaSelected handler onto the
        ' supplied menu, so selections from an externally owned menu reach this control.
        m_mnuRegFormulaAdd = v_mnuRegFormulaAdd
    End Sub

    Public Sub SetParam(ByVal v_recParam As Mdl.CSubParamInf)
        ' The reference is kept, not copied; pChkFormulaVal and the assist button use it inside
        ' With blocks, so calling them before this would dereference Nothing.
        m_recParam = v_recParam
    End Sub

    '式設定
    Public Sub SetFormulaList(ByVal v_lstFormula As CListStr)
        '初期化
        txtFormula.Text = ""
        ' Both views are reset so that entries from an earlier load cannot survive in the view
        ' that is not refilled.
        grdFormula.Clear()

        With v_lstFormula
            ' Example: one entry with key "" goes to the text box, one entry with key "a>0" goes
            ' to the grid, zero entries leave the text box empty, and two or more entries always
            ' go to the grid.
            If pIsFormulaWithCond(v_lstFormula) Then
                '条件付き式
                chkWithCond.Checked = True
                ' One grid row per entry, with the key in column 0 as the condition and the value
                ' in column 1.
                grdFormula.RowCnt = .Count
                For ci As Integer = 0 To .Count - 1
                    Dim info As CListStr.Info = .Item(ci)
                    grdFormula.CellStr(ci, 0) = info.Key
                    grdFormula.CellStr(ci, 1) = info.Val
                Next
                '
            Else
                '通常式
                chkWithCond.Checked = False
                ' Only the single-entry case fills the text; with zero entries the text stays "",
                ' and a count above 1 cannot reach this branch.
                If .Count = 1 Then txtFormula.Text = .Item(0).Val
            End If
        End With
    End Sub

    '式取得
    Public Sub GetFormulaList(ByVal v_lstFormula As CListStr)
        Dim grid As TComGrdDef = grdFormula
        ' The caller's list is cleared and refilled in place rather than replaced.
        v_lstFormula.Clear()
        If chkWithCond.Checked Then
            For ci As Integer = 0 To grid.RowCnt - 1
                Dim key As String = grid.CellStr(ci, 0)
                Dim val As String = grid.CellStr(ci, 1)
                ' Rows empty in both cells are skipped. For a repeated condition only the first
                ' row is kept, and later rows with the same key are dropped silently.
                If key.Length + val.Length > 0 Then
                    If Not v_lstFormula.Contains(key) Then v_lstFormula.Add(key, val)
                End If
            Next
            '
        Else
            ' Plain mode always yields exactly one entry with an empty key, even for empty text,
            ' which pIsFormulaWithCond reads back as plain, so the mode survives a round trip.
            v_lstFormula.Add("", txtFormula.Text)
        End If
    End Sub

    '不正値チェック
    Public Function ChkErr() As Boolean
        ' Stops at the first invalid cell and selects it; the warning has already been shown by
        ' pChkFormulaVal. Unlike GetFormulaList, blank rows are checked here too.
        If chkWithCond.Checked Then
            With grdFormula
                For ci As Integer = 0 To .RowCnt - 1
                    Dim formula As String = .CellStr(ci, 0)  '条件
                    If Not pChkFormulaVal(formula) Then
                        .SetCellSelected(ci, 0)
                        Return False
                    End If
                    formula = .CellStr(ci, 1) '値
                    If Not pChkFormulaVal(formula) Then
                        .SetCellSelected(ci, 1)
                        Return False
                    End If
                Next
            End With
        Else
            With txtFormula
                If Not pChkFormulaVal(.Text) Then Return False
            End With
        End If
        Return True
    End Function

    ''' <summary>
    ''' Syntax is checked before item references. A non-empty result from ChkItemExtsts is treated
    ''' as the name of the missing item and is shown in the warning.
    ''' </summary>
    Private Function pChkFormulaVal(ByVal v_sFormula As String) As Boolean
        With m_recParam
            '式として有効な文字列かチェック
            If Not .ChkFormulaVal(v_sFormula) Then
                CMsgMgr.ViewWarn(CComMsgRes.PARSE_ERR_CHR, v_sFormula, "", "")
                Return False
            End If
            '参照しているアイテムが存在しているかチェック(パラメータ以外)
            Dim stItemNm As String = .ChkItemExtsts(v_sFormula)
            If stItemNm.Length > 0 Then
                CMsgMgr.ViewWarn(CComMsgRes.NO_ITEM, stItemNm, "", "")
                Return False
            End If
        End With
        Return True
    End Function
    '------------------------------------------------------------------------------------------------------------
    'プライベートメソッド
    '------------------------------------------------------------------------------------------------------------

    Protected Overrides Sub pLoadRes()
        ' Base resources are loaded first, then the check box caption is set from the word
        ' resources.
        MyBase.pLoadRes()  'コントロール基本資源の読み込み

        '文言をリソースから読み込み
        Me.chkWithCond.Text = CComFrmWordRes.Inst.FORMULA_WITH_COND()
    End Sub

    ''' <summary>
    ''' A list counts as conditional unless it is empty or holds exactly one entry whose key is
    ''' empty.
    ''' </summary>
    Private Function pIsFormulaWithCond(ByVal v_lstFormula As CListStr) As Boolean
        With v_lstFormula
            If .Count = 1 Then
                If .Item(0).Key.Length = 0 Then Return False
            ElseIf .Count = 0 Then
                Return False
            End If
        End With
        Return True
    End Function

    '式補助ボタンクリック
    Private Sub btnFormulaInpAssist_BtnClick(ByVal sender As Object) Handles btnFormulaInpAssist.BtnClick
        ' The menu receives the current parameter before it opens, so its choices follow
        ' m_recParam; it is shown offset by the button's width and height.
        With m_mnuRegFormulaAdd
            .SetCurParam(m_recParam)
            .ShowMenu(sender, btnFormulaInpAssist.Width, btnFormulaInpAssist.Height)
        End With
    End Sub

    '式が選択された時
    Private Sub m_mnuRegFormulaAdd_Selected(ByVal v_sFormula As String) Handles m_mnuRegFormulaAdd.FormulaSelected
        ' In grid mode the chosen formula is appended to the end of the selected cell's text, and
        ' nothing happens when no cell is selected.
        If chkWithCond.Checked Then
            With grdFormula
                If .SelectedIdx >= 0 Then
                    .SelectedStr &= v_sFormula
                End If
            End With
        Else
            txtFormula.InsertText(v_sFormula)
        End If
    End Sub

    '条件付き式チェックボックスが変更された時
    Private Sub chkWithCond_CheckedChanged(ByVal v_oChkDef As TComChkDef, ByVal e As System.EventArgs) Handles chkWithCond.CheckedChanged
        ' When switching to the grid, non-empty text is copied into row 0's value column, and a
        ' row is added first if the grid has exactly one row. Empty text leaves the grid
        ' unchanged.
        If chkWithCond.Checked Then
            txtFormula.Visible = False
            grdFormula.Visible = True
            With grdFormula
                If txtFormula.Text.Length > 0 Then
                    If .RowCnt = 1 Then .AddRow()
                    .CellStr(0, 1) = txtFormula.Text '基本式
                End If
            End With
        Else   'if false
            txtFormula.Visible = True
            grdFormula.Visible = False
            With grdFormula
                ' When switching back, only row 0's value is copied, and only when there are at
                ' least two rows; the grid keeps its hidden rows.
                If .RowCnt > 1 Then  '2行以上あれば1行目の値のみ表示
                    txtFormula.Text = .CellStr(0, 1)
                End If
            End With
        End If
    End Sub

    '式ヘルプボタンクリック
    Private Sub btnFormulaHelp_BtnClick(ByVal sender As Object) Handles btnFormulaHelp.BtnClick
        ' A new help dialog is created for each click and shown modally.
        Dim dlgFormulaHelp As New FComFormulaHelp
        dlgFormulaHelp.ViewModal()
    End Sub

    '幅リサイズ
    Private Sub pGridResize()
        ' Example: a grid width of 220 gives (220-20)/2 = 100. For 221 the result 100.5 is rounded
        ' to even when stored as an Integer, giving 100.
        Dim clmWidth As Integer = (grdFormula.Width - 20) / 2
        With grdFormula
            ' With no columns nothing is resized; the constructor adds two columns.
            If .ClmCnt = 0 Then
            Else
                'そこそこ適当に(見易さ<::クリック面積?)
                .ClmWidth(0) = clmWidth
                .ClmWidth(1) = clmWidth
            End If
        End With
    End Sub

    '------------------------------------------------------------------------------------------------------------
    'イベントハンドル
    '------------------------------------------------------------------------------------------------------------
    '終了時
    Private Sub TParamFormulaEdit_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The menu can come from outside and outlive this control, so the handler is detached from
        ' whichever menu is current.
        RemoveHandler m_mnuRegFormulaAdd.FormulaSelected, AddressOf m_mnuRegFormulaAdd_Selected
    End Sub

    '幅変更時
    Private Sub TParamFormulaEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The grid fills the client area less 2 pixels, and then the two columns split its width.
        grdFormula.Size() = New Size(Me.ClientSize.Width - 2, Me.ClientSize.Height - 2)
        pGridResize()
    End Sub

    '右クリック時処理
    Private Sub grdFormula_RightClick(ByVal v_oSender As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdFormula.RightClick
        '右メニュー定義
        With m_mnuGrdEdit
            ' Stores the clicked row so that MenuClick2 knows which row to delete or insert at.
            .LinkData = v_iRowIdx
            .ShowMenu(v_oSender, e.X, e.Y)
        End With
    End Sub
    Private Sub m_mnuGrdEdit_MenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuGrdEdit.MenuClick2
        With grdFormula
            ' Delete and insert act on the right-clicked row from LinkData, while the up/down
            ' moves act on the grid's selected row.
            Dim row_idx As Integer = v_mnuSender.LinkData
            Select Case v_eMenuKey
                Case CComMnu.EMenu.DELETE
                    .RemoveRow(row_idx)
                Case CComMnu.EMenu.INSERT
                    .InsertRow(row_idx)
                Case CComMnu.EMenu.UP : .SelectedRowUp()
                Case CComMnu.EMenu.UP_TO_TOP : .SelectedRowUp(True)
                Case CComMnu.EMenu.DOWN : .SelectedRowDn()
                Case CComMnu.EMenu.DOWN_TO_BOTTOM : .SelectedRowDn(True)
            End Select
        End With
    End Sub

    'コンストラクタ
    Public Sub New()
        InitializeComponent()
        With Me.grdFormula
            ' Column 0 holds conditions and column 1 holds formulas, matching the key/value order
            ' used by SetFormulaList and GetFormulaList. The width of 100 is overwritten on
            ' Resize.
            Call .AddTextClm("FUNC", Mdl.CWordRes.Inst.CONDITION, 100, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.FUNC)
            Call .AddTextClm("DSCN", CComWordRes.Inst.FORMULA, 100, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.FUNC)
            ' The grid stays hidden until the check box is turned on.
            .Visible = False
        End With
        With m_mnuGrdEdit
            ' The menu offers insert and up/down but no edit entry, matching the cases handled in
            ' MenuClick2.
            .HasEdit = False
            .HasInsert = True '挿入
            .HasUpDown = True 'UP・DOWN
        End With
    End Sub
End Class
