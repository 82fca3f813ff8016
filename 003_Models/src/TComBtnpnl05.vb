''' <summary>
''' Groups add, copy and delete buttons in one panel. Each press comes out through a single BtnClick
''' event tagged with a BtnKind value. BtnKind still lists BtnEdit, but no handler raises it and
''' neither enabling method has a case for it, so SetBtnEnabled with BtnEdit changes nothing.
''' SetBtnEnabledAll gives the three buttons the same state.
''' </summary>
Public Class TComBtnpnl05
    Inherits TComCtrlDef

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

    Public Sub SetBtnEnabled(ByVal v_bkndBtn As BtnKind, ByVal v_bEnable As Boolean)
        Select Case v_bkndBtn
            Case BtnKind.BtnAdd
                btnAdd.Enabled = v_bEnable
            Case BtnKind.BtnCopy
                btnCopy.Enabled = v_bEnable
            Case BtnKind.BtnDelete
                btnDelete.Enabled = v_bEnable
        End Select
    End Sub

    Public Sub SetBtnEnabledAll(ByVal v_bEnable As Boolean)
        btnAdd.Enabled = v_bEnable
        btnCopy.Enabled = v_bEnable
        btnDelete.Enabled = v_bEnable
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object) Handles btnAdd.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnAdd)
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object) Handles btnCopy.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnCopy)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object) Handles btnDelete.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnDelete)
    End Sub

End Class
