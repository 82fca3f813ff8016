' Base form with an update/close button panel. Its Add-as button is disabled when the form is
' built. The panel stays against the right edge on every resize. The Update button calls the
' overridable pUpdateOprt, which in the base does nothing and returns True, so derived forms
' supply the actual save.
Partial Public Class FBaseUtil
    Inherits FBase

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        bpnlUpCl.SetBtnEnabled(TComBtnpnl02.BtnKind.BtnAddas, False)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     FBaseUtil_Resize
    ' PURPOSE:
    '     
    ' NOTES:
    '     リサイズ
    '***********************************************************************
    Private Sub FBaseUtil_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Right-aligns the panel with no margin.
        bpnlUpCl.Left = Me.ClientSize.Width - bpnlUpCl.Width
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pUpdateOprt
    ' PURPOSE:
    '     
    ' NOTES:
    '     データをDBへ落とす
    '***********************************************************************
    Protected Overridable Function pUpdateOprt() As Boolean
        Return True
    End Function

    Private Sub bpnlUpCl_BtnClick(ByVal v_bkndBtn As TComBtnpnl02.BtnKind) Handles bpnlUpCl.BtnClick
        Select Case v_bkndBtn
            Case TComBtnpnl02.BtnKind.BtnUpdate
                ' The return value is ignored, and no other button kind is handled here.
                pUpdateOprt()
        End Select
    End Sub

End Class
