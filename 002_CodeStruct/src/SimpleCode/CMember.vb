' Base for file members: subclasses set Kind in their constructors, the owning CFile sets Parent,
' and MakeCode returns DeclareCode as it is.
Namespace SimpleCode
Public MustInherit Class CMember
    Inherits CBase

    Public Enum EMemberKind
        CLASS_MEMBER
        FUNC_MEMBER
        VAR_MEMBER
        CONST_MEMBER
        ENUM_MEMBER
        INCLUDE_MEMBER
    End Enum
    ''' <summary>
    ''' Set only by subclass constructors; Kind exposes it read-only.
    ''' </summary>
    Protected m_eKind As EMemberKind

    Public ReadOnly Property Kind() As EMemberKind
        Get
            Return m_eKind
        End Get
    End Property

    Private m_bIsStatic As Boolean = False
    Public Property IsStatic() As Boolean
        Get
            Return m_bIsStatic
        End Get
        Set(ByVal value As Boolean)
            m_bIsStatic = value
        End Set
    End Property

    Private m_eScope As EScope
    Public Property Scope() As EScope
        Get
            Return m_eScope
        End Get
        Set(ByVal value As EScope)

        End Set
    End Property

    Private m_sDeclareCode As String = ""

    Public Property DeclareCode() As String
        Get
            Return m_sDeclareCode
        End Get
        Set(ByVal value As String)
            m_sDeclareCode = value
        End Set
    End Property

    Private m_sPreComment As String = ""
    Private m_sPostComment As String = ""
    Private m_bIsComment As Boolean = False
    Public Property PreComment() As String
        Get
            Return m_sPreComment
        End Get

        Set(ByVal value As String)
            m_sPreComment = value
        End Set
    End Property
    Public Property PostComment() As String
        Get
            Return m_sPostComment
        End Get
        Set(ByVal value As String)
            m_sPostComment = value
        End Set
    End Property
    Public Property IsComment() As Boolean
        Get
            Return m_bIsComment
        End Get
        Set(ByVal value As Boolean)
            m_bIsComment = value
            If m_bIsComment Then
                If m_sDeclareCode.StartsWith("//") = False AndAlso _
                   m_sDeclareCode.StartsWith("/*") = False Then
                    m_sDeclareCode = "// " & m_sDeclareCode
                End If
            End If
        End Set
    End Property

    Private m_oParent As CFile
    Public Property Parent() As CFile
        Get
            Return m_oParent
        End Get
        Set(ByVal value As CFile)
            m_oParent = value
        End Set
    End Property

    Public Overrides Function MakeCode() As String
        Return DeclareCode
    End Function
End Class
End Namespace
