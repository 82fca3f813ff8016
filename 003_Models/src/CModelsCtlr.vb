' Keeps two application-wide settings, a language value and a Java flag, on one shared instance.
' Inst creates that instance lazily. The public constructor can still create separate instances,
' and each one starts with ELang.ENG and False.
Imports Models.CodeGen

Public Class CModelsCtlr
    Private Shared ms_oInst As CModelsCtlr

    Public Sub New()
        Me.m_eAppLang = CComResBase.ELang.ENG
        Me.m_bIsJava = False
    End Sub

    Public Shared ReadOnly Property Inst() As CModelsCtlr
        Get
            ' The first read creates the instance, and every later read returns that same object.
            If ms_oInst Is Nothing Then
                ms_oInst = New CModelsCtlr()
            End If
            Return ms_oInst
        End Get
    End Property

    Public Property AppLang() As CComResBase.ELang
        Get
            Return m_eAppLang
        End Get
        Set( ByVal value As CComResBase.ELang )
            m_eAppLang = value
        End Set
    End Property
    Dim m_eAppLang As CComResBase.ELang

    Public Property IsJava() As Boolean
        Get
            Return m_bIsJava
        End Get
        Set( ByVal value As Boolean )
            m_bIsJava = value
        End Set
    End Property
    Dim m_bIsJava As Boolean
End Class
