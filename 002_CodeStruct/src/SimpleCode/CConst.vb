' Constant member whose declaration text is fixed at construction from the language chosen in
' CCtrl.IsJava.
Namespace SimpleCode
Public Class CConst
    Inherits CMember

    Public Sub New()
        m_eKind = CMember.EMemberKind.CONST_MEMBER
    End Sub

    Public Sub New(ByVal v_sName As String, _
                   ByVal v_sValue As String, _
                   ByVal v_sComment As String)
        m_eKind = CMember.EMemberKind.CONST_MEMBER

        ' When Util.CCommon reports a number, IsIntNum chooses between final int and final double.
        ' Any other value becomes final String and is pasted without added quotes. C output is
        ' #define NAME VALUE // comment.
        If CCtrl.IsJava Then
            If Util.CCommon.IsNum(v_sValue) Then
                If Util.CCommon.IsIntNum(v_sValue) Then
                    DeclareCode = "final int " & v_sName & _
                                    " = " & v_sValue & "; " & _
                                    "// " & v_sComment
                Else
                    DeclareCode = "final double " & v_sName & _
                                    " = " & v_sValue & "; " & _
                                    "// " & v_sComment
                End If
            Else
                DeclareCode = "final String " & v_sName & _
                                    " = " & v_sValue & "; " & _
                                    "// " & v_sComment
            End If
        Else
            DeclareCode = "#define " & v_sName & " " & v_sValue & " // " & v_sComment
        End If
    End Sub

End Class
End Namespace
