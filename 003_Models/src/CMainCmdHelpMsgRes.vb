' Supplies the title and body text for the command help in Japanese and English through shared
' read-only properties, backed by one shared instance. InitRes must run before HELP_MSG or
' HELP_TITLE is read, because those properties use the shared instance without creating it.
' FPrjConfCmdHelp calls InitRes first and then reads both properties. Each property indexes a
' two-element array with the inherited pLang value, so 0 selects Japanese and 1 selects English.
' The constructor is private, so InitRes is the only place an instance is created.
Partial Public Class CMainCmdHelpMsgRes
    Inherits CComResBase

    ''' <summary>
    ''' Stays Nothing until InitRes runs, and both properties read their text through it.
    ''' </summary>
    Private Shared m_oRes As CMainCmdHelpMsgRes

    ''' <summary>
    ''' The text carries inline tags for bold and coloured macro names, which the viewer that
    ''' receives it interprets. Lines are joined with CRLF, and a doubled CRLF leaves an empty line
    ''' between sections.
    ''' </summary>
    Private Const HELP_JPN As String = "コマンドは、1行ずつ解析して実行されます。第1引数は実行ファイルとみなします。" + vbCrLf + _
                                       "ソースファイル名やプロジェクト名にはマクロ名を使用することが可能で、マクロ名は、コマンド実行時に置換されます。" + vbCrLf + vbCrLf + _
                                       "<B>【マクロ名の使用方法】</B>" + vbCrLf + _
                                       "以下の名称がマクロ名として使用可能です。" + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$src$</font>:ソースファイル名" + vbCrLf + _
                                       "このマクロは、生成するソースファイル名で置換されます。" + vbCrLf + _
                                       "拡張子は含みません。" + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$src_pf$</font>:プラットフォームソースファイル名" + vbCrLf + _
                                       "このマクロは、生成するプラットフォームソースファイル名で置換されます。" + vbCrLf + _
                                       "拡張子は含みません。" + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$prj$</font>:プロジェクト名" + vbCrLf + _
                                       "このマクロは、プロジェクト名で置換されます。" + vbCrLf + vbCrLf + _
                                       "<B>【シェルコマンド】</B>" + vbCrLf + _
                                       "シェルコマンドを実行する場合は、第1引数に「cmd.exe」を指定してください。"
    ''' <summary>
    ''' The doubled quotes inside the literal produce literal quote marks around cmd.exe in the
    ''' displayed text.
    ''' </summary>
    Private Const HELP_EN As String = "Input command will be executed one by one.The first argument is regarded as executable file." + vbCrLf + _
                                       "Macro description is available for source file name or project name. It is replaced on executing command." + vbCrLf + vbCrLf + _
                                       "<B>[How To Use Macro Description]</B>" + vbCrLf + _
                                       "Following macro descriptions are available." + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$src$</font>:Source file name" + vbCrLf + _
                                       "This macro will be replaced by generating source file name" + vbCrLf + _
                                       "The extension is not replaced" + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$src_pf$</font>:Platform source file name" + vbCrLf + _
                                       "This macro will be replaced by generating platform source file name" + vbCrLf + _
                                       "The extension is not replaced" + vbCrLf + _
                                       "<font color='blue' size='12' style='bold'>$prj$</font>:Project name" + vbCrLf + _
                                       "This macro will be replaced by current project name" + vbCrLf + vbCrLf + _
                                       "<B>[Shell Command]</B>" + vbCrLf + _
                                       "It is necessary to specify ""cmd.exe"" for the first argument for executing shell command."

    ''' <summary>
    ''' Index 0 is Japanese and index 1 is English in both arrays. The two arrays must keep the same
    ''' order because each is indexed by the same pLang value.
    ''' </summary>
    Private m_saHelpMsg() As String = New String() {HELP_JPN, HELP_EN}
    Private m_saHelpTitle() As String = New String() {"コマンドの作成方法", "How to make command"}
    Public Shared ReadOnly Property HELP_MSG() As String
        Get
            ' If InitRes was never called, m_oRes is Nothing and this throws. A pLang outside 0 to
            ' 1 raises an index error.
            Return m_oRes.m_saHelpMsg(m_oRes.pLang)
        End Get
    End Property

    Public Shared ReadOnly Property HELP_TITLE() As String
        Get
            Return m_oRes.m_saHelpTitle(m_oRes.pLang)
        End Get
    End Property

    Public Shared Sub InitRes()
        ' A second call finds the instance already set and returns without running Init again.
        If IsNothing(m_oRes) Then
            m_oRes = New CMainCmdHelpMsgRes()
            m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' Private so that only InitRes can build the shared instance.
    ''' </summary>
    Private Sub New()

    End Sub
End Class
