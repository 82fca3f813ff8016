' Holds two declaration-side unit kinds. CUnitAryVal collects the values of an initialiser list
' and prints them back joined by commas inside braces. CUnitVarDeclr splits a run of fragments
' into a type text and a variable name, and prints them as type, pointer marks and name. Its
' shared helpers work on a fragment range: IsDclr and GetOneWord decide whether the range reads as
' "type name", GetTypeCode joins the type fragments, and ChkAndCutVar trims the range at the first
' comma. ParseIn fills a declaration from a range already accepted.
Namespace CodeElm
Public Class CUnitAryVal
    Inherits CUnit

    ''' <summary>
    ''' Values in source order; empty CUnit instances mark missing entries between commas.
    ''' </summary>
    Public ValList As Util.CList = New Util.CList

    Public Overrides Function GetCode() As String
        Dim sCode As String = ""

        For Each oVal As CUnit In Me.ValList
            If sCode.Length > 0 Then
                sCode += ", "
                ' A nested array value is put on a new line after its comma.
                If oVal.UnitKind = CUnit.EUnitKind.ARRAY_VAL Then
                    sCode += vbNewLine
                End If

            End If
            sCode += oVal.GetCode()
        Next

        ' Braces are added only for two or more values, so a single value prints bare, and an
        ' empty list prints "".
        If Me.ValList.Count > 1 Then
            sCode = "{" + sCode + "}"
        End If

        Return sCode
    End Function

    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment
        If v_oRootElm.IsCommaNode Then
            Return Me.ParseByCommaNode(v_oRootElm)
        Else
            Return Me.ParseByNode(v_oRootElm)
        End If
    End Function

    ''' <summary>
    ''' Walks the sibling fragments from the start. A comma at the start, right after another comma,
    ''' or at the end adds an empty placeholder, so ",a,,b," yields empty, a, empty, b, empty.
    ''' Returns Nothing because every sibling is consumed.
    ''' </summary>
    Public Function ParseByNode(v_oStartFrag As CCodeFragment) As CCodeFragment
        Dim oFrag As CCodeFragment = v_oStartFrag
        Dim oLastFrag As CCodeFragment = Nothing
        While oFrag IsNot Nothing
            If oFrag.Code = "," Then
                If oLastFrag IsNot Nothing Then
                    If oLastFrag.Code = "," Then
                        Dim oLastUnit As CUnit = New CUnit
                        Me.ValList.Add(oLastUnit, Nothing)
                    End If
                Else
                    Dim oLastUnit As CUnit = New CUnit
                    Me.ValList.Add(oLastUnit, Nothing)
                End If

            Else
                Dim oUnit As CUnit = CUnit.MakeUnit(oFrag, oFrag)
                Me.ValList.Add(oUnit, Nothing)
            End If
            oLastFrag = oFrag
            oFrag = oFrag.ElmNext
        End While

        If oLastFrag.Code = "," Then
            Dim oLastUnit As CUnit = New CUnit
            Me.ValList.Add(oLastUnit, Nothing)
        End If

        Return Nothing

    End Function

    Public Function ParseByCommaNode(v_oCommaFrag As CCodeFragment) As CCodeFragment
        Dim oUnit As CUnit = New CUnit

        ' A comma node becomes one value whose code is the node's own text; parsing resumes at the
        ' next sibling.
        oUnit.Code = oUnit.GetCodeByFragment(v_oCommaFrag, v_oCommaFrag)
        Me.ValList.Add(oUnit, Nothing)

        Return v_oCommaFrag.ElmNext
    End Function
End Class
Public Class CUnitVarDeclr
    Inherits CUnit


    Public VarType As String = ""
    Public VarNm As String = ""

    Public VarElm As CUnit
    Public IsFuncArg As Boolean = False

    Public Overrides Function GetCode() As String
        Dim sNm As String = Me.VarNm
        If Me.VarElm IsNot Nothing Then
            sNm = Me.VarElm.GetCode()
        End If

        ' Pointer text sits directly against the name, such as "int *p", and the name comes from
        ' VarElm when one was built.
        If Me.Pointer.Length > 0 Then
            Return Me.VarType + " " + Me.Pointer + sNm
        Else
            Return Me.VarType + " " + sNm
        End If
    End Function

    ''' <summary>
    ''' Accepts a range only if it starts with a name that is not a listed keyword, spans more than
    ''' one fragment, and ends in a name or a fragment with children. GetOneWord must also find a
    ''' second word, so "a.b" is rejected while "unsigned int x" is accepted.
    ''' </summary>
    Public Shared Function IsDclr(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As Boolean
        If Char.IsLetter(v_oElmFr.Code(0)) = False AndAlso v_oElmFr.Code(0) <> "_" Then Return False
        If pChkKeyWord(v_oElmFr) Then Return False
        If v_oElmFr.Equals(v_oElmTo) Then Return False

        If Char.IsLetter(v_oElmTo.Code(0)) = False AndAlso v_oElmTo.Code(0) <> "_" Then
            If v_oElmTo.HasChild = False Then
                Return False
            End If
        End If

        If CUnitVarDeclr.GetOneWord(v_oElmFr, v_oElmTo) Is Nothing Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns the first fragment that starts a second word or is not a name character; it returns
    ''' Nothing if v_oElmTo is reached first. "." and "&lt;...&gt;" keep a qualified or template
    ''' name as one word, so for "vector &lt; int &gt; v" it returns "v".
    ''' </summary>
    Public Shared Function GetOneWord(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As CCodeFragment
        Dim sChar As Char

        Dim oEndElm As CCodeFragment = v_oElmTo.ElmNext
        Dim bNm As Boolean = False
        Dim bTemplate As Boolean = False

        Dim oElm As CCodeFragment = v_oElmFr
        While oElm IsNot Nothing
            sChar = oElm.Code(0)
            If Char.IsLetterOrDigit(sChar) Or sChar = "_" Then
                If bNm Then
                    Return oElm
                End If
                bNm = True
            ElseIf sChar = "." Then
                bNm = False
            ElseIf sChar = "<" Then
                bNm = False
                bTemplate = True
            ElseIf bTemplate And sChar = ">" Then
                bTemplate = False
                bNm = True
            Else
                Return oElm
            End If

            If oElm.Equals(v_oElmTo) Then Return Nothing
            oElm = oElm.ElmNext
        End While

        Return Nothing

    End Function

    Public Overrides Sub ParseIn(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment)
        ' The last fragment is taken as the name and everything before it as the type; a
        ' one-fragment range uses that fragment for both.
        Me.VarNm = v_oElmTo.Code

        If v_oElmTo.Pointer.Length > 0 Then
            Me.Pointer = v_oElmTo.Pointer
        End If

        If v_oElmTo.HasChild Then
            Me.VarElm = CUnit.MakeUnit(v_oElmTo, v_oElmTo)
        End If

        If v_oElmTo.Equals(v_oElmFr) Then
            Me.VarType = CUnitVarDeclr.GetTypeCode(v_oElmFr, v_oElmTo)
            Return
        End If

        Me.VarType = CUnitVarDeclr.GetTypeCode(v_oElmFr, v_oElmTo.ElmPre)

    End Sub


    ''' <summary>
    ''' Joins fragments with spaces, except before "*", "&lt;" or "&gt;" and right after "&lt;", so
    ''' "map","&lt;","int","&gt;" gives "map&lt;int&gt;". Child text is appended without blanks. The
    ''' loop relies on reaching v_oElmTo.
    ''' </summary>
    Public Shared Function GetTypeCode(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As String
        Dim oElm As CCodeFragment = v_oElmFr
        Dim sCode As String = ""
        Dim sLastCode As String = ""

        While True
            Dim sNowCode As String = oElm.Code
            If sCode.Length > 0 Then
                Select Case sNowCode
                    Case "*", "<", ">"

                    Case Else

                        If sLastCode <> "<" Then
                            sCode += " "
                        End If
                End Select

            End If
            sCode += sNowCode

            If oElm.HasChild() Then
                sCode += oElm.ElmChild.GetCodeToEndWithoutBlankWithChild()
            End If

            If oElm.Equals(v_oElmTo) Then
                Exit While
            End If

            sLastCode = sNowCode
            oElm = oElm.ElmNext
        End While

        Return sCode
    End Function

    ''' <summary>
    ''' Copies name, type, code and pointer only; VarElm and IsFuncArg keep their defaults in the
    ''' copy.
    ''' </summary>
    Public Function CreateCopy() As CUnitVarDeclr
        Dim oNewUnitDclr As New CUnitVarDeclr

        oNewUnitDclr.VarNm = Me.VarNm
        oNewUnitDclr.VarType = Me.VarType
        oNewUnitDclr.Code = Me.Code
        oNewUnitDclr.Pointer = Me.Pointer

        Return oNewUnitDclr
    End Function

    Public Sub SetUnit(v_oUnit As CUnit)
        Me.VarNm = v_oUnit.Code

        ' A unit of kind NORM is only text, so it is written through VarNm.
        If v_oUnit.UnitKind <> EUnitKind.NORM Then
            Me.VarElm = v_oUnit
        End If

        If v_oUnit.Pointer.Length > 0 Then
            Me.Pointer = v_oUnit.Pointer
        End If
    End Sub

    ''' <summary>
    ''' Returns v_oElmTo, or the fragment just before the first comma found earlier, so "a , b" ends
    ''' the declaration range at "a".
    ''' </summary>
    Public Shared Function ChkAndCutVar(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As CCodeFragment
        Dim oReturnElm As CCodeFragment = v_oElmTo

        Dim oElm As CCodeFragment = v_oElmFr
        While oElm IsNot Nothing
            If oElm.Equals(v_oElmTo) Then
                oReturnElm = oElm
                Exit While
            End If
            If oElm.Code = "," Then
                oReturnElm = oElm.ElmPre
                Exit While
            End If
            oElm = oElm.ElmNext
        End While

        Return oReturnElm
    End Function

    Public Sub New()
        Me.UnitKind = CUnit.EUnitKind.VAR_DCLR
    End Sub
    ''' <summary>
    ''' True for the listed statement keywords, compared after trimming, so a statement such as
    ''' "return x" is never read as a declaration.
    ''' </summary>
    Private Shared Function pChkKeyWord(v_oElm As CCodeFragment) As Boolean

        Select Case v_oElm.Code.Trim()
            Case "return", "break", "continue", "delete", "exit"
            Case Else
                Return False

        End Select

        Return True
    End Function
End Class

End Namespace
