''' <summary>
''' Classifies characters as word characters (letters, digits, underscore) or symbols (any other
''' non-whitespace) and extracts the run of one class around a text index. Both extractors scan
''' outward from the index and report the run's start and length through ByRef arguments as well as
''' returning it.
''' </summary>
Public Class ClsCodeStr

#Region "str判定関数"
    Public Shared Function IsWordChar(ByVal cChk As Char) As Boolean
        If Char.IsLetterOrDigit(cChk) Then
            Return True
        ElseIf cChk = "_" Then
            Return True
        End If

        Return False
    End Function

    Public Shared Function IsSymbolChar(ByVal cChk As Char) As Boolean
        If IsWordChar(cChk) Then Return False
        If Char.IsWhiteSpace(cChk) Then Return False

        Return True
    End Function
#End Region

#Region "str取得関数"

    ''' <summary>
    ''' The character at v_iCurIdx joins the run without being tested, so callers pass an index
    ''' already on a word character. For "foo.bar_1 x" at index 5, the left scan stops at the dot
    ''' and the right scan at the space, giving "bar_1" with r_iFr 4 and r_iLen 5.
    ''' </summary>
    Public Shared Function GetWordCode(ByVal v_sText As String, ByVal v_iCurIdx As Integer, ByRef r_iFr As Integer, ByRef r_iLen As Integer) As String
        Dim l_iFr As Integer = v_iCurIdx
        While l_iFr > 0
            l_iFr -= 1
            If Not IsWordChar(v_sText.Chars(l_iFr)) Then
                l_iFr += 1
                Exit While
            End If
        End While

        Dim l_iTo As Integer = v_iCurIdx
        While l_iTo < v_sText.Length - 1
            l_iTo += 1
            If Not IsWordChar(v_sText.Chars(l_iTo)) Then
                l_iTo -= 1
                Exit While
            End If
        End While

        r_iFr = l_iFr
        r_iLen = l_iTo - l_iFr + 1

        Return v_sText.Substring(r_iFr, r_iLen)
    End Function

    ''' <summary>
    ''' Same outward scan as GetWordCode but over symbol characters, so "a+=b" at index 1 yields
    ''' "+=".
    ''' </summary>
    Public Shared Function GetSymbolCode(ByVal v_sText As String, ByVal v_iCurIdx As Integer, ByRef r_iFr As Integer, ByRef r_iLen As Integer) As String
        Dim l_iFr As Integer = v_iCurIdx
        While l_iFr > 0
            l_iFr -= 1
            If Not IsSymbolChar(v_sText.Chars(l_iFr)) Then
                l_iFr += 1
                Exit While
            End If
        End While

        Dim l_iTo As Integer = v_iCurIdx
        While l_iTo < v_sText.Length - 1
            l_iTo += 1
            If Not IsSymbolChar(v_sText(l_iTo)) Then
                l_iTo -= 1
                Exit While
            End If
        End While

        r_iFr = l_iFr
        r_iLen = l_iTo - l_iFr + 1
        Return v_sText.Substring(r_iFr, r_iLen)
    End Function

#End Region

End Class
