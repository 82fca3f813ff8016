' Panel that shows parameter records in grdParamList and edits them. The owner supplies an
' editable list (SetRecords or AddExtRecords) and read-only fixed rows (SetFixRecords). The button
' panel, double-click, the Delete key, Ctrl+C/Ctrl+V and the context menu all lead to private
' helpers that add, copy, edit, delete or reorder records. Each change is written to
' m_acsEditableParamList and reported through ParamUpdate or ParamOrderUpdate. Edit forms opened
' by pViewEditForm are hooked for UpdateDone and FormClosed, and Term closes any that are still
' open.
Imports Models.Mdl

Partial Public Class TComPnlModifierList
	Inherits TComCtrlDef
	
#Region " メンバ "
'*****************************************************************************
'  メンバ
'*****************************************************************************
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Ctl.RegItem.List")
	''' <summary>
	''' Every add and delete goes to this list, so SetRecords or AddExtRecords must run first;
	''' whichever of the two ran last decides the target.
	''' </summary>
	Private m_acsEditableParamList As CSubParamAcs
	Private m_mnuParamCopy As CComMnuModifier
    Private WithEvents m_mnuParamList As New CComMnu
    ''' <summary>
    ''' This menu is handed to each edit form opened by pViewEditForm; SetFormulaMenu replaces this
    ''' default instance.
    ''' </summary>
    Private m_mnuRegFormulaAdd As New CComMnuMakeFormula

#End Region

#Region " プロパティ "
'*****************************************************************************
'  プロパティ
'*****************************************************************************
    Public Enum EParamModKind
        [PARAM_ADD]     '規定項目（パラメータ）を追加
        [PARAM_MOD]     '規定項目（パラメータ）を更新
        [PARAM_DEL]     '規定項目（パラメータ）を削除
    End Enum
    Public Event ParamUpdate(v_pnlParamList As TComPnlModifierList, _
                             v_recParam As CSubParamInf, _
                             v_eModKind As EParamModKind)
	Public Event ParamOrderUpdate(v_pnlParamList As TComPnlModifierList)
	
#End Region
	
#Region " 公開メソッド "
'*****************************************************************************
'  公開メソッド
'*****************************************************************************
	Public Sub SetParamCopyMenu(v_mnuParam As CComMnuModifier)
		m_mnuParamCopy = v_mnuParam
		' With no entries in the copy menu, the copy-from label and button are hidden.
		If m_mnuParamCopy.MenuCnt = 0 Then
			Me.lblCopyFrom.Visible = False
			Me.btnCopyFrom.Visible = False
		Else
			Me.lblCopyFrom.Visible = True
			Me.btnCopyFrom.Visible = True
		End If
	End Sub
	Public Sub SetFormulaMenu(v_mnuRegFormulaAdd As CComMnuMakeFormula)
		m_mnuRegFormulaAdd = v_mnuRegFormulaAdd
	End Sub
	Public Sub SetRecords(v_acsParamList As CSubParamAcs)
		m_acsEditableParamList = v_acsParamList
		grdParamList.SetRecords(v_acsParamList)
	End Sub
	Public Sub SetFixRecords(v_acsParamList As CSubParamAcs)
		grdParamList.SetFixRecords(v_acsParamList)
	End Sub
	Public Sub SetFix()
		grdParamList.SetFixToRecords
	End Sub
	Public Sub AddExtRecords(v_acsParamList As CSubParamAcs)
		m_acsEditableParamList = v_acsParamList
		grdParamList.AddExtRecords(v_acsParamList)
	End Sub

    Public Sub AddParamWithDupCopy(v_recParam As CSubParamInf)
        ' The name is checked against grid column 1; when the check returns False, MakeCopyNm
        ' supplies a different name before the record is added. This method neither refreshes the
        ' grid nor raises ParamUpdate; callers do both.
        If Not grdParamList.ChkStrDup(v_recParam.Nm, 1) Then
            v_recParam.Nm = grdParamList.MakeCopyNm(v_recParam.Nm, 1) '重複しないパラメータ名を付ける
        End If
        pAddData(v_recParam)
    End Sub
    Public Function Count() As Integer
		Count = grdParamList.RowCnt
	End Function
	Public Function GetParam(v_iIdx As Integer) As CSubParamInf
		' Column 0 of each row holds the record object itself, which is what is cast and returned.
		GetParam = CType(grdParamList.CellVal(v_iIdx, 0), CSubParamInf)
	End Function
	
	''' <summary>
	''' Only rows whose record has an open edit form are touched. Handlers are removed before
	''' CloseWithoutChk so the closing form does not call back into this panel.
	''' </summary>
	Public Overrides Sub Term()
		With grdParamList
			For i As Integer = 0 To .RowCnt - 1
				Dim rec As CBaseElm = CType(CType(.CellVal(i, 0), CBaseElm), CBaseElm)
				If rec.IsEditing Then
					With rec.EditingForm
						RemoveHandler .UpdateDone, AddressOf m_frmEdit_UpdateDone
						RemoveHandler .FormClosed, AddressOf pViewFormClose
						.CloseWithoutChk
					End With
				End If
			Next
		End With
	End Sub
	
	Public Sub Review()
		grdParamList.ViewRecords
	End Sub
	
	''' <summary>
	''' Also reached from m_frmEdit_UpdateDone, so an edit made in a form updates the grid row and
	''' then raises PARAM_MOD.
	''' </summary>
	Public Sub UpdateParam(v_recParam As CSubParamInf)
		grdParamList.SetData(v_recParam)
		RaiseEvent ParamUpdate(Me, v_recParam, EParamModKind.PARAM_MOD)
	End Sub

#End Region
	
#Region " 非公開メソッド "
'*****************************************************************************
'  非公開メソッド
'*****************************************************************************
	Protected Overrides Sub pLoadRes()
		MyBase.pLoadRes
		Me.lblCopyFrom.Text =CComMsgRes.COPY_FROM_OTHER_MODEL
	End Sub
	
    Public Overrides Sub HighlightText(v_sTarget As String)
        grdParamList.HighlightText(v_sTarget)
    End Sub
	
	Private Sub pViewEditForm(v_recData As CBaseElm)
		Dim frmEdit As FComModifier = CType(v_recData.ViewEditForm, FComModifier)
		frmEdit.SetFormulaMenu(Me.m_mnuRegFormulaAdd)
		
		' A fixed row opens its form read-only.
		If (grdParamList.IsFixData(v_recData))  Then
			'一通り表示するが、更新は不可能にする。
			frmEdit.CanUpdate = False
		End If
		
' These handlers are added each time a form opens. They are removed in pViewFormClose, or in Term
' if the form is still open when the panel ends.
AddHandler frmEdit.UpdateDone, AddressOf m_frmEdit_UpdateDone
AddHandler frmEdit.FormClosed, AddressOf pViewFormClose
	End Sub
	
	Private Sub pViewFormClose(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
		Dim frmEdit As FBaseEdit = CType(sender, FBaseEdit)
		
RemoveHandler frmEdit.UpdateDone, AddressOf m_frmEdit_UpdateDone
RemoveHandler frmEdit.FormClosed, AddressOf pViewFormClose
	End Sub
	Private Sub pAddData(v_recData As CSubElm)
        With m_acsEditableParamList
            .AddRec(v_recData)
            ' The record takes its ParentRec from the editable list it was just added to.
            v_recData.ParentRec = .ParentRec
        End With
	End Sub
	''' <summary>
	''' Selected records are handled in order, and the first fixed record shows a warning and ends
	''' the loop. For a selection of A, F (fixed) and B, A is deleted and B is kept. The grid is not
	''' refreshed here.
	''' </summary>
	Private Sub pDeleteParam()
		Dim acsParamList As CBaseList = grdParamList.GetSelectedRecords

        For i As Integer = 0 To acsParamList.Count - 1
            Dim recParam As CBaseElm = acsParamList.GetElm(i)
            If (grdParamList.IsFixData(recParam)) Then
                Util.CMsgMgr.ViewWarn(CComMsgRes.NOT_DELETABLE_DATA, "", "", "")
                Return
            End If
            ' DeleteOprt runs before the record leaves the editable list and before PARAM_DEL is
            ' raised.
            recParam.DeleteOprt()

            '------------------------
            '  Update
            '------------------------
            m_acsEditableParamList.RemoveRec(recParam)
            RaiseEvent ParamUpdate(Me, CType(recParam, CSubParamInf), EParamModKind.PARAM_DEL)
		Next
	End Sub
	Private Sub pCopyParam()
		Dim acsParamList As CBaseList = grdParamList.GetSelectedRecords
		' Only the selection list is stored under "param_list"; clones are made at paste time in
		' pAddParam.
		Util.CCommon.Copy.SetRef("param_list", acsParamList)
	End Sub
	Private Sub pPasteParam()
		If Util.CCommon.Copy.HasRef("param_list") Then
			Dim acsCopyList As CBaseList = CType(Util.CCommon.Copy.GetRef, CBaseList)
			For i As Integer = 0 To acsCopyList.Count - 1
				Dim recParam As CSubParamInf = CType(acsCopyList.GetElm(i), CSubParamInf)
				pAddParam(recParam, True)
			Next
			' The grid is refreshed once, after every copied record has been added.
			grdParamList.ViewRecords
		End If
	End Sub
	''' <summary>
	''' With v_bCopy set, the record is cloned and given a copy name before the duplicate check, so
	''' PARAM_ADD carries the clone, not the source record.
	''' </summary>
	Private Sub pAddParam(v_recParam As CSubParamInf, v_bCopy As Boolean)
		Dim recAddData As CBaseElm = v_recParam
		If (v_bCopy) Then
			recAddData = recAddData.CloneForNewRecord
			m_acsEditableParamList.SetCopyNm(recAddData)
		End If
		
        AddParamWithDupCopy(CType(recAddData, CSubParamInf))

        RaiseEvent ParamUpdate(Me, CType(recAddData, CSubParamInf), EParamModKind.PARAM_ADD)
    End Sub

	Private Sub bpnlDetailEdit_BtnClick(v_eBtn As TComBtnpnl04.BtnKind) Handles bpnlDetailEdit.BtnClick
		Dim recAddData As CBaseElm = Nothing
		
		' Add builds a new record from the editable list. Every other button needs a selected row
		' and does nothing without one; Delete then works on the whole selection.
		If (v_eBtn = TComBtnpnl04.BtnKind.BtnAdd)  Then
			recAddData = m_acsEditableParamList.GetNewRecAndInit
		Else
			recAddData = grdParamList.GetSelectedRecord
			If (IsNothing(recAddData))  Then
				Exit Sub
			End If
		End If
		
		Select Case v_eBtn
		Case TComBtnpnl04.BtnKind.BtnAdd
			pAddParam(CType(recAddData, CSubParamInf), False)
		Case TComBtnpnl04.BtnKind.BtnCopy
			pAddParam(CType(recAddData, CSubParamInf), True)
		Case TComBtnpnl04.BtnKind.BtnEdit
			pViewEditForm(recAddData)
		Case TComBtnpnl04.BtnKind.BtnDelete
			pDeleteParam
		End Select

		' Edit is skipped because changes made in the form come back through UpdateDone.
		If v_eBtn <> TComBtnpnl04.BtnKind.BtnEdit Then
			grdParamList.ViewRecords
		End If
	End Sub
	
	Private Sub grdRegItemList_DblClick(v_grdList As TComGrdRec, v_recData As CBaseElm) Handles grdParamList.DblClick
		pViewEditForm(v_recData)
	End Sub
	
	Private Sub grdRegItemList_DelKeyDn(v_acsMdl As CBaseList) Handles grdParamList.DelKeyDn
		pDeleteParam
	End Sub
	
	Private Sub m_frmEdit_UpdateDone(v_frmUpForm As FBaseEdit)
		Dim frmUpForm As FBaseEditMdl = CType(v_frmUpForm, FBaseEditMdl)
		Dim paramData As CSubParamInf = CType(frmUpForm.OrigData, CSubParamInf)
		UpdateParam(paramData)
	End Sub
	
	Private Sub TPfPnlRegParamList_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
		With bpnlDetailEdit
			.Left = Me.ClientSize.Width - .Width
		End With
		
		With grdParamList
			.Width = Me.ClientSize.Width - 1
			.Height = Me.ClientSize.Height - .Top - 1
			
			' No columns means no column widths to set.
			If .ClmCnt = 0  Then
				Exit Sub
			End If
			
			' Columns 1 onward share the width minus 20; column 0 keeps its width. Width 420 with
			' 5 columns gives CInt(400 / 4) = 100 for columns 1 to 4.
			Dim iMeisWidth As Integer = CInt((.Width - 20) / (.ClmCnt - 1))
			For i As Integer = 1 To .ClmCnt - 1
				.ClmWidth(i) = iMeisWidth
			Next
		End With
	End Sub
	
	Private Sub btnCopyFrom_BtnClick(sender As Object) Handles btnCopyFrom.BtnClick
		' The menu opens at the button's right edge and top.
		m_mnuParamCopy.ShowMenu(Me, Me.btnCopyFrom.Right, Me.btnCopyFrom.Top)
	End Sub
	
	Private Sub grdParamList_KeyCtrlC(v_grdList As TComGrdRec, v_recMdl As CBaseElm) Handles grdParamList.KeyCtrlC
		pCopyParam
	End Sub
	
	Private Sub grdParamList_KeyCtrlV(v_grdList As TComGrdRec, v_iRowIdx As Integer, v_iClmIdx As Integer) Handles grdParamList.KeyCtrlV
		pPasteParam
	End Sub
	
	Private Sub grdParamList_RightClick(v_recData As CBaseElm, e As System.Windows.Forms.MouseEventArgs) Handles grdParamList.RightClick
		'項目クリック位置以降のナインウィンドウ作成
		
		If IsNothing(v_recData)  Then
			' No menu appears when the click is not on a record.
			Exit Sub
		End If
		
        With m_mnuParamList
            Dim bExistFixParam As Boolean = False
            Dim acsParamList As CBaseList = grdParamList.GetSelectedRecords
            For i As Integer = 0 To acsParamList.Count - 1
                Dim recParam As CSubParamInf = CType(acsParamList.GetElm(i), CSubParamInf)
                If (grdParamList.IsFixData(recParam))  Then
                    bExistFixParam = True
                End If
            Next

            ' If any selected record is fixed, Delete and the up/down entries are hidden.
            If (bExistFixParam)  Then
                .MenuVisible(CComMnu.EMenu.DELETE) = False
                .HasUpDown = False
            Else
                .MenuVisible(CComMnu.EMenu.DELETE) = True
                .HasUpDown = True
            End If

            m_mnuParamList.ShowMenu(grdParamList, e.X, e.Y)

        End With
    End Sub

    ''' <summary>
    ''' Only a move that returns True raises ParamOrderUpdate; edit, delete, copy and paste leave
    ''' bUpDn False.
    ''' </summary>
    Private Sub m_mnuParamList_MenuClick(v_eMenuItem As CComMnu.EMenu) Handles m_mnuParamList.MenuClick
        Dim bUpDn As Boolean = False

        With grdParamList
            Select Case v_eMenuItem
                Case CComMnu.EMenu.EDIT
                    'パラメータの編集
                    pViewEditForm(.GetSelectedRecord)

                Case CComMnu.EMenu.DELETE
                    '複数行削除可能
                    pDeleteParam()
                    ' Delete refreshes the grid here because pDeleteParam does not.
                    .ViewRecords()

                Case CComMnu.EMenu.COPY
                    pCopyParam

                Case CComMnu.EMenu.PASTE
                    pPasteParam

                Case CComMnu.EMenu.UP
                    '複数選択非対応
                    If .GetRowIdxByDt(.GetSelectedRecord()) > .FixDataCnt Then
                        bUpDn = .SelectedRowUp
                    End If

                Case CComMnu.EMenu.DOWN
                    '複数選択非対応
                    bUpDn = .SelectedRowDn

                Case CComMnu.EMenu.UP_TO_TOP
                    '複数選択非対応
                    If .FixDataCnt = 0 Then
                        bUpDn = .SelectedRowUp(True)
                    End If

                Case CComMnu.EMenu.DOWN_TO_BOTTOM
                    '複数選択非対応
                    bUpDn = .SelectedRowDn(True)

            End Select
        End With

        If bUpDn Then
            RaiseEvent ParamOrderUpdate(Me)
        End If

    End Sub


    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの下で初期化を追加します。
        m_mnuParamList.HasCopyPaste = True
	End Sub
#End Region

End Class
