'*******************************************************************************
'
'       This is the code for the functionality to manage rows.
'
'*******************************************************************************
Public Class TComGrdDefRow
    Inherits DataGridViewRow
    ''' <summary>
    ''' Starts False for every new row. This class only stores the flag and never acts on it
    ''' itself.
    ''' </summary>
    Private m_bIsFixData As Boolean = False

    Public Property IsFixData As Boolean
        Get
            Return m_bIsFixData
        End Get
        Set(v_Value As Boolean)
            m_bIsFixData = v_Value
        End Set
    End Property
End Class
