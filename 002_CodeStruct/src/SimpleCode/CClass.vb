Namespace SimpleCode
''' <summary>
''' A class is laid out like a file without includes or a header: the declaration, then the
''' members inside braces. Its namespace is the Java package line that the file writes first.
''' </summary>
Public Class CClass
    Inherits CFile

    Private m_sNameSpace As String = ""

    Private m_sDeclareCode As String
    Private m_eScope As EScope

    Public Overrides Function MakeCode() As String
        Dim sb As New Util.CStrBuff

        sb.AppendLine(DeclareCode)
        sb.AppendLine("{")

        Dim sbConst As New Util.CStrBuff
        ' Members use the file layout without includes and are indented four spaces.
        pMakeCodeWithoutInc(sbConst)
        sb.AppendLine(Util.CSrchRep.AddIndent(sbConst.ToString(), _
                                        "    "))

        sb.AppendLine("}")

        Return sb.ToString()
    End Function

    Public Property DeclareCode() As String
        Get
            Return m_sDeclareCode
        End Get
        Set(ByVal value As String)
            m_sDeclareCode = value
        End Set
    End Property

    Public Property Scope() As EScope
        Get
            Return m_eScope
        End Get
        Set(ByVal value As EScope)
            'クラスのスコープ変更は無視
        End Set
    End Property

    Public Property NameSpace_() As String
        Get
            Return m_sNameSpace
        End Get

        Set(ByVal value As String)
            m_sNameSpace = value
        End Set
    End Property
End Class
End Namespace
