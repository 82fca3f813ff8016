'*******************************************************************************
'
'       This is the code for the functionality of the single editing column.
'
'*******************************************************************************
Public Class TComGrdDefTextColumn
    Inherits DataGridViewTextBoxColumn

    ''' <summary>
    ''' Each member of this column passes through to this TComTxtSngl, which the constructor
    ''' creates, so the text kind, text checks and IME mode all come from it.
    ''' </summary>
    Private m_txtDefTxt As TComTxtSngl

    Public Property TextKind() As TComTxtSngl.ETextKind
        Get
            Return m_txtDefTxt.TextKind
        End Get
        Set(v_eTxtKind As TComTxtSngl.ETextKind)
            m_txtDefTxt.TextKind = v_eTxtKind
        End Set
    End Property

    Public Sub SetTextAttr(v_txtText As TextBox)
        m_txtDefTxt.SetTextAttr(v_txtText)
    End Sub

    Public Function ChkTxt(v_sStr As String) As Boolean
        Return m_txtDefTxt.ChkTxt(v_sStr)
    End Function

    Public Function GetIme() As ImeMode
        Return m_txtDefTxt.GetIme()
    End Function

    Public Sub New()
        m_txtDefTxt = New TComTxtSngl()
    End Sub
End Class
