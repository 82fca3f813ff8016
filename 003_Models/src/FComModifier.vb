' Edits one CSubParamInf parameter definition: its name, texts, default value, range, formulas,
' replacement macro and, for input modes other than 0, a grid of choices. pSetDataInfoToForm
' copies the object into the controls and pSetFormInfoToData copies them back, with pDtChk and
' InputChk checking the form in between. The InputMode and CodeGenerate properties hold the form's
' own state; each setter reshapes the choices grid through pUpdateGridByMode and pViewChanged. The
' grid keeps NM and VAL as its first two columns and MACRO as its last, with one column per
' variable name inserted between them.
Imports Util
Imports Models.Mdl

''' <summary>
''' わりと自由に決定できるパラメータの置換え対象を設定するためのフォームのクラス
''' </summary>
''' <remarks></remarks>
Public Class FComModifier
    Inherits FBaseEditMdl

#Region "ログ出力クラス"

    ''' <summary>ログ出力クラス </summary>
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Pf.RegItem.Edit")

#End Region

#Region "メニュー"

    ''' <summary>変数編集メニュー</summary>
    Private WithEvents m_mnuGrdEdit As New CComMnu

#End Region

#Region "メンバー変数"

    ''' <summary>グリッドのイベントを無視するとき True</summary>
    Private m_bIgnoreGridEvent As Boolean = False

    ''' <summary>入力形式</summary>
    Private m_eInputMode As CComEnumValue.InputMode = -1

    ''' <summary>コード生成を行うとき True</summary>
    Private m_bCodeGenerate As Boolean = False

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' コード生成を行うとき True
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CodeGenerate() As Boolean
        Get
            Return m_bCodeGenerate
        End Get
        Set(ByVal value As Boolean)
            m_bCodeGenerate = value
            ' Shows or hides the last grid column to match the new value.
            pViewChanged()
        End Set
    End Property

    ''' <summary>
    ''' 入力形式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InputMode() As CComEnumValue.InputMode
        Get
            Return m_eInputMode
        End Get
        Set(ByVal value As CComEnumValue.InputMode)
            ' Leaving early on an unchanged mode keeps pUpdateGridByMode from resetting the grid
            ' again, for example from refilling the check-box rows.
            If value = m_eInputMode Then
                Exit Property
            End If

            ' Reshapes the grid for the new mode before the field changes, so pUpdateGridByMode
            ' sees the old state only through the grid itself.
            pUpdateGridByMode(value)

            m_eInputMode = value

            pViewChanged()
        End Set
    End Property

    ''' <summary>
    ''' Dataプロパティを所定の型にキャストして返すプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property pDataInfo() As CSubParamInf
        Get
            ' Fails with an InvalidCastException if DataInfo is not a CSubParamInf.
            Return DirectCast(DataInfo, CSubParamInf)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' 変数値設定時のメニューを注入する
    ''' </summary>
    ''' <param name="v_mnuRegFormulaAdd">注入するメニュー</param>
    ''' <remarks></remarks>
    Public Sub SetFormulaMenu(ByVal v_mnuRegFormulaAdd As CComMnuMakeFormula)
        pnlFormula.SetFormulaMenu(v_mnuRegFormulaAdd)
    End Sub

#Region "フォーム初期化"

    ''' <summary>
    ''' フォームを初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()
        '入力モードの初期化
        cmbInputMode.SetSelectData(TComCmbEnum.EEnumKind.INPUT_MODE)

        '選択肢グリッドの初期化
        With Me.grdChoices
            .ClearClm()
            .AddTextClm("NM", CWordRes.Inst.NM(), 100, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.NOTE)
            .AddTextClm("VAL", CWordRes.Inst.VALUE(), 100, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.CODE_VAL)
            .AddTextClm("MACRO", CComWordRes.Inst.MACRO(), 100, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.CODE_NM)
        End With
        ' The menu offers insert and move up/down but no edit entry; the click handler also
        ' handles DELETE.
        With Me.m_mnuGrdEdit
            .HasEdit = False
            .HasInsert = True
            .HasUpDown = True
        End With

        ' The parameter tab is taken out of the tab control here, yet its texts are still set in
        ' pLoadRes and its size in the resize handler.
        tabBase.TabPages.Remove(tabParam) 'パラメータ設定は保留
    End Sub

    ''' <summary>
    ''' リソース文字列を読込む
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        pnlFormula.LoadCtlRes()
        With CWordRes.Inst
            ' An empty first argument is passed with the parameter-making title text.
            pSetTitleInfo("", CComFrmWordRes.Inst.PARAM_MAKE)
            lblDefVal.Text = .DEFAULT_VALUE
            lblNote.Text = .NOTE
            lblDscn.Text = .COMMENT
            lblNm.Text = .NM()
            tabParam.Text = CComFrmWordRes.Inst.PARAM_MAKE
            lblMacro.Text = .REPLACE_MACRO

        End With
        With CComFrmWordRes.Inst
            tabMain.Text = .BASE_INFO
        End With
        With CComWordRes.Inst
            lblRange.Text = .RANGE_OF_INPUT
            lblFormula.Text = .SETTING_VALUE
            lblHelp.Text = .HOW_TO_MAKE
            lblInputMode.Text = .HOW_TO_INPUT
        End With

        lblAddCharExp.Text = CComMsgRes.NOT_LINE_BREAK_BUT_ADD_CHAR
        lblAddChar.Text = CComMsgRes.ADDITION_CHAR
        chkReadonly.Text = CComMsgRes.READONLY_OR_AUTOMATIC_SETTING
        chkNoOutputByDef.Text = CComMsgRes.DEF_NOT_OUTPUT
        chkCodeGenerate.Text = CComMsgRes.SET_VARIABLE_TO_SYMBOL
        lblChoices.Text = CComMsgRes.CHOICES
        lblOther.Text = CWordRes.Inst.ETC_CHOICES   '保留
    End Sub

    ''' <summary>
    ''' フォームに項目の値を設定する
    ''' </summary>
    ''' <param name="v_oData">参照するデータクラス</param>
    ''' <remarks></remarks>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        m_oLogger.DmpTrace(0, Me)
        ' Lets the base form apply its own values before the parameter-specific fields are filled.
        MyBase.pSetDataInfoToForm(v_oData)
        Dim oInf As CSubParamInf = DirectCast(v_oData, CSubParamInf)
        txtNm.Text = oInf.Nm
        txtDscn.Text = oInf.Dscn
        txtNote.Text = oInf.Note
        txtDefVal.Text = oInf.DefVal
        txtMin.Text = oInf.MinVal
        txtMax.Text = oInf.MaxVal

        ' The formula panel receives the whole parameter first and then its formula list.
        pnlFormula.SetParam(DirectCast(v_oData, CSubParamInf))
        pnlFormula.SetFormulaList(oInf.FormulaList)
        chkCodeGenerate.Checked = oInf.CodeGenerate '初期化中にイベントが飛ぶ可能性があるのでここでコントロール（イベント）に値を入れる
        ' Going through the property, not only the check box, also updates the MACRO column's
        ' visibility.
        CodeGenerate = oInf.CodeGenerate
        txtMacro.Text = oInf.ReplaceTarget
        txtAddChar.Text = oInf.ReplaceAddChar
        cmbInputMode.SelectedKey = oInf.InputMode
        chkReadonly.Checked = oInf.IsReadonly
        chkNoOutputByDef.Checked = oInf.NoOutputIfDefValIsSelected

        ' Suppresses grid event handling until loading is done; it is reset at the end of the
        ' method.
        m_bIgnoreGridEvent = True

        ' The enum is converted to Boolean, so any non-zero input mode loads the variable columns
        ' and the choice rows.
        If oInf.InputMode Then
            For i As Integer = 0 To oInf.VariableNmAry.Length - 1
                ' Inserting at ClmCnt - 1 places each variable column just before MACRO; with NM,
                ' VAL, MACRO and variables "A","B" the order becomes NM, VAL, A, B, MACRO.
                pAddClm(grdChoices.ClmCnt - 1, oInf.VariableNmAry(i))
            Next
            ' Resets the rows before the stored pattern rows are inserted in their saved order.
            grdChoices.InitGrid(0)
            For i As Integer = 0 To oInf.PttrnTbl.RowCnt - 1
                grdChoices.InsertData(i, oInf.PttrnTbl.GetRow(i))
            Next
        End If
        m_bIgnoreGridEvent = False

    End Sub

    ''' <summary>
    ''' フォームの項目の値をクラスに設定する
    ''' </summary>
    ''' <param name="v_oData">設定先のデータクラス</param>
    ''' <remarks></remarks>
    Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)
        m_oLogger.DmpTrace(0, Me)
        Dim oInf As CSubParamInf = DirectCast(v_oData, CSubParamInf)

        With oInf
            .Nm = txtNm.Text
            .Dscn = txtDscn.Text
            .Note = txtNote.Text
            .DefVal = txtDefVal.Text
            .MinVal = txtMin.Text
            .MaxVal = txtMax.Text

            ' The formula panel writes its entries into the object's existing FormulaList.
            pnlFormula.GetFormulaList(.FormulaList)
            .CodeGenerate = chkCodeGenerate.Checked
            .ReplaceTarget = txtMacro.Text
            .ReplaceAddChar = txtAddChar.Text
            ' The selected combo key is read back as an Integer and cast to the input-mode enum.
            .InputMode = CType(CInt(cmbInputMode.SelectedKey), CComEnumValue.InputMode)
            .IsReadonly = chkReadonly.Checked
            .NoOutputIfDefValIsSelected = chkNoOutputByDef.Checked
        End With


        ' Uses the form's InputMode property; a non-zero value means a choice mode.
        If InputMode Then ' = 選択式 の時のみグリッド情報をセットする。
            With Me.grdChoices
                ' The pattern table is rebuilt from scratch, so rows deleted in the grid do not
                ' survive.
                oInf.PttrnTbl.Clear()
                For i As Integer = 0 To .RowCnt - 1
                    '空行でブレーク
                    If .CellStr(i, 0).Length + .CellStr(i, 1).Length = 0 Then
                        ' Copying stops at the first row whose NM and VAL cells are both empty;
                        ' rows below it are not saved even if they hold text.
                        Exit For
                    End If

                    ' Every column is copied, including variable columns and MACRO, in grid order.
                    Dim astrRow(.ClmCnt - 1) As String
                    For j As Integer = 0 To .ClmCnt - 1
                        astrRow(j) = .CellStr(i, j)
                    Next
                    oInf.PttrnTbl.AddRow(astrRow)
                Next
            End With

        End If
    End Sub

    ''' <summary>
    ''' フォームが正しい値を含んでいるかのチェック
    ''' </summary>
    ''' <returns>値が正しいなら true</returns>
    ''' <remarks></remarks>
    Protected Overrides Function pDtChk() As Boolean

        ' Checks run in order and stop at the first failure: name present, name text valid, name
        ' unique, formulas valid, then default value.
        If Not pNullChk(txtNm, lblNm.Text) Then
            Return False
        End If

        If txtNm.ChkTxt = False Then
            Return False
        End If

        ' pChkNmDup returns False when the name is already used; the name box is highlighted
        ' before the duplicate warning.
        If Not pChkNmDup(txtNm.Text) Then
            txtNm.HighlightAndFocus()
            CMsgMgr.ViewWarn(CComMsgRes.DUP, lblNm.Text, "", "")
            Return False
        End If

        If pnlFormula.ChkErr = False Then
            Return False
        End If

        Dim iIdx As Integer

        '変数のコードからのみの値設定の時は必須項目
        If InputMode = 0 Then
            ' With input mode 0 there is no choice list, so the default value must simply be
            ' non-empty.
            If Not pNullChk(txtDefVal, lblDefVal.Text) Then
                Return False
            End If
        Else : Dim bFound As Boolean = False
            ' A check box's code value is its check state, in column 0; the other modes use the Value
            ' column.
            Dim iClm As Integer = If(InputMode = CComEnumValue.InputMode.CHK, 0, 1)

            With grdChoices
                ' The last grid row is not searched. Example: in CHK mode with rows "1"/"ON",
                ' "0"/"OFF" and an empty last row, a default of "1" matches row 0 in column 0.
                For iIdx = 0 To .RowCnt - 2
                    If .CellStr(iIdx, iClm) = txtDefVal.Text Then
                        bFound = True
                        Exit For
                    End If
                Next
            End With

            ' A default value that matches none of the choices is rejected and the default box is
            ' focused.
            If Not bFound Then
                txtDefVal.HighlightAndFocus()
                CMsgMgr.ViewWarn(CComMsgRes.INVALID_DATA, lblDefVal.Text, "", "")
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' 入力されたパターンのチェックを行う
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InputChk() As Boolean
        ' Input mode 0 has no choices to check.
        If Me.InputMode = 0 Then
            Return True
        End If
        With Me.grdChoices
            ' A grid with only one row counts as having no choices and shows a no-selection
            ' warning.
            If .RowCnt = 1 Then
                CMsgMgr.ViewWarn(CComMsgRes.NO_SELECTION, CComWordRes.Inst.PARAMETER(), "", "")
                Return False
            End If

            ' Every cell in every column is scanned; the first cell containing "#/" is selected
            ' and reported.
            For i As Integer = 0 To .RowCnt - 1
                For j As Integer = 0 To .ClmCnt - 1
                    If .CellStr(i, j).IndexOf("#/") >= 0 Then
                        .SetCellSelected(i, j)
                        CMsgMgr.ViewWarn(CComMsgRes.CANNOT_USE, CComWordRes.Inst.SHARP_SLA, "", "")
                        Return False
                    End If
                Next
            Next

            Return True
        End With
    End Function

#End Region

#Region "Grid処理"
    ''' <summary>
    ''' 選択肢の変数追加
    ''' </summary>
    ''' <param name="v_iClm">カラム数</param>
    ''' <param name="v_sRegNm">変数名</param>
    ''' <remarks></remarks>
    Private Sub pAddClm(ByVal v_iClm As Integer, ByVal v_sRegNm As String)
        ' The variable name serves as both column key and header, and the column holds code-value
        ' text like VAL.
        grdChoices.InsertClm(v_iClm, v_sRegNm, v_sRegNm, TComGrdDef.ECellEditMode.TEXT, 100)
        grdChoices.SetClmTextKind(v_iClm, TComTxtSngl.ETextKind.CODE_VAL)
    End Sub

    ''' <summary>
    ''' コントロールの有効化
    ''' </summary>
    ''' <param name="v_eConfMode">入力値形式</param>
    ''' <remarks></remarks>
    Private Sub pUpdateGridByMode(ByVal v_eConfMode As CComEnumValue.InputMode)
        ' Mode 0 hides the grid and removes columns at index 2 until three remain, dropping the
        ' variable columns while keeping NM, VAL and MACRO.
        If v_eConfMode = 0 Then
            lblChoices.Visible = False
            grdChoices.Visible = False
            While grdChoices.ClmCnt > 3
                grdChoices.RemoveClm(2)
            End While
        Else
            lblChoices.Visible = True
            grdChoices.Visible = True

            ' CHK mode clears all rows and puts in fixed rows: "1"/"ON" first, then "0"/"OFF",
            ' with the code value in column 0.
            If v_eConfMode = CComEnumValue.InputMode.CHK Then
                grdChoices.RowCnt = 0
                Dim astrRow(1) As String
                astrRow(0) = "1"
                astrRow(1) = "ON"
                grdChoices.InsertData(0, astrRow)
                astrRow(0) = "0"
                astrRow(1) = "OFF"
                grdChoices.InsertData(1, astrRow)

            End If
        End If
    End Sub

    ''' <summary>
    ''' 設定値の変化に応じてほかのコントロールへの影響を処理する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pViewChanged()
        ' The last column is MACRO, because pAddClm always inserts before it.
        With Me.grdChoices
            If Me.CodeGenerate Then
                .ClmVisible(.ClmCnt - 1) = True
            Else
                .ClmVisible(.ClmCnt - 1) = False
            End If
        End With

    End Sub

#End Region

#Region "コントロールイベント"

    ''' <summary>
    ''' コード生成設定チェックボックスがチェックされた時 
    ''' </summary>
    ''' <param name="v_oChkDef">変化が起きた TComChkDef</param>
    ''' <param name="e">使わないイベント情報</param>
    ''' <remarks></remarks>
    Private Sub chkConfigurable_CheckedChanged(ByVal v_oChkDef As TComChkDef, ByVal e As System.EventArgs) Handles chkCodeGenerate.CheckedChanged

        ' Routes the check box through the property so the MACRO column visibility follows it.
        CodeGenerate = v_oChkDef.Checked

    End Sub
    ''' <summary>
    ''' 入力値形式コンボボックスの値が選択されたとき 
    ''' </summary>
    ''' <param name="v_iIdx">選択された項目のインデクス</param>
    ''' <param name="v_oData">選択された項目のデータ</param>
    ''' <remarks></remarks>
    Private Sub cmbConfMode_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbInputMode.Selected

        ' Setting the property reshapes the grid; the control states below are then set for the
        ' new mode.
        InputMode = CType(CInt(v_oData), CComEnumValue.InputMode)

        ' Choice modes do not use a range, so Min and Max are disabled and cleared; their texts
        ' are then saved empty.
        If InputMode <> 0 Then
            txtMin.Enabled = False
            txtMax.Enabled = False
            txtMin.Text = ""
            txtMax.Text = ""

            grdChoices.Visible = True

        Else
            ' Back in mode 0 the range boxes are enabled again, but their earlier texts stay
            ' cleared.
            txtMin.Enabled = True
            txtMax.Enabled = True
            grdChoices.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' 置換え用マクロのヘルプボタンが押されたとき 
    ''' </summary>
    ''' <param name="sender">使わないイベント情報</param>
    ''' <remarks></remarks>
    Private Sub btnMacroHelp_BtnClick(ByVal sender As Object) Handles btnMacroHelp.BtnClick
        ' Shows the replacement macro help as a modal dialog with no owner.
        Dim dlg As New FComParamReplacerHelp
        dlg.ViewModal(Nothing)
    End Sub

    ''' <summary>
    ''' サイズが変わる場合
    ''' </summary>
    ''' <param name="sender">送信元オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub FPfRegParamEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        '入れ子
        With tabBase
            ' The outer tab control fills the client area below and right of its position, leaving
            ' a 2-pixel margin.
            .Size = New Size(ClientSize.Width - .Left - 2, _
                             ClientSize.Height - .Top - 2)

            With tabMain
                ' Each tab page is sized the same way inside the outer tab control.
                .Size = New Size(tabBase.Width - .Left - 2, _
                                       tabBase.Height - .Top - 2)

            End With
            With tabParam
                .Size = New Size(tabBase.Width - .Left - 2, _
                                       tabBase.Height - .Top - 2)

            End With
        End With

    End Sub

    ''' <summary>
    ''' グリッドの行が削除されようとしたとき 
    ''' </summary>
    ''' <param name="v_grdList">削除しようとしている TComGrid</param>
    ''' <param name="v_iRowIdx">削除しようとしている行のインデクス</param>
    ''' <param name="v_iClmIdx">未使用のカラムインデクス</param>
    ''' <remarks></remarks>
    Private Sub grdRegVal_DelKeyDn(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
        ' Row removal is skipped while the grid is being loaded, and also for a negative row
        ' index.
        If m_bIgnoreGridEvent = False Then
            If v_iRowIdx >= 0 Then
                v_grdList.RemoveRow(v_iRowIdx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' グリッドをマウス右ボタンでクリックされたとき 
    ''' </summary>
    ''' <param name="v_oSender">クリックされた TComGrid</param>
    ''' <param name="v_iRowIdx">クリックされているセルのある行のインデクス</param>
    ''' <param name="v_iClmIdx">未使用のカラムインデクス</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub grdRegVal_RightClick(ByVal v_oSender As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clicks outside a row (negative index) show no menu.
        If v_iRowIdx >= 0 Then
            With m_mnuGrdEdit
                .LinkData = v_iRowIdx
                .ShowMenu(v_oSender, e.X, e.Y)
            End With
        End If
    End Sub

#End Region

#Region "メニュークリック"

    ''' <summary>
    ''' メニューが押されたとき 
    ''' </summary>
    ''' <param name="v_mnuSender">メニューファクトリー CComMnu</param>
    ''' <param name="v_eMenuKey">押されたメニューのキー CComMnu.EMenu</param>
    ''' <remarks></remarks>
    Private Sub m_mnuGrdEdit_MenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuGrdEdit.MenuClick2
        With Me.grdChoices
            ' The row index saved when the menu was opened; DELETE and INSERT act on it.
            Dim iRowIdx As Integer = CInt(v_mnuSender.LinkData)

            Select Case v_eMenuKey
                Case CComMnu.EMenu.DELETE
                    .RemoveRow(iRowIdx)
                Case CComMnu.EMenu.INSERT
                    .InsertRow(iRowIdx)
                Case CComMnu.EMenu.UP
                    ' The move entries act on the grid's selected row, not the saved index;
                    ' passing True moves it to the top or bottom.
                    .SelectedRowUp()
                Case CComMnu.EMenu.UP_TO_TOP
                    .SelectedRowUp(True)
                Case CComMnu.EMenu.DOWN
                    .SelectedRowDn()
                Case CComMnu.EMenu.DOWN_TO_BOTTOM
                    .SelectedRowDn(True)
            End Select
        End With
    End Sub

#End Region

End Class
