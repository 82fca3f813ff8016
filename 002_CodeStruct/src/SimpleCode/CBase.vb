' Root of all generated-code objects; IsJava reads the shared CCtrl flag.
Namespace SimpleCode
Public Class CBase
    Public Overridable Function MakeCode() As String
        Return ""
    End Function

    Private m_oRepInfo As Object

    Public Function IsJava() As Boolean
        Return CCtrl.IsJava
    End Function
End Class
End Namespace
