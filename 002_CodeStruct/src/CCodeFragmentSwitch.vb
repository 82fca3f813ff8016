' Represents a preprocessor conditional block as a SWITCH-mode fragment that keeps an ordered list
' of branches. Each CSub pairs a branch's fragment chain with its directive text. It parses that
' text into a chain of CCond conditions: the name of #ifdef or #ifndef, or the defined(...) terms
' of #if and #elif linked by && and ||. AddToSwitchingList appends branches in directive order,
' and GetSwitchingConts returns a branch body by index.
Imports Util

Public Class CCodeFragmentSwitch
    Inherits CCodeFragment
    Public Class CSub
        Public CondCode As String = ""
        Public Fragment As CCodeFragment
        Public CondElm As CCond

        ''' <summary>
        ''' Drops references only; the branch fragment chain is not deleted here.
        ''' </summary>
        Public Sub Delete()
            Me.Fragment = Nothing
            CondElm = Nothing
        End Sub

        Public Sub New(
            ByVal v_sCond As String,
            ByVal v_oFrag As CCodeFragment)

            Me.Fragment = v_oFrag
            Me.pAnalyze(v_sCond)
        End Sub
        ''' <summary>
        ''' The trimmed directive must be non-empty, since its first character is read. "ifdef" and
        ''' "ifndef" are tested before "if" because they share that prefix. For example, "#ifndef
        ''' FOO" gives Target "FOO", Kind KIND_NOT and CondCode "FOO". else, endif and unknown
        ''' directives leave CondCode "".
        ''' </summary>
        Private Sub pAnalyze(ByVal v_sCond As String)
            Dim sTmp As String
            Dim bIfStmt As Boolean

            Me.CondElm = New CCond()
            sTmp = v_sCond.Trim
            If (CStr(sTmp(0)) = "#") Then
                sTmp = sTmp.Substring(1)
            End If
            bIfStmt = False
            If (sTmp.StartsWith("ifdef")) Then
                Me.CondElm = New CCond()
                Me.CondElm.Target = sTmp.Substring(5).Trim
                Me.CondElm.Kind = CCond.EKind.KIND_NONE
                sTmp = sTmp.Substring(5).Trim
            ElseIf (sTmp.StartsWith("ifndef")) Then
                Me.CondElm = New CCond()
                Me.CondElm.Target = sTmp.Substring(6).Trim
                Me.CondElm.Kind = CCond.EKind.KIND_NOT
                sTmp = sTmp.Substring(6).Trim
            ElseIf (sTmp.StartsWith("else")) Then
                sTmp = ""
            ElseIf (sTmp.StartsWith("endif")) Then
                sTmp = ""
            ElseIf (sTmp.StartsWith("if")) Then
                bIfStmt = True
                sTmp = sTmp.Substring(2).Trim
            ElseIf (sTmp.StartsWith("elif")) Then
                sTmp = sTmp.Substring(4).Trim
                bIfStmt = True
            Else
                sTmp = ""
            End If
            Me.CondCode = sTmp
            ' Each "defined" fragment with children becomes one condition. The first reuses
            ' CondElm, and later ones are linked through OtherCond, with the operator just before
            ' them setting the previous condition's Kind.
            If (bIfStmt) Then
                Dim oFragCond As CCodeFragment
                oFragCond = CMakeFragment.MakeFragment(sTmp)
                Dim oElmAnd As CCond = Nothing
                Dim oCur As CCond = Nothing
                Dim bChkDefined As Boolean = False

                Do While (oFragCond IsNot Nothing)
                    If (oFragCond.HasChild AndAlso (oFragCond.Code = "defined")) Then ' "defined"
                        bChkDefined = True
                        If (oElmAnd Is Nothing) Then
                            oCur = Me.CondElm
                            oCur.Kind = CCond.EKind.KIND_NONE
                        Else
                            oCur = New CCond
                            If (oFragCond.ElmPre.Code = "&&") Then
                                oElmAnd.Kind = CCond.EKind.KIND_AND
                            ElseIf (oFragCond.ElmPre.Code = "||") Then
                                oElmAnd.Kind = CCond.EKind.KIND_OR
                            Else
                                oElmAnd.Kind = CCond.EKind.KIND_NONE
                            End If
                            oElmAnd.OtherCond = oCur
                        End If
                        ' Assuming "defined(A) && defined(B)" tokenizes as "defined" with child
                        ' "(" holding "A", this gives A with Kind KIND_AND, then B, which keeps
                        ' the default KIND_AND. CondCode ends as the last name, "B".
                        If (oFragCond.ElmChild.Code = "(") Then
                            If (oFragCond.ElmChild.HasChild) Then
                                oCur.Target = oFragCond.ElmChild.ElmChild.Code
                            Else
                                oCur.Target = ""
                            End If
                        Else
                            oCur.Target = oFragCond.ElmChild.Code
                        End If
                        Me.CondCode = oCur.Target
                        oElmAnd = oCur
                    End If
                    oFragCond = oFragCond.ElmNext
                Loop
                ' Without any defined term, the whole expression becomes one condition, e.g. "#if
                ' X > 1" gives Target "X > 1".
                If (bChkDefined = False) Then
                    Me.CondElm = New CCond()
                    Me.CondElm.Target = sTmp
                    Me.CondElm.Kind = CCond.EKind.KIND_NONE
                End If
            End If
        End Sub

        Private Sub pAnalyze2(ByVal v_lstSwitchingList As CList)
            Dim oCur As CCond
            Dim oOld As CCond
            Dim eKind As CCond.EKind
            Dim sTmp As String
            Dim sCode As String
            Dim sTarget As String

            Me.CondElm = New CCond()
            sTarget = Me.CondCode.Trim
            If (CStr(sTarget(0)) = "#") Then
                sTarget = sTarget.Substring(1)
            End If

            oOld = Nothing
            eKind = CCond.EKind.KIND_AND
            sTmp = Me.pGetNextTarget(sTarget, eKind)
            Do While sTmp.Length < sTarget.Length
                sTarget = sTarget.Substring(sTmp.Length)
                sCode = Me.pCutOffTarget(sTmp)
                If (oOld Is Nothing) Then
                    oCur = Me.CondElm
                Else
                    oCur = New CCond()
                    oOld.OtherCond = oCur
                End If
                oCur.Target = sCode
                oCur.Kind = eKind
                v_lstSwitchingList.Add(True, sCode)
                oOld = oCur
                sTmp = Me.pGetNextTarget(sTarget, eKind)
            Loop
        End Sub

        ''' <summary>
        ''' Returns the trimmed text before whichever of &amp;&amp; or || occurs first and reports
        ''' its kind. The character just before the operator is cut along with it, e.g. "a
        ''' &amp;&amp; b" gives "a" with KIND_AND. When no operator lies past position 1, the whole
        ''' text is returned with KIND_NONE.
        ''' </summary>
        Private Function pGetNextTarget(
            ByVal v_sCond As String,
            ByRef r_eKind As CCond.EKind) As String

            Dim sReturn As String

            Dim iAndIdx As Integer
            Dim iOrIdx As Integer
            Dim iIdx As Integer

            iAndIdx = v_sCond.IndexOf("&&")
            iOrIdx = v_sCond.IndexOf("||")
            iIdx = -1
            If (iAndIdx < iOrIdx) Then
                If (iAndIdx > 0) Then
                    iIdx = iAndIdx - 1
                    r_eKind = CCond.EKind.KIND_AND
                Else
                    iIdx = iOrIdx - 1
                    r_eKind = CCond.EKind.KIND_OR
                End If
            ElseIf (iOrIdx > 0) Then
                iIdx = iOrIdx - 1
                r_eKind = CCond.EKind.KIND_OR
            Else
                iIdx = iAndIdx - 1
                r_eKind = CCond.EKind.KIND_AND
            End If
            If (iIdx > 0) Then
                sReturn = v_sCond.Substring(0, iIdx).Trim
            Else
                r_eKind = CCond.EKind.KIND_NONE
                sReturn = v_sCond
            End If
            Return sReturn
        End Function

        Private Function pCutOffTarget(
                ByVal v_sCond As String) As String
            Dim iIdx As Integer
            Dim sReturn As String
            Dim iBarPos As Integer

            sReturn = v_sCond
            iBarPos = sReturn.IndexOf("(")
            If (iBarPos > 0) Then
                sReturn = sReturn.Substring(iBarPos)
                iBarPos = sReturn.IndexOf(")")
                sReturn = sReturn.Substring(0, iBarPos)
            Else

                For iIdx = sReturn.Length - 1 To 0
                    If (Not Char.IsWhiteSpace(sReturn(iIdx))) Then
                        iBarPos = iIdx
                        Exit For
                    End If
                Next
                sReturn = sReturn.Substring(iBarPos)
                sReturn = sReturn.Trim
            End If
            Return sReturn
        End Function
    End Class
    ''' <summary>
    ''' One condition in a chain. Kind says whether the term is negated or how it combines with
    ''' OtherCond; it defaults to KIND_AND.
    ''' </summary>
    Public Class CCond
        Public Enum EKind
            KIND_AND
            KIND_OR
            KIND_NOT
            KIND_NONE
        End Enum

        Public Target As String = ""
        Public Kind As EKind = EKind.KIND_AND
        Public OtherCond As CCond

    End Class
    ''' <summary>
    ''' CSub branches in the order they were added.
    ''' </summary>
    Public SwitchingList As CList = New CList()
    ''' <summary>
    ''' Base links are released first. The loop then takes entries from the front until Remove(0)
    ''' returns Nothing; branch bodies are not deleted.
    ''' </summary>
    Public Overrides Sub Delete()
        MyBase.Delete()
        Dim oSub As CSub = CType(Me.SwitchingList.Remove(0), CSub)
        Do While (oSub IsNot Nothing)
            oSub.Delete()
            oSub = CType(Me.SwitchingList.Remove(0), CSub)
        Loop
        Me.SwitchingList.Clear()
        Me.SwitchingList = Nothing
    End Sub

    Public Sub AddToSwitchingList(
            ByVal v_oFrag As CCodeFragment,
            ByVal v_sCond As String
        )
        Dim oCondSub As CSub
        oCondSub = New CSub(v_sCond, v_oFrag)
        Me.SwitchingList.Add(oCondSub, Nothing)
    End Sub

    ''' <summary>
    ''' v_iIdx follows the order of AddToSwitchingList calls.
    ''' </summary>
    Public Function GetSwitchingConts(
        ByVal v_iIdx As Integer) As CCodeFragment
        Dim oSub As CSub

        oSub = DirectCast(Me.SwitchingList(v_iIdx), CSub)
        Return oSub.Fragment
    End Function

    ''' <summary>
    ''' Mode is fixed to SWITCH, which pParseOne in CCodeFragmentFile sends to its default case.
    ''' </summary>
    Public Sub New(v_sCode As String)
        MyBase.New(v_sCode, CCodeFragment.EMode.SWITCH)
    End Sub
End Class
