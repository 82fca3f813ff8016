' Edits a group's records in a grid. Buttons, menu clicks, the Delete key and grid double-clicks
' all funnel into pEditOprt or pDeleteOprt, which act on the selected node. Adds and copies are
' announced through DataAdd, and removals through DataRemove before the row leaves the grid.
' Subclasses supply new records via pGetNewData and register target groups with pAddMoveToGrp.
' Those groups fill the Move and Copy submenus that m_mnuEdit_AddedMenuClick handles.
Option Strict On

Imports Util
Imports Models.Mdl
Imports Models.Mdl.Worker.Dt

Partial Public Class FBaseEditGrpRec
  Inherits FBaseEditRec

#Region "Methods"
  Public Sub New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

  End Sub
  ''' <summary>
  ''' Subclasses override this to build the record that ADD announces through DataAdd.
  ''' </summary>
  Protected Overridable Function pGetNewData() As CNode
    Return Nothing
  End Function
  '<pChkRemove>
  Protected Overridable Function pChkRemove(ByVal v_recData As CNode) As Boolean
    Return True
  End Function
  '<pChkRemove 終了>
#End Region

#Region "Implements"
  Protected Overrides Sub pInitForm()
    MyBase.pInitForm()
    With m_mnuEdit
      .HasEdit = True
      .HasDelete = True
      .HasAdd = True
      .HasCopyPaste = True
      .HasUpDown = True
      ' Paste starts disabled even though HasCopyPaste adds it.
      m_mnuEdit(CComMnu.EMenu.PASTE) = False
      ' Parent entries keyed "Move" and "Copy"; pAddMoveToGrp hangs per-group items beneath them.
      .AddNoEventMenu("", CComFrmWordRes.Inst.MOVE_TO_GRP, "Move")
      .AddNoEventMenu("", CComFrmWordRes.Inst.COPY_TO_GRP, "Copy")

      .HasSearch = True
    End With
  End Sub
#End Region

#Region "for Move1"
  Protected Sub pAddMoveToGrp(ByVal v_recGrp As CNode)
    ' Keys are prefix plus group key, e.g. "Move" & "G1" = "MoveG1". The handler reads the first
    ' four characters, and the tag carries the target group.
    m_mnuEdit.AddMenu("Move", v_recGrp.Title, "Move" & v_recGrp.Key, v_recGrp)
    m_mnuEdit.AddMenu("Copy", v_recGrp.Title, "Copy" & v_recGrp.Key, v_recGrp)
  End Sub
#End Region

#Region "削除/コピー/移動"
  Private Sub pDeleteOprt(ByVal v_recData As CNode)
    If pChkRemove(v_recData) = False Then
      Exit Sub
    End If

    RaiseEvent DataRemove(v_recData)
    grdList.RemoveRecord(v_recData)
  End Sub
  ''' <summary>
  ''' Used by Move, so pChkRemove is not consulted.
  ''' </summary>
  Private Sub pRemoveOprt(ByVal v_recData As CNode)
    RaiseEvent DataRemove(v_recData)
    grdList.RemoveRecord(v_recData)
  End Sub
#End Region

#Region "Event"
  '<DataAdd イベント>
  Protected Event DataAdd(ByVal v_recData As CNode)
  '</DataAdd イベント>
  '<DataRemove イベント>
  Protected Event DataRemove(ByVal v_recData As CNode)
  '</DataRemove イベント>
#End Region
#Region "EventReceiver"
  '<pnlEditBtn BtnClick>
  Private Sub pnlEditBtn_BtnClick(ByVal v_bkndBtn As TComBtnpnl04.BtnKind) _
  Handles pnlEditBtn.BtnClick
    Dim eMenuKey As CComMnu.EMenu

    Select Case v_bkndBtn
      Case TComBtnpnl04.BtnKind.BtnAdd
        eMenuKey = CComMnu.EMenu.ADD
      Case TComBtnpnl04.BtnKind.BtnCopy
        eMenuKey = CComMnu.EMenu.COPY
      Case TComBtnpnl04.BtnKind.BtnEdit
        eMenuKey = CComMnu.EMenu.EDIT
      Case TComBtnpnl04.BtnKind.BtnDelete
        eMenuKey = CComMnu.EMenu.DELETE
    End Select

    pEditOprt(eMenuKey)
  End Sub
  '</pnlEditBtn BtnClick>

#Region "Grid Receiver"
  '<grdList DelKeyDn>
  Private Sub grdList_DelKeyDn(ByVal v_acsMdl As CBaseList) Handles grdList.DelKeyDn
    ' Only the first record of the list is deleted, and an empty list does nothing.
    If v_acsMdl.Count = 0 Then
      Exit Sub
    End If

    pDeleteOprt(CType(v_acsMdl.GetElm(0), Mdl.CNode))
  End Sub
  '</grdList DelKeyDn>

  '<grdList DataSelect>
  Private Sub grdList_DataSelect(ByVal v_grdList As TComGrdRec, _
  ByVal v_recData As CBaseElm) Handles grdList.DblClick, grdList.EnterClick

    If IsNothing(v_recData) = True Then
      Exit Sub
    End If

    v_recData.ViewEditForm()
  End Sub
  '</grdList DataSelect>

  '<grdList RightClick>
  Private Sub grdList_RightClick( _
  ByVal v_recData As CBaseElm, ByVal e As MouseEventArgs) _
  Handles grdList.RightClick
    With m_mnuEdit
      ' Move is enabled only with at least two rows; Copy is not toggled here.
      If grdList.RowCnt > 1 Then
        .MenuEnable("Move") = True
      Else
        .MenuEnable("Move") = False
      End If
      .ShowMenu(grdList, e.X, e.Y)
    End With
  End Sub
  '</grdList RightClick>
#End Region

  '<mnuEdit AddedMenuClick>
  Private Sub m_mnuEdit_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) _
  Handles m_mnuEdit.AddedMenuClick
    Dim recDtAsChild As CDt
    Dim recDtBase As CDtBase

    ' The tag is the target group; the selected record is the one moved or copied.
    recDtAsChild = CType(v_oTag, Mdl.Worker.Dt.CDt)
    recDtBase = CType(grdList.GetSelectedRecord, Mdl.Worker.Dt.CDtBase)
    If IsNothing(recDtBase) = True Then Exit Sub

    Select Case v_sMenuKey.Substring(0, 4)
      Case "Move"
        ' The form's own data hands the record to the target. It leaves this grid, and both sides
        ' are committed.
        CType(DataInfo, Mdl.Worker.Dt.CDt).MoveChild(recDtBase, recDtAsChild)
        pRemoveOprt(recDtBase)
        recDtAsChild.Commit()
        recDtBase.Commit()
        pUpdateOprt(False)
      Case "Copy"
        ' Copy leaves the selected record in place and commits only the target.
        recDtAsChild.CopyChild(recDtBase)
        recDtAsChild.Commit()
    End Select
  End Sub
  '</mnuEdit AddedMenuClick>
  '<mnuEdit MenuClick2>
  Private Sub m_mnuEdit_MenuClick2( _
    ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As CComMnu.EMenu) _
  Handles m_mnuEdit.MenuClick2
    pEditOprt(v_eMenuKey)
  End Sub
  '</mnuEdit MenuClick2>

  Private WithEvents m_mnuEdit As New CComMnu

  Private Sub pEditOprt(ByVal v_eMenuKey As CComMnu.EMenu)
    Dim acsNode As CNode = Nothing

    ' ADD ignores the selection; every other key needs a selected record or returns early.
    If v_eMenuKey = CComMnu.EMenu.ADD Then
      acsNode = pGetNewData()
    Else
      acsNode = CType(grdList.GetSelectedRecord, CNode)
      If IsNothing(acsNode) = True Then Exit Sub

      If v_eMenuKey = CComMnu.EMenu.COPY Then
        ' DataAdd then announces the new copy, not the original.
        acsNode = acsNode.MakeCopyDataAndAdd
      End If
    End If

    Select Case v_eMenuKey
      Case CComMnu.EMenu.COPY, CComMnu.EMenu.ADD
        RaiseEvent DataAdd(acsNode)
      Case CComMnu.EMenu.EDIT
        acsNode.ViewEditForm()
      Case CComMnu.EMenu.DELETE
        pDeleteOprt(acsNode)
      Case CComMnu.EMenu.UP
        grdList.SelectedRowUp()
      Case CComMnu.EMenu.DOWN
        grdList.SelectedRowDn()
      Case CComMnu.EMenu.UP_TO_TOP
        grdList.SelectedRowUp(True)
      Case CComMnu.EMenu.DOWN_TO_BOTTOM
        grdList.SelectedRowDn(True)
      Case CComMnu.EMenu.SEARCH
        CMainCtrl.SearchString(acsNode.Nm)
      Case CComMnu.EMenu.INSERT
        '何もしない
      Case CComMnu.EMenu.CUT
      Case CComMnu.EMenu.PASTE
    End Select
    ' Runs after every key that got past the early return, including the ones that do nothing.
    grdList.ViewRecords()
  End Sub

  Private Sub FBaseEditGrpRec_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
  Handles Me.Resize
    With grdList
      ' The left margin is reused on the right and bottom. With Left 8, Top 40 and a 400x300
      ' client, the grid becomes 384 wide and 252 high.
      Dim iMargin As Integer = .Left

      .Height = Me.ClientSize.Height - .Top - iMargin
      .Width = Me.ClientSize.Width - .Left - iMargin
    End With

    With pnlEditBtn
      ' Keeps the button panel one pixel from the right edge.
      .Left = Me.ClientSize.Width - .Width - 1
    End With
  End Sub
#End Region
End Class
