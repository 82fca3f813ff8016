''' <summary>
''' Base for resource classes: protected constructor, empty Init, and current language read from
''' CModelsCtlr.
''' </summary>
Public Class CComResBase
    Public Enum ELang
        JPN     '日本語
        ENG     '英語
    End Enum

    Protected Sub New()
    End Sub

    Public Sub Init()
    End Sub

    Protected ReadOnly Property pLang() As ELang
        Get
            Return CModelsCtlr.Inst.AppLang
        End Get
    End Property
End Class
