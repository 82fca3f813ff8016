' Free-text parameter panel that reports a change only when the text box loses focus, and only if
' its text changed since the last report.
Option Strict On
Option Explicit On

Imports Models.Mdl

Partial Public Class TComPnlParamSetTxt
    Inherits TComPnlParamSetBase

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Protected Overrides ReadOnly Property ValCtl() As TComCtrlDef
        Get
            Return txtVal
        End Get
    End Property

    Protected Overrides Sub pSetReadonly(ByVal v_bReadonly As Boolean)
        txtVal.SetReadonly(v_bReadonly)
    End Sub


    '====================================================================================================
    ' イベント処理
    '====================================================================================================

    Private m_eChanged As Boolean = False
    ''' <summary>
    ''' Typing several characters sets the flag many times but raises one ValueChanged on leaving,
    ''' and leaving without edits raises none.
    ''' </summary>
    Private Sub txtVal_Leave(sender As Object, e As System.EventArgs) Handles txtVal.Leave
        If m_eChanged Then
            MyBase.pValChanged()
            m_eChanged = False
        End If
    End Sub

    Private Sub txtVal_TextChanged(ByVal v_oSender As TComTxtDef) Handles txtVal.TextChanged
        ' This only marks the edit, so the change is not reported on every keystroke.
        m_eChanged = True
    End Sub

End Class
