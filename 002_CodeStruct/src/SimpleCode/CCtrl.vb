' Shared output-language switch: False selects C output, True selects Java.
Namespace SimpleCode
Public Class CCtrl
    Public Shared IsJava As Boolean = False
End Class
End Namespace
