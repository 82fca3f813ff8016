' Groups add, edit, copy and delete buttons in one panel. Each press comes out through a single
' BtnClick event tagged with a BtnKind value, so a form needs only one handler. Callers switch
' buttons on or off either one at a time by kind or all four together.
Imports Util.CLogMgr

Public Class TComBtnpnl04
    Inherits TComCtrlDef

    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Btn.pnl01")

    Public Enum BtnKind
        BtnAdd
        BtnEdit
        BtnCopy
        BtnDelete
    End Enum

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Public Event BtnClick(ByVal v_eBtn As BtnKind)

    ''' <summary>
    ''' A kind that matches no Case leaves every button as it was. For example, a value cast from 4
    ''' changes nothing.
    ''' </summary>
    Public Sub SetBtnEnabled(ByVal v_bkndBtn As BtnKind, ByVal v_bEnable As Boolean)
        Select Case v_bkndBtn
            Case BtnKind.BtnAdd
                btnAdd.Enabled = v_bEnable
            Case BtnKind.BtnEdit
                btnEdit.Enabled = v_bEnable
            Case BtnKind.BtnCopy
                btnCopy.Enabled = v_bEnable
            Case BtnKind.BtnDelete
                btnDelete.Enabled = v_bEnable
        End Select
    End Sub

    Public Sub SetBtnEnabledAll(ByVal v_bEnable As Boolean)
        btnAdd.Enabled = v_bEnable
        btnEdit.Enabled = v_bEnable
        btnCopy.Enabled = v_bEnable
        btnDelete.Enabled = v_bEnable
    End Sub

    ''' <summary>
    ''' Each handler maps its inner button's BtnClick to the matching kind, and the sender is not
    ''' passed on.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object) Handles btnAdd.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnAdd)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object) Handles btnEdit.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnEdit)
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object) Handles btnCopy.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnCopy)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object) Handles btnDelete.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnDelete)
    End Sub


End Class
