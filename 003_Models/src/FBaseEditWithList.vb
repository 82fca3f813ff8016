' Shows a record's child records in the grid grdRecList and lets the user add, copy, edit and
' delete them. A derived form passes the child list to pSetChidList, which must run before any
' button, key or update event, since those handlers all use m_acsChildList. Button clicks,
' double-click and Enter either open an edit form through pViewEditForm or delete the selection
' through pDeleteOprt. Each edit form opened by pViewEditForm reports back through UpdateDone to
' m_frmEdit_UpdateDone. That handler adds records whose key is empty to the list, after
' pChkAddData accepts them, and then redraws the grid.
Imports Util
Imports Util.CMsgMgr
Imports Util.CLogMgr
Imports Models.Mdl

Partial Public Class FBaseEditWithList
    Inherits FBaseEditRec


    ''' <summary>
    ''' Used to write entry and exit trace records in the handlers below.
    ''' </summary>
    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.Edit.WithList")


    ''' <summary>
    ''' Child list read by the add path in m_frmEdit_UpdateDone, the removal path in pDeleteOprt and
    ''' the New button; it is set only in pSetChidList.
    ''' </summary>
    Private m_acsChildList As CSubElmList

    '***********************************************************************
    ' PROCEDURE:
    '     pSetChidList
    ' PURPOSE:
    '     
    ' NOTES:
    '     子リストを設定
    '***********************************************************************
    Protected Sub pSetChidList(ByVal v_acsChidList As CSubElmList)
        ' Stored before the grid is bound because every later handler reads the field, not the
        ' grid, to add or remove records.
        m_acsChildList = v_acsChidList
        grdRecList.SetRecords(m_acsChildList)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pViewEditForm
    ' PURPOSE:
    '     
    ' NOTES:
    '     1.データ編集FORMを表示する
    '***********************************************************************
    Protected Sub pViewEditForm(ByVal v_recData As CBaseElm)
        Dim m_frmEdit As FBaseEdit

        ' The form comes from the record itself; attaching UpdateDone here makes each form opened
        ' this way call m_frmEdit_UpdateDone when its update finishes, and no reference to the
        ' form is kept.
        m_frmEdit = v_recData.ViewEditForm(Nothing)
        AddHandler m_frmEdit.UpdateDone, AddressOf m_frmEdit_UpdateDone
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pSetDefValToInrRec
    ' PURPOSE:
    '     
    ' NOTES:
    '     子データに初期値を設定する(仮想)
    '***********************************************************************
    Protected Overridable Sub pSetDefValToInrRec(ByVal v_recInrRec As CSubElm)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pChkAddData
    ' PURPOSE:
    '     
    ' NOTES:
    '     データ追加のチェックを実施する
    '     LBL_HELP_RET_1   追加OKの場合 True
    '***********************************************************************
    Protected Overridable Function pChkAddData(ByVal v_recInrRec As CSubElm) As Boolean
        ' The base accepts every new record; when an override returns False, m_frmEdit_UpdateDone
        ' exits without adding the record or redrawing the grid.
        Return True
    End Function

    ''' <summary>
    ''' New takes a fresh record from the child list; every other button works on the grid
    ''' selection.
    ''' </summary>
    Private Sub bpnlDetailEdit_BtnClick(ByVal v_bkndBtn As TComBtnpnl01.BtnKind) Handles bpnlDetailEdit.BtnClick
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim recSelMdl As CSubElm = Nothing
        Select Case v_bkndBtn
            Case TComBtnpnl01.BtnKind.BtnNew
                ' The new record is not yet in the list; it is added only when its edit form
                ' finishes and the check in m_frmEdit_UpdateDone passes.
                recSelMdl = m_acsChildList.GetNewRec2()

            Case Else
                recSelMdl = grdRecList.GetSelectedRecord()
                ' Without a selected row the click is ignored, Delete included, even though
                ' pDeleteOprt reads the whole selection itself.
                If recSelMdl Is Nothing Then Exit Sub

                If v_bkndBtn = TComBtnpnl01.BtnKind.BtnCopy Then
                    ' Copy edits a clone, not the selected record, and ClrCloneLink is called on
                    ' the clone before it goes to the edit form.
                    recSelMdl = recSelMdl.CloneForEdit()
                    recSelMdl.ClrCloneLink()
                End If
        End Select

        ' Delete acts on every selected row through pDeleteOprt, not just recSelMdl.
        If v_bkndBtn = TComBtnpnl01.BtnKind.BtnDelete Then
            pDeleteOprt()

        Else
            ' Defaults are applied to new records and copies only; Edit shows the record as it
            ' stands.
            If v_bkndBtn <> TComBtnpnl01.BtnKind.BtnEdit Then
                pSetDefValToInrRec(recSelMdl)
            End If
            pViewEditForm(recSelMdl)

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End If
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     m_frmEdit_UpdateDone
    ' PURPOSE:
    '     
    ' NOTES:
    '     データ更新完了
    '***********************************************************************
    Private Sub m_frmEdit_UpdateDone(ByVal v_frmUpForm As FBaseEdit)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        ' The edited record handed back by the form that raised the event.
        Dim recRetData As CSubElm = v_frmUpForm.DataInfo()

        ' An empty key marks a record that is not in the child list yet; records that have a key
        ' are already listed and only need the redraw.
        If recRetData.Key().Length = 0 Then
            If pChkAddData(recRetData) = False Then
                Exit Sub
            End If

            m_acsChildList.AddRec(recRetData)
        End If
        ' Redraws the grid, showing either the added record or the changes to an existing one.
        grdRecList.ViewRecords()

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     grdRecList_DblClick
    ' PURPOSE:
    ' 
    ' NOTES:
    '     リストダブルクリック
    '***********************************************************************
    Private Sub grdRecList_DblClick(ByVal v_grdList As TComGrdRec, ByVal v_recData As CBaseElm) Handles grdRecList.DblClick
        ' Opens the edit form directly, with no default values applied, just as the Edit button
        ' does.
        pViewEditForm(v_recData)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pDeleteOprt
    ' PURPOSE:
    '     
    ' NOTES:
    '     データ削除オペレーション
    '***********************************************************************
    Private Sub pDeleteOprt()
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim recDelRec As CBaseElm = Nothing
        ' Records are handled in selection order; the first one that is being edited or cannot be
        ' deleted ends the method, so records handled before it stay removed, and the redraw at
        ' the end is skipped.
        With grdRecList.GetSelectedRecords()
            For iRecCnt As Integer = 0 To .Count() - 1
                recDelRec = .GetElm(iRecCnt)

                ' A record still open in an edit form is not deleted; its form is brought up, with
                ' no UpdateDone handler attached on this path.
                If recDelRec.IsEditing() = True Then
                    ViewWarn(CComMsgRes.EDITING_DATA, "", "", "")
                    recDelRec.ViewEditForm(Nothing)
                    Exit Sub
                End If

                ' Only records with an origin link are checked, and the origin decides through
                ' CanDelete.
                If IsNothing(recDelRec.CloneOrigLink) = False Then
                    If recDelRec.CloneOrigLink.CanDelete() = False Then
                        ViewWarn(CComMsgRes.NOT_DELETABLE_DATA, "", "", "")
                        Exit Sub
                    End If
                End If

                ' The record runs its own delete step first and is then removed from the child
                ' list by its key.
                recDelRec.DeleteOprt()
                m_acsChildList.RemoveRec(recDelRec.Key())
            Next iRecCnt
        End With

        grdRecList.ViewRecords()
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     grdRecList_DelKeyDn
    ' PURPOSE:
    ' 
    ' NOTES:
    '     リストデリートキーダウン
    '***********************************************************************
    Private Sub grdRecList_DelKeyDn(ByVal v_acsMdl As CBaseList) Handles grdRecList.DelKeyDn
        ' The Delete key takes the same path as the Delete button; the list argument is not used.
        pDeleteOprt()
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     grdRecList_EnterClick
    ' PURPOSE:
    '     
    ' NOTES:
    '     リストエンターキーダウン
    '***********************************************************************
    Private Sub grdRecList_EnterClick(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm) Handles grdRecList.EnterClick
        ' Enter behaves like a double-click.
        pViewEditForm(v_recMdl)
    End Sub

#Region "UI Event"
    '***********************************************************************
    ' PROCEDURE:
    '     FBaseEditWithList_Resize
    ' PURPOSE:
    ' 
    ' NOTES:
    '     リサイズ
    '***********************************************************************
    Private Sub FBaseEditWithList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The grid's left offset is reused as the right and bottom margin; for example, Left 8,
        ' Top 40 and a 600x400 client area give Width 600-8-8=584 and Height 400-40-8=352.
        With grdRecList
            Dim iLeft As Integer = .Left
            .Height = Me.ClientRectangle.Height - .Top - iLeft
            .Width = Me.ClientRectangle.Width - .Left - iLeft
        End With
    End Sub

#End Region

    '***********************************************************************
    ' PROCEDURE:
    '     FBaseEditWithList_Shown
    ' PURPOSE:
    '     
    ' NOTES:
    '     ShownByStack後に追加されたリストの選択を外す
    '***********************************************************************
    Private Sub FBaseEditWithList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Clears the selection once the form is shown, so no row starts selected.
        grdRecList.ClrSelection()
    End Sub
End Class
