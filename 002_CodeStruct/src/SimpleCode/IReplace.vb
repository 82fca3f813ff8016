' Contract for code rewriters: check for targets, search text, rewrite text.
Namespace SimpleCode
Public Interface IReplace
    Function Replace(ByVal v_sCode As String) As String
    Function HasTarget() As Boolean
    Function Exists(ByVal v_sCode As String) As Boolean
End Interface
End Namespace
