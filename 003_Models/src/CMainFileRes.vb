' Maps resource names, such as configuration file paths, product web addresses, a contact address
' and a spreadsheet template path, to strings chosen by the inherited pLang. Inst creates the
' shared instance through InitRes on first access, and each lookup function then indexes a
' two-element array with pLang. In most arrays both entries are equal, so the result does not
' depend on language.
Partial Public Class CMainFileRes
    Inherits CComResBase

    Private Shared m_oRes As CMainFileRes
    ''' <summary>
    ''' Index 0 is used when pLang is 0 and index 1 when it is 1. Keeping two entries even when they
    ''' match lets every lookup index by pLang without a special case.
    ''' </summary>
    Private m_saAppEnvFile() As String = New String() {"env.xml", "env.xml"}
    Private m_saAppLogFile() As String = New String() {"conf/ConfLogMgr.xml", "conf/ConfLogMgr.xml"}
    Private m_saTypeDef() As String = New String() {"conf/mdl_def/TypeDef.xml", "conf/mdl_def/TypeDef.xml"}
    Private m_saUrl() As String = New String() {"http://www.tool-vendor.example/product/index_jp.htm", "http://www.tool-vendor.example/product/index_en.htm"}
    Private m_saHelpUrl() As String = New String() {"http://www.tool-vendor.example/product/help/top_jp.html", "http://www.tool-vendor.example/product/help/top_en.html"}
    Private m_saUrlBeDl() As String = New String() {"http://www.tool-vendor.example/", "http://www.tool-vendor.example/"}
    Private m_saMailAddr() As String = New String() {"support@tool-vendor.example", "support@tool-vendor.example"}
    ''' <summary>
    ''' This is the one path that changes with language: pLang 1 selects the _en file.
    ''' </summary>
    Private m_saDefValGrpFile() As String = New String() {"conf/mdl_def/IoCnstDef.xml", "conf/mdl_def/IoCnstDef_en.xml"}
    ''' <summary>
    ''' This path uses backslash separators, while the other paths use forward slashes.
    ''' </summary>
    Private m_saXlsTmpl() As String = New String() {"conf\xls_tmpl\DocTmpl.xls", "conf\xls_tmpl\DocTmpl.xls"}

    ''' <summary>
    ''' テンプレートの種類
    ''' </summary>
    Public Enum ETmplKind
        ''' <summary>関数定義</summary>
        FUNC_DEF
        ''' <summary>ヘッダファイル</summary>
        HEADER
        ''' <summary>ファイルヘッダ</summary>
        FILE_HEADER
    End Enum

    ''' <summary>
    ''' Creates the instance on first read, so callers of Inst do not need to call InitRes
    ''' themselves.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CMainFileRes
        Get
            If IsNothing(m_oRes) Then
                InitRes()
            End If

            Return m_oRes
        End Get
    End Property

    Public Function APP_ENV_PATH() As String
        ' Reads through the shared field rather than Me. The private constructor and InitRes guard
        ' allow only one instance, so both refer to the same object.
        Return m_oRes.m_saAppEnvFile(m_oRes.pLang)
    End Function

    Public Function APP_LOG_PATH() As String
        Return m_oRes.m_saAppLogFile(m_oRes.pLang)
    End Function

    Public Function TYPE_DEF() As String
        Return m_oRes.m_saTypeDef(m_oRes.pLang)
    End Function

    Public Function URL() As String
        Return m_oRes.m_saUrl(m_oRes.pLang)
    End Function

    Public Function HELP_URL() As String
        Return m_oRes.m_saHelpUrl(m_oRes.pLang)
    End Function

    Public Function URL_BE_DL() As String
        Return m_oRes.m_saUrlBeDl(m_oRes.pLang)
    End Function

    Public Function MAIL_ADDR() As String
        Return m_oRes.m_saMailAddr(m_oRes.pLang)
    End Function

    Public Function DEF_VAL_GRP() As String
        Return m_oRes.m_saDefValGrpFile(m_oRes.pLang)
    End Function

    Public Function XLS_TMPL() As String
        Return m_oRes.m_saXlsTmpl(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Returns a fixed name with no language lookup.
    ''' </summary>
    Public Function LICENSE_FILE() As String
        Return "license.dat"
    End Function

    Public Shared Sub InitRes()
        If IsNothing(m_oRes) Then
            m_oRes = New CMainFileRes()
            m_oRes.Init()
        End If
    End Sub

    Private Sub New()

    End Sub
End Class
