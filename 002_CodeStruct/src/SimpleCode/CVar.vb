' Variable member. The four-argument constructor turns count, int, 0, counter into int count = 0;
' // counter, and leaves out = value when the value is empty.
Namespace SimpleCode
Public Class CVar
    Inherits CMember

    Public Sub New()
        m_eKind = CMember.EMemberKind.VAR_MEMBER
    End Sub

    Public Sub New(ByVal v_sName As String, _
                   ByVal v_sType As String, _
                   ByVal v_sValue As String, _
                   ByVal v_sComment As String)


        m_eKind = CMember.EMemberKind.VAR_MEMBER

        DeclareCode = v_sType & " " & v_sName

        If v_sValue.Length > 0 Then
            DeclareCode = DeclareCode & " = " & v_sValue & ";"
        Else
            DeclareCode = DeclareCode & ";"
        End If
        DeclareCode = DeclareCode & " // " & v_sComment


    End Sub
End Class
End Namespace
