' Function member: DeclareCode holds the signature and InnerCode the body text. MakeCode writes
' them as a braced block with the body indented four spaces.
Namespace SimpleCode
Public Class CFunc
    Inherits CMember

    Public Sub New()
        m_eKind = CMember.EMemberKind.FUNC_MEMBER
    End Sub

    Private m_sInnerCode As String
    Public Property InnerCode() As String
        Get
            Return m_sInnerCode
        End Get
        Set(ByVal value As String)
            m_sInnerCode = value
        End Set
    End Property

    Private m_oRepStack As CRepStack
    Public Property RepStack() As CRepStack
        Get
            Return m_oRepStack
        End Get

        Set(ByVal value As CRepStack)
            m_oRepStack = value
        End Set
    End Property

    '宣言部の設定
    Public Sub SetDeclare(ByVal v_sNm As String, _
                              ByVal v_sArg As String, _
                              ByVal v_sPreAttr As String, _
                              ByVal v_sPostAttr As String)

        'メソッド
        DeclareCode = v_sNm & "(" & v_sArg & ")"

        'Pre Attr
        If v_sPreAttr.Length > 0 Then
            DeclareCode = v_sPreAttr & " " & DeclareCode
        End If

        If v_sPostAttr.Length > 0 Then
            DeclareCode = DeclareCode & " " & v_sPostAttr
        End If
    End Sub

    'コードの生成
    Public Overrides Function MakeCode() As String
        Dim sb As New Util.CStrBuff

        sb.AppendLine(DeclareCode)
        sb.AppendLine("{")
        sb.AppendLine(Util.CSrchRep.AddIndent(InnerCode, "    "))
        sb.AppendLine("}")

        Return sb.ToString()
    End Function

End Class
End Namespace
