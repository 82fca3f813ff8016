' Provides the checkbox form of the parameter input panel: it exposes chkVal to the base class as
' the value control, passes the read-only state to it, and reports each check change through
' pValueChanged.
Imports System.Windows.Forms

Partial Public Class TComPnlParamSetChk
    Inherits TComPnlParamSetBase

    Protected Overrides ReadOnly Property ValCtl() As TComCtrlDef
        Get
            Return Me.chkVal
        End Get
    End Property

    Protected Overrides Sub pSetReadonly(ByVal v_bReadonly As Boolean)
        chkVal.SetReadonly(v_bReadonly)
    End Sub

    Private Sub chkVal_CheckedChanged(ByVal v_oChkDef As Models.TComChkDef, ByVal e As System.EventArgs) Handles chkVal.CheckedChanged
        pValChanged()
    End Sub
End Class
