' Holds one named constant (name, value, optional value type and note) and renders it as a line of
' generated code. In C that line is a #define; in Java-like mode it is a static final field. In
' both forms the note becomes a trailing comment. The shared Format functions do the rendering and
' need no instance, while GetDef passes them the instance's fields.
Namespace CodeGen.Elm

Public Class CCnst

    '--------------------------------------------------
    ' Member variable
    '--------------------------------------------------
    Private m_sNm As String = ""
    ''' <summary>
    ''' All fields start as empty strings, so an unset ValType means no cast in the C form.
    ''' </summary>
    Private m_sVal As String = ""
    Private m_sValType As String = ""
    Private m_sNote As String = ""

    '--------------------------------------------------
    ' Public method
    '--------------------------------------------------
    Public Overridable Property Nm() As String
        Get
            Return m_sNm
        End Get
        Set(ByVal Value As String)
            m_sNm = Value
        End Set
    End Property

    Public Overridable Property Val() As String
        Get
            Return m_sVal
        End Get
        Set(ByVal Value As String)
            m_sVal = Value
        End Set
    End Property
    Public Overridable Property ValType() As String
        Get
            Return m_sValType
        End Get
        Set(ByVal Value As String)
            m_sValType = Value
        End Set
    End Property

    Public Overridable Property Note() As String
        Get
            Return m_sNote
        End Get
        Set(ByVal Value As String)
            m_sNote = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the C form.
    ''' </summary>
    Public Function GetDef() As String
        Return GetDef(False)
    End Function
    Public Function GetDef(ByVal v_bIsJavaLike As Boolean) As String

        ' ValType is passed on, so the C form writes a cast when a type is set.
        Return Format(Nm, Val, ValType, Note, v_bIsJavaLike)
    End Function

    ' Is finalized by making macro or const character
    Public Function CanMakeFinal() As Boolean

        ' True for values IsNum accepts and for values wrapped in double quotes, such as "abc"
        ' with its quotes; an expression like A+1 gives False. The quote test uses And, not
        ' AndAlso, so both ends are always checked.
        If Util.CCommon.IsNum(Val) Then
            Return True
        ElseIf (Val.StartsWith("""") And Val.EndsWith("""")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same as the five-argument form with an empty value type, which means no cast.
    ''' </summary>
    Public Shared Function Format(ByVal v_sNm As String, _
                                       ByVal v_sVal As String, _
                                       ByVal v_sComment As String, _
                                       ByVal v_bIsJavaLike As Boolean) As String

        Return Format(v_sNm, v_sVal, "", v_sComment, v_bIsJavaLike)
    End Function

    Public Shared Function Format(ByVal v_sNm As String, _
                                       ByVal v_sVal As String, _
                                       ByVal v_sValType As String, _
                                       ByVal v_sComment As String, _
                                       ByVal v_bIsJavaLike As Boolean) As String
        Dim sComment As String

        sComment = CComFmt.Com2.ToCommentWithBlank(v_sComment)

        ' The Java-like form picks int when IsNum accepts the value and String otherwise, and
        ' writes the value as given, so a string value must carry its own quotes. In C, name MAX
        ' with value 10 and type UINT gives "#define MAX (UINT)10" followed by the comment.
        If v_bIsJavaLike Then
            If Util.CCommon.IsNum(v_sVal) Then
                Return "static final int " & v_sNm & " = " & v_sVal & ";" & sComment
            Else
                Return "static final String " & v_sNm & " = " & v_sVal & ";" & sComment
            End If

        Else
            If v_sValType.Length > 0 Then
                Return "#define " & v_sNm & " (" & v_sValType & ")" & v_sVal & sComment
            Else
                Return "#define " & v_sNm & " " & v_sVal & sComment
            End If
        End If
    End Function


    Public Sub New()

    End Sub

    Public Sub New(v_sNm As String, v_sVal As String, v_sComment As String)
        m_sNm = v_sNm
        m_sVal = v_sVal
        m_sNote = v_sComment

    End Sub

    Public Sub New(v_sNm As String, v_sVal As String, v_sValType As String, v_sComment As String)
        m_sNm = v_sNm
        m_sVal = v_sVal
        m_sValType = v_sValType
        m_sNote = v_sComment

    End Sub

End Class

End Namespace
