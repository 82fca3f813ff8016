' A completion search that never builds a menu or replaces the keyword. It inserts the chosen menu
' key unchanged and switches selection when a dot is typed.
Imports Util
Public Class CComExtModuleSearch
    Inherits CComMnuGrpSelection.Search

    Public Sub New()

    End Sub
    Public Overrides Function ChkKeyWordAndMakeMenu(ByVal v_sKeyWord As String, ByVal v_sFromKeyWord As String, ByVal v_mnuMenu As CMnu) As Boolean
        Return False
    End Function

    Public Overrides Function GetInsertText(ByVal v_sMenuKey As String, ByVal v_oMenuTag As Object) As String
        Return v_sMenuKey
    End Function

    Public Overrides Function IsSelectionSwitch(ByVal v_cCurChar As Char, ByVal v_cPreChar As Char) As Boolean
        ' The preceding character is ignored; only a typed dot switches.
        If v_cCurChar = "." Then
            Return True
        End If

        Return False
    End Function

    Public Overrides Function ReplaceKeyWord() As Boolean
        Return False
    End Function

End Class
