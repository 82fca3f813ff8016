' Turns a run of sibling code fragments into an expression: a chain of elements, each holding one
' operand with an optional leading operator, cast text and "!" flag. MakeLogic is the entry point.
' It uses IsCalc to decide whether the range alternates operands and operators; if it does not, it
' hands the range to CUnit.MakeUnit. CUnitCalcExp holds only the first element and reaches the
' rest through UnitNext. GetCode, SetParentBlock, SetFuncLink and GetFuncCallElm each walk that
' chain in order and forward to every element, and each element forwards to its own Val unit.
Namespace CodeElm
Public Class CUnitCalcExp
    Inherits CUnit

    ''' <summary>
    ''' Head of the doubly linked element chain; Nothing when MakeLogic found no element to build,
    ''' in which case every walk below does nothing.
    ''' </summary>
    Public StartElm As CUnitCalcElm

    Public Overrides Sub GetFuncCallElm(v_lstElms As Util.CList)
        Dim oElm As CUnitCalcElm = Me.StartElm
        While oElm IsNot Nothing

            oElm.GetFuncCallElm(v_lstElms)

            oElm = oElm.UnitNext
        End While
    End Sub

    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)


        Dim oElm As CUnitCalcElm = Me.StartElm
        While oElm IsNot Nothing
            oElm.SetFuncLink(v_oGrobal)
            oElm = oElm.UnitNext
        End While
    End Sub

    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

        Dim oCalcElm As CUnitCalcElm = Me.StartElm

        While oCalcElm IsNot Nothing
            ' Each element gets this expression as its parent element but keeps the outer block,
            ' so the expression adds no block level.
            oCalcElm.SetParentBlock(Me, v_oParentBlock)

            oCalcElm = oCalcElm.UnitNext
        End While

    End Sub

    Public Overrides Function GetCode() As String
        Dim oCalcElm As CUnitCalcElm = Me.StartElm
        Dim sCode As String = ""
        While oCalcElm IsNot Nothing

            Dim s As String = oCalcElm.GetCode()
            ' Elements are joined by single spaces; any operator text is already inside each
            ' element's code, so "a", "+ b" gives "a + b".
            If sCode.Length > 0 Then sCode += " "
            sCode += s

            oCalcElm = oCalcElm.UnitNext
        End While

        Return sCode
    End Function

    ''' <summary>
    ''' Checks that fragments alternate operand and operator from v_ElmFr through v_ElmTo.
    ''' bCandidator is True where an operand is expected, and only the unary "-", "~" or "!" may
    ''' stand there. For "a + - b" this gives True, for "a + * b" False at "*", for "a b" False at
    ''' "b", and a range ending on an operator gives False.
    ''' </summary>
    Public Shared Function IsCalc(v_ElmFr As CCodeFragment, v_ElmTo As CCodeFragment) As Boolean
        Dim bCandidator As Boolean = True

        Dim oElm As CCodeFragment = v_ElmFr
        While oElm IsNot Nothing
            If CUnitCalcExp.IsOperator(oElm) Then
                If bCandidator Then
                    Select Case oElm.Code
                        Case "-", "~", "!"

                        Case Else
                            Return False
                    End Select
                End If
                bCandidator = True

            Else

                If bCandidator = False Then
                    Return False
                End If
                bCandidator = False

            End If

            ' Stops on v_ElmTo so oElm is left on the last fragment for the trailing-operator
            ' test; if v_ElmTo is never met, oElm ends as Nothing.
            If oElm.Equals(v_ElmTo) Then Exit While
            oElm = oElm.ElmNext
        End While

        If CUnitCalcExp.IsOperator(oElm) Then Return False

        Return True
    End Function

    Public Shared Function MakeLogic(v_ElmFr As CCodeFragment, v_ElmTo As CCodeFragment) As CUnit
        Return MakeLogic(v_ElmFr, v_ElmTo, False)
    End Function

    Public Shared Function MakeLogic(v_ElmFr As CCodeFragment, v_ElmTo As CCodeFragment, v_bNoDclr As Boolean) As CUnit
        ' For a single fragment, a plain token or comma node becomes a simple unit, and an empty
        ' "(" yields Nothing.
        If (v_ElmFr.Equals(v_ElmTo)) Then

            If v_ElmFr.Code <> "(" Or v_ElmFr.IsCommaNode Then
                Return CUnit.MakeUnit(v_ElmFr, v_ElmFr)
            Else
                If v_ElmFr.HasChild() = False Then
                    Return Nothing
                End If
            End If
        End If

        ' Covers a "(" with children followed directly by a second "(" that is a comma node or
        ' empty, which is handed whole to MakeUnit.
        If (v_ElmFr.Code = "(" And v_ElmFr.HasChild() And v_ElmTo.Code = "(" And v_ElmTo.Equals(v_ElmFr.ElmNext)) AndAlso (v_ElmTo.IsCommaNode Or v_ElmTo.HasChild() = False) Then
            Return CUnit.MakeUnit(v_ElmFr, v_ElmTo)
        End If

        If Not CUnitCalcExp.IsCalc(v_ElmFr, v_ElmTo) Then

            ' A lone "-" followed by one operand, such as "- x", is merged into one negative
            ' fragment, and that fragment becomes both ends of the range.
            If v_ElmFr.Code = "-" And v_ElmTo.Equals(v_ElmFr.ElmNext) Then

                v_ElmFr = v_ElmFr.MergeNextAsMinus()
                v_ElmTo = v_ElmFr

            End If
            ' Non-expressions that are not casts leave here; casts fall through to the loop so the
            ' cast text can be split off the operand.
            If CUnit.ChkCast(v_ElmFr) = False Then
                Return CUnit.MakeUnit(v_ElmFr, v_ElmTo, False, v_bNoDclr)
            End If
        End If


        Dim oElm As CCodeFragment = v_ElmFr

        Dim oStartElm As CUnitCalcElm = Nothing
        Dim oLastUnitCalc As CUnitCalcElm = Nothing
        While oElm IsNot Nothing
            ' The loop ends once it passes v_ElmTo; it stops on the fragment after it, not on
            ' v_ElmTo itself.
            If oElm.Equals(v_ElmTo.ElmNext) Then Exit While
            Dim sOperator As String = ""
            Dim sCast As String = ""
            Dim bReverse As Boolean = False

            If oElm.Code = "!" Then
                bReverse = True
                oElm = oElm.ElmNext
            End If

            Dim oUnitCalcElm As CUnitCalcElm
            If CUnitCalcExp.IsOperator(oElm) Then
                Dim oNextElm As CCodeFragment = oElm.ElmNext
                ' A "-" at the very start is merged into the following operand. A later "-" stays
                ' as the current fragment and becomes its own element with no PreOperator, so "a -
                ' b" gives three elements.
                If oElm.Code = "-" Then
                    If oLastUnitCalc Is Nothing Then
                        oElm = oElm.MergeNextAsMinus()
                    End If
                Else
                    ' Any other operator is stored as the next element's PreOperator, and the scan
                    ' moves on to the operand; a "!" right after it sets the negation flag.
                    sOperator = oElm.Code
                    oElm = oNextElm
                    If oElm.Code = "!" Then
                        bReverse = True
                        oElm = oElm.ElmNext
                    End If


                    If oNextElm.Code = "-" Then
                        oElm = oElm.MergeNextAsMinus()
                    End If
                End If

            Else
                ' The cast text is kept apart and oElm moves to the fragment that MakeCastVar
                ' returns, which becomes the operand.
                If CUnit.ChkCast(oElm) Then
                    sCast = CUnit.MakeCastCode(oElm)
                    oElm = CUnit.MakeCastVar(oElm)
                End If

            End If

            ' Checked again because skipping "!", an operator or a cast can step past the end of
            ' the range.
            If oElm.Equals(v_ElmTo.ElmNext) Then Exit While

            oUnitCalcElm = New CUnitCalcElm(oElm, sOperator, sCast)
            If oLastUnitCalc IsNot Nothing Then
                oLastUnitCalc.UnitNext = oUnitCalcElm
                oUnitCalcElm.UnitPre = oLastUnitCalc
            End If
            If bReverse Then
                oUnitCalcElm.IsNotUnit = True
            End If
            If oStartElm Is Nothing Then
                oStartElm = oUnitCalcElm
            End If

            oLastUnitCalc = oUnitCalcElm
            oElm = oElm.ElmNext
        End While

        ' Only the head is stored; the chain itself holds the rest.
        Return New CUnitCalcExp() With {.StartElm = oStartElm}
    End Function

    ''' <summary>
    ''' Any fragment not excluded here counts as an operator: quart-mode fragments, tokens starting
    ''' with a letter, digit, "{", "(", "[", "_", or a quote, and "++"/"--" are not operators.
    ''' Because only the first character is tested, "+=" counts as an operator.
    ''' </summary>
    Public Shared Function IsOperator(v_oTarget As CCodeFragment) As Boolean
        If v_oTarget.Mode = CCodeFragment.EMode.QUART Then
            Return False
        End If

        Dim c As Char = v_oTarget.Code(0)

        If Char.IsLetterOrDigit(c) Then Return False
        If "{([_""'".IndexOf(c) >= 0 Then Return False
        If CUnitCalcExp.IsIncrementalOperator(v_oTarget) Then Return False

        Return True
    End Function

    Public Shared Function IsIncrementalOperator(v_oTarget As CCodeFragment) As Boolean
        ' Trimmed length must be exactly 2, and both characters must be the same "+" or "-", so
        ' "++" and "--" pass while "+=" and "+" do not.
        If v_oTarget.Code.Trim().Length() <> 2 Then Return False

        With v_oTarget.Code
            If .Chars(0) <> .Chars(1) Then Return False
        End With


        Select Case v_oTarget.Code(0)
            Case "+", "-"

            Case Else
                Return False
        End Select


        Return True
    End Function

    Public Sub New()
        Me.UnitKind = EUnitKind.CALC_EXP
    End Sub

End Class
''' <summary>
''' One link of an expression chain: Val is the operand unit, and PreOperator, IsNotUnit and
''' CastCode decorate it when code is rebuilt.
''' </summary>
Public Class CUnitCalcElm
    Inherits CUnit

    Public PreOperator As String = ""
    Public IsNotUnit As Boolean = False

    Public UnitPre As CUnitCalcElm
    Public UnitNext As CUnitCalcElm

    Public Val As CUnit

    Public Overrides Sub GetFuncCallElm(v_lstElms As Util.CList)
        Me.Val.GetFuncCallElm(v_lstElms)
    End Sub

    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)

        Me.Val.SetFuncLink(v_oGrobal)

    End Sub


    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

        Me.Val.SetParentBlock(Me, v_oParentBlock)
    End Sub

    Public Overrides Function GetCode() As String
        Dim sCode As String = Me.Val.GetCode()
        ' Operand text that pHasBlank flags is wrapped in parentheses first. The result then goes
        ' through GetDecorateCode, then gets "!", then the operator, so operator "&&", negation
        ' and Val "a | b" become "&& !(a | b)" before decoration is counted.
        If pHasBlank(sCode) Then
            sCode = "(" + sCode + ")"
        End If

        sCode = GetDecorateCode(sCode)

        If IsNotUnit Then
            sCode = "!" + sCode
        End If

        If Me.PreOperator.Length > 0 Then
            sCode = Me.PreOperator + " " + sCode
        End If

        Return sCode
    End Function


    Public Sub New(v_oCur As CCodeFragment, v_sOperator As String, v_sCastCode As String)

        Me.UnitKind = CUnit.EUnitKind.CALC_ELM
        If v_oCur.IsSpecialName Then
            Me.Val = CUnit.MakeUnit(v_oCur, v_oCur)
        Else
            If v_oCur.IsCommaNode Then
                Me.Val = CUnit.MakeUnit(v_oCur, v_oCur)
            Else
                ' A parenthesised operand is parsed again from its first child to GetNextEnd, and
                ' the parenthesis fragment's decoration is copied onto this element.
                If v_oCur.Code = "(" Then
                    Dim oChild As CCodeFragment = v_oCur.ElmChild
                    Me.Val = CUnitCalcExp.MakeLogic(oChild, oChild.GetNextEnd())
                    Me.SetDecorateInfo(v_oCur)
                Else
                    Me.Val = CUnit.MakeUnit(v_oCur, v_oCur)
                End If
            End If
        End If

        If v_sCastCode.Length > 0 Then
            Me.CastCode = v_sCastCode
        End If

        If v_sOperator.Length > 0 Then
            Me.PreOperator = v_sOperator
        End If

    End Sub

End Class

End Namespace
