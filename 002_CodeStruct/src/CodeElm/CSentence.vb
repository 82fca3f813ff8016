' Turns runs of code fragments into sentence objects and rebuilds their text. ParseOneOprt finds
' the end of one statement and MakeSentenceOrLabel separates labels from statements. MakeSentence
' splits a statement into one or more parts, and MakeSingleSentence picks a return, substitution
' or plain-unit sentence for each part. A plain sentence wraps one CUnit, and the tree passes and
' the name lookup are all forwarded to it.
Imports Util

Namespace CodeElm
    Public Class CSentence
        Inherits CLogic

        Enum ESentenceKind
            SUBSTITUTE
            FUNC_CALL
            RETURN_VAL
            OTHER
        End Enum

        Public Unit As CUnit

        Public SentenceKind As ESentenceKind = ESentenceKind.OTHER

        ''' <summary>
        ''' Returns the fragment where parsing should continue, so a caller can loop statement by
        ''' statement. A lone ";" is skipped, and when no terminator is found the root fragment is
        ''' passed over with nothing added.
        ''' </summary>
        Public Shared Function ParseOneOprt(ByVal v_oRootElm As CCodeFragment, ByVal v_lstAddList As CList) As CCodeFragment
            'default added List should be sub . or default

            If v_oRootElm.Code.Trim = ";" Then
                Return v_oRootElm.ElmNext
            End If
            Dim oElmFr As CCodeFragment = v_oRootElm
            Dim oElmTo As CCodeFragment = v_oRootElm
            While oElmTo IsNot Nothing
                If oElmTo.Mode = CCodeFragment.EMode.OTHER Then
                    ' AndAlso binds tighter than OrElse: any ";" ends the statement, but ":" does
                    ' so only directly after the first fragment, as in a label "name:".
                    If oElmTo.Code = ";" OrElse oElmTo.Code = ":" AndAlso oElmFr.ElmNext.Equals(oElmTo) Then
                        Exit While
                    End If
                End If
                oElmTo = oElmTo.ElmNext
            End While
            If oElmTo Is Nothing Then
                Return v_oRootElm.ElmNext
            End If

            Dim lstAddedList As New CList
            MakeSentenceOrLabel(oElmFr, oElmTo, lstAddedList)

            For Each oSentence As CSentence In lstAddedList
                v_lstAddList.Add(oSentence)
            Next
            Return oElmTo.ElmNext
        End Function

        Shared Sub MakeSentenceOrLabel(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment, ByVal v_lstSentenceList As CList)
            '2015/04/13 add for label support start
            If v_oElmTo.Code = ":" Then
                Dim oSentence As New CSentence
                oSentence.Unit = CUnit.MakeLabel(v_oElmFr)
                v_lstSentenceList.Add(oSentence)
            Else
                MakeSentence(v_oElmFr, v_oElmTo.ElmPre, v_lstSentenceList)
            End If
        End Sub

        Shared Sub MakeSentence(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment, ByVal v_lstSentenceList As CList)

            ' Return statements are never split into several sentences.
            If CLogicReturn.IsReturn(v_oElmFr) Then
                Dim oSentence As CSentence = MakeSingleSentence(v_oElmFr, v_oElmTo)
                v_lstSentenceList.Add(oSentence)
                Return
            End If

            ' ChkAndCutVar yields the end of the first part; reaching v_oElmTo means the statement
            ' is not split.
            Dim oElmVarEnd As CCodeFragment = CUnitVarDeclr.ChkAndCutVar(v_oElmFr, v_oElmTo)

            If oElmVarEnd.Equals(v_oElmTo) Then
                'single sentence
                Dim oSentence As CSentence = MakeSingleSentence(v_oElmFr, v_oElmTo)
                v_lstSentenceList.Add(oSentence)
                Return
            End If
            'first sentence
            Dim oSentenceFirst As CSentence = MakeSingleSentence(v_oElmFr, oElmVarEnd)
            Dim oVar As CUnitVarDeclr = Nothing

            v_lstSentenceList.Add(oSentenceFirst)
            With oSentenceFirst
                If (.HasVar) Then
                    oVar = .GetVar()
                End If
            End With


            ' Each later part starts two fragments past the previous part's end, skipping the
            ' single fragment between them. When the first part declares a variable, every later
            ' part is rewrapped in a copy of that declaration, so the shared type applies to each
            ' one. The loop stops once a part ends at v_oElmTo.
            While oElmVarEnd.HasNext
                Dim oElmNext As CCodeFragment = oElmVarEnd.ElmNext.ElmNext
                oElmVarEnd = CUnitVarDeclr.ChkAndCutVar(oElmNext, v_oElmTo)

                Dim oSentence As CSentence = MakeSingleSentence(oElmNext, oElmVarEnd)
                If oSentenceFirst.HasVar Then
                    oSentence.ChangeToVar(oVar)
                End If
                v_lstSentenceList.Add(oSentence)
                If oElmVarEnd.Equals(v_oElmTo) Then
                    Exit While
                End If
            End While

            Return
        End Sub

        Shared Function MakeSingleSentence(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment) As CSentence
            Dim oElm As CCodeFragment = v_oElmFr
            ' Leading comment fragments are skipped so the kind is judged from the first code
            ' fragment.
            While oElm IsNot Nothing
                If oElm.Mode <> CCodeFragment.EMode.COMMENT Then
                    Exit While
                End If
                oElm = oElm.ElmNext
            End While

            ' Order matters: return is checked before substitution. Anything else becomes a plain
            ' unit, tagged FUNC_CALL only when its unit is a function call.
            If CLogicReturn.IsReturn(oElm) Then
                Dim oReturn As New CLogicReturn
                oReturn.ParseIn(oElm, v_oElmTo)
                Return oReturn
            ElseIf CLogicSubs.IsSubs(oElm, v_oElmTo) Then
                Dim oSubs As New CLogicSubs
                oSubs.ParseIn(oElm, v_oElmTo)
                Return oSubs
            Else
                Dim oSentence As New CSentence
                oSentence.Unit = CUnit.MakeUnit(oElm, v_oElmTo)
                If oSentence.Unit.UnitKind = CUnit.EUnitKind.FUNC_CALL Then
                    oSentence.SentenceKind = ESentenceKind.FUNC_CALL
                End If
                Return oSentence
            End If

        End Function

        Overridable Function HasVar() As Boolean
            If Me.Unit.UnitKind = CUnit.EUnitKind.VAR_DCLR Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Callers check HasVar first, since the unit is converted to a declaration here.
        ''' </summary>
        Overridable Function GetVar() As CUnitVarDeclr
            Return Unit
        End Function

        ''' <summary>
        ''' Places this sentence's unit inside a fresh copy of v_oVar, leaving the shared
        ''' declaration itself unchanged.
        ''' </summary>
        Overridable Sub ChangeToVar(ByVal v_oVar As CUnitVarDeclr)
            Dim oVarNew As CUnitVarDeclr = v_oVar.CreateCopy
            oVarNew.SetUnit(Me.Unit)
            Me.Unit = oVarNew
        End Sub

        ''' <summary>
        ''' Labels end with ":" and other units with ";", and a unit comment follows after one
        ''' space; for example, unit "x = 1" with comment "// c" gives "x = 1; // c".
        ''' </summary>
        Overrides Function GetCode() As String
            Dim sCode As String = ""
            If Unit.UnitKind = CUnit.EUnitKind.LABEL Then
                sCode = Unit.GetCode() + ":"
            Else
                sCode = Unit.GetCode() + ";"
            End If

            If Unit.Comment.Length > 0 Then
                sCode += " " + Unit.Comment
            End If
            Return sCode
        End Function

        Public Overrides Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
            Me.Unit.SetFuncLink(v_oGrobal)
        End Sub
        Public Overrides Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)
            MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
            Me.Unit.SetParentBlock(Me, v_oParentBlock)
        End Sub

        Public Overrides Sub GetFuncCallElm(ByVal v_lstElms As CList)
            Me.Unit.GetFuncCallElm(v_lstElms)
        End Sub

        Public Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As CList)
            Me.Unit.SetClassNmToMethodCall(v_lstListOfVars)
        End Sub

        ''' <summary>
        ''' Joins fragment codes with single spaces from v_oElmFr through v_oElmTo inclusive;
        ''' v_oElmTo must lie on the ElmNext chain from v_oElmFr.
        ''' </summary>
        Public Overridable Sub ParseIn(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment)
            Dim oElm As CCodeFragment = v_oElmFr
            Dim sCode As String = ""
            While True
                If sCode.Length > 0 Then
                    sCode += " "
                End If
                sCode += oElm.Code
                If oElm.Equals(v_oElmTo) Then
                    Exit While
                End If

                oElm = oElm.ElmNext
            End While

            Me.Code = sCode

            Return
        End Sub

        Public Overrides Function GetElmByName(ByVal v_sElmName As String) As CBlockFunc
            Dim oFuncDclr As CBlockFunc = Unit.GetElmByName(v_sElmName)
            If oFuncDclr IsNot Nothing Then
                Return oFuncDclr
            End If
            Return Nothing
        End Function

        Public Sub New()
            MyBase.New()
            Me.LogicKind = ELogicKind.SENTENCE
            Me.SentenceKind = ESentenceKind.OTHER
        End Sub

    End Class
End Namespace
