' Wraps a single OK button and re-raises its press as this panel's own BtnClick event carrying
' BtnKind.BtnOk.
Imports Util.CLogMgr

Public Class TComBtnpnl03
    Inherits TComCtrlDef

    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Btn.pnl03")

    Public Enum BtnKind
        BtnOk = 0
    End Enum

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Public Event BtnClick(ByVal v_bkndBtn As BtnKind)

    Private Sub btnOk_Click(ByVal sender As Object) Handles btnOk.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnOk)
    End Sub

End Class
