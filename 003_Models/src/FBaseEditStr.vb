''' <summary>
''' Edit form for a plain string: on write-back it replaces DataInfo with pGetInputStr's result,
''' which is empty unless a subclass overrides it.
''' </summary>
Public Class FBaseEditStr
    Inherits FBaseEdit

    Public ReadOnly Property TargetStr() As String
        Get
            Return CStr(DataInfo)
        End Get
    End Property

    Protected Overrides Sub pSetFormInfoToData(v_oData As Object)
        pChangeData( pGetInputStr() )
    End Sub

    Protected Overridable Function pGetInputStr() As String
        Return ""
    End Function

End Class
