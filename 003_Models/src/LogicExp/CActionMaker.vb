' Converts a parsed code tree (functions, blocks, switchings and logic units) into a logic
' expression tree of sequences and actions. The converter walks the tree recursively, and each
' element appends its action to the sequence it is given. Branch and loop actions get their bodies
' emptied with DeleteRec and then refilled by pMakeBlock from the matching code block. Each
' converted element is linked both ways: the action's CodeElmRef points to the code element, and
' the code element's ViewInfo points to the action or sequence.
Imports CodeStruct.CodeElm
Imports Models.Logics

Namespace LogicExp
Public Class CActionMaker
    Public Shared NoNestedSeq As Boolean = False
    Public Shared SeqExtract As Boolean = False

    Public Sub New()

    End Sub

    Public Shared Function MakeLogicExp(ByVal v_oCodeElm As CBlockFunc) As Logics.Exp.CLogicElement
        Dim o As New CActionMaker

        Return Logics.Exp.CLogicElement.GetNewRec()
    End Function

    ''' <summary>
    ''' Fills the caller's root sequence and returns that same object. For a function, its Proc body
    ''' is expanded into the root and the function's ViewInfo is set to the root. Any other element
    ''' kind is appended as a single element.
    ''' </summary>
    Public Shared Function MakeLogicExp(ByVal v_oCodeElm As CBase, _
       ByVal v_oRootSeq As Logics.Exp.CLogicElement) As Logics.Exp.CLogicElement

        Dim o As New CActionMaker

        If v_oCodeElm.ElmKind = CBase.EElmKind.FUNC Then
            Dim oFunc As CBlockFunc = v_oCodeElm
            o.pMakeBlock(oFunc.Proc, v_oRootSeq)
            oFunc.ViewInfo = v_oRootSeq
        Else
            o.pMakeLogicElm(v_oCodeElm, v_oRootSeq)
        End If

        Return v_oRootSeq
    End Function

    ''' <summary>
    ''' Appends each element of the block to the sequence in list order. The two-way link between
    ''' the block and the sequence is set only after all children have been added.
    ''' </summary>
    Private Sub pMakeBlock(ByVal v_oBlockElm As CBlock, _
                  ByVal v_oSeq As Logics.Exp.CLogicElement)

        Dim oElm As CBase

        For Each oElm In v_oBlockElm.CodeElmList
            pMakeLogicElm(oElm, v_oSeq)
        Next

        v_oSeq.CodeElmRef = v_oBlockElm
        v_oBlockElm.ViewInfo = v_oSeq

    End Sub

    ''' <summary>
    ''' Joins the code of every sentence, each followed by CRLF, into one CODE action. For example,
    ''' sentences "a=1" and "b=2" give "a=1" &amp; vbCrLf &amp; "b=2" &amp; vbCrLf. If the joined
    ''' text is empty, Nothing is returned and nothing is appended. pMakeCodeLogic first sets the
    ''' group's own GetCode, and the joined text then replaces it.
    ''' </summary>
    Private Function pMakeSentenceGrp(ByVal v_oSentenceGrp As CSentenceGrp, _
                  ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        Dim sCode As String = ""
        Dim oElm As CLogic
        Dim oLg As Logics.Exp.CActionBase

        For Each oElm In v_oSentenceGrp.SentenceList
            sCode &= (oElm.GetCode() & vbCrLf)
        Next

        If sCode.Length = 0 Then Return Nothing

        oLg = pMakeCodeLogic(v_oSentenceGrp, v_oSeq)
        DirectCast(oLg, Logics.Exp.CActionCode).Code = sCode

        Return oLg
    End Function

    Private Sub pMakeLogicElm(ByVal v_oCodeElm As CBase, _
                    ByVal v_oSeq As Logics.Exp.CLogicElement)

        ' Kinds other than SWITCHING, LOGIC and BLOCK add nothing to the sequence.
        Select Case v_oCodeElm.ElmKind
            Case CBase.EElmKind.SWITCHING
                Dim o As CSwitching = v_oCodeElm
                ' The Return inside the loop means only the first entry of SwitchingList is
                ' converted. A nested switching recurses into this method, and any other entry
                ' kind goes to pMakeLogicElmSub.
                For Each oSub As CSwitching.CSub In o.SwitchingList
                    If oSub.Elm.ElmKind = CBase.EElmKind.SWITCHING Then
                        pMakeLogicElm(oSub.Elm, v_oSeq)
                    Else
                        pMakeLogicElmSub(oSub.Elm, v_oSeq)
                    End If
                    Return
                Next

            Case CBase.EElmKind.LOGIC
                pMakeLogicElmSub(v_oCodeElm, v_oSeq)
                Return

            Case CBase.EElmKind.BLOCK
                pMakeBlock(v_oCodeElm, v_oSeq)
                Return

        End Select


        Return

    End Sub

    Private Function pMakeLogicElmSub(ByVal v_oCodeElm As CLogic, _
                            ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        ' Works on the element from GetGrpOrUnit, so the links below are set on that element
        ' rather than on v_oCodeElm.
        Dim oElm As CLogic = v_oCodeElm.GetGrpOrUnit()
        If oElm Is Nothing Then Return Nothing

        Dim oLgc As Logics.Exp.CActionBase = Nothing

        If oElm.LogicKind = CLogic.ELogicKind.SENTENCE_GRP Then
            oLgc = pMakeSentenceGrp(oElm, v_oSeq)
        Else
            Select Case oElm.LogicKind
                Case CLogic.ELogicKind.IF_LOGIC
                    oLgc = pMakeBranchLogic(oElm, v_oSeq)
                Case CLogic.ELogicKind.LOOP_LOGIC
                    oLgc = pMakeLoopLogic(oElm, v_oSeq)
                Case Else
                    oLgc = pMakeCodeLogic(oElm, v_oSeq)
            End Select
        End If

        ' Links are set only when an action was actually created, so an empty sentence group
        ' leaves its ViewInfo untouched.
        If oLgc Is Nothing Then Return Nothing

        oLgc.CodeElmRef = oElm
        oElm.ViewInfo = oLgc
        Return oLgc

    End Function

    Private Function pMakeCodeLogic(ByVal v_oCodeElm As CLogic, _
                            ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        Dim v_oLgc As Logics.Exp.CLogicElement.CPosAction

        ' AddNewElmPos appends a new position of the requested type to the sequence. Its Action is
        ' then filled in, and CalcElmArea is run after the code text is set.
        v_oLgc = v_oSeq.AddNewElmPos(Logics.Exp.CActionBase.EElmType.CODE)
        Dim v_oLgcCode As Logics.Exp.CActionCode = v_oLgc.Action
        v_oLgcCode.Code = v_oCodeElm.GetCode
        v_oLgc.CalcElmArea()

        Return v_oLgcCode
    End Function

    Private Function pMakeBranchLogic(ByVal v_oCodeElm As CLogicBranch, _
                              ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        ' Switch branches are handed to pMakeCaseLogic.
        If v_oCodeElm.Kind = CLogicBranch.EKind.SWITCH_BRANCH Then
            Return pMakeCaseLogic(v_oCodeElm, v_oSeq)
        End If


        Dim oCList As Util.CList = v_oCodeElm.CondPrcList

        Dim oKind As Logics.Exp.CActionBase.EElmType = _
           Logics.Exp.CActionBase.EElmType.G_MULTI_COND

        ' The action type depends on the number of condition entries. One entry gives G_IF. Two
        ' entries give G_IF_ELSE only when the second has empty condition text, which is a plain
        ' else. Everything else stays G_MULTI_COND: zero entries, three or more, or two entries
        ' that both have conditions (if/elseif).
        Select Case oCList.Count
            Case 1
                oKind = Logics.Exp.CActionBase.EElmType.G_IF
            Case 2
                If oCList(1).CondCode.Length = 0 Then
                    oKind = Logics.Exp.CActionBase.EElmType.G_IF_ELSE
                End If
        End Select

        Dim oLg As Logics.Exp.CActionBase = _
            v_oSeq.AddNewElmPos(oKind).Action

        Select Case oKind
            Case Logics.Exp.CActionBase.EElmType.G_IF
                Dim v_oLg As Logics.Exp.CActionCondProc = oLg
                Dim v_oSub As CUnitCondProc = oCList(0)
                v_oLg.MakeByCode(v_oSub.CondCode, v_oSub.Proc.Code)
                ' The body built by MakeByCode is emptied with DeleteRec before pMakeBlock refills
                ' it from the code block, so the body's elements are linked to the real code
                ' elements.
                v_oLg.ProcExp.ActionPosList.DeleteRec()
                pMakeBlock(v_oSub.Proc, v_oLg.ProcExp)

            Case Logics.Exp.CActionBase.EElmType.G_IF_ELSE
                Dim v_oLg As Logics.Exp.CLogicExpCondProcWithElse = oLg
                Dim v_oSub0 As CUnitCondProc = oCList(0)
                Dim v_oSub1 As CUnitCondProc = oCList(1)
                v_oLg.MakeByCode(v_oSub0.CondCode, v_oSub0.Proc.Code, v_oSub1.Proc.Code)

                v_oLg.ProcExp.ActionPosList.DeleteRec()
                pMakeBlock(v_oSub0.Proc, v_oLg.ProcExp)
                v_oLg.ElseProcExp.ActionPosList.DeleteRec()
                pMakeBlock(v_oSub1.Proc, v_oLg.ElseProcExp)

            Case Logics.Exp.CActionBase.EElmType.G_MULTI_COND
                Dim v_oLg As Logics.Exp.CExpMultiCondProc = oLg
                ' After Clear, each entry adds a pattern with AddPtrnWithCond. ProcList.LastItem
                ' is then the body just created for that pattern, and it is refilled from the
                ' entry's block.
                v_oLg.Clear()
                For Each v_oSub As CUnitCondProc In v_oCodeElm.CondPrcList
                    v_oLg.AddPtrnWithCond(v_oSub.CondCode, v_oSub.Proc.Code)

                    Dim oProcExp As Logics.Exp.CLogicElement = v_oLg.ProcList.LastItem
                    oProcExp.ActionPosList.DeleteRec()
                    pMakeBlock(v_oSub.Proc, oProcExp)
                Next
        End Select

        Return oLg
    End Function
    Private Function pMakeCaseLogic(ByVal v_oCodeElm As CLogicBranch, _
                          ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        Dim v_oLgci As Logics.Exp.CExpCaseProc = v_oSeq.AddNewElmPos(Logics.Exp.CActionBase.EElmType.G_CASE).Action
        v_oLgci.Clear()
        ' The case target is the code text of the switch target element, and each entry adds one
        ' pattern with its own body.
        v_oLgci.Target = v_oCodeElm.SwitchTargetElm.GetCode()

        For Each v_oSub As CUnitCondProc In v_oCodeElm.CondPrcList
            v_oLgci.AddPtrnWithCond(v_oSub.CondCode, v_oSub.Proc.Code)

            Dim oProcExp As Logics.Exp.CLogicElement = v_oLgci.ProcList.LastItem
            oProcExp.ActionPosList.DeleteRec()
            pMakeBlock(v_oSub.Proc, oProcExp)
        Next

        Return v_oLgci
    End Function

    Private Function pMakeLoopLogic(ByVal v_oCodeElm As CLogicLoop, _
                    ByVal v_oSeq As Logics.Exp.CLogicElement) As Logics.Exp.CActionBase

        Dim v_oKind As Logics.Exp.CActionBase.EElmType = Logics.Exp.CActionBase.EElmType.LOOP_WHILE
        ' The comparison with "for" is an exact, case-sensitive string match. Any other loop code
        ' becomes LOOP_WHILE built from the condition text. A for loop instead takes its variable
        ' name and limit from ForVar and ForVarLimit. Both kinds refill their body from
        ' CondProc.Proc.
        If v_oCodeElm.Code = "for" Then
            v_oKind = Logics.Exp.CActionBase.EElmType.LOOP_FOR
        End If

        Dim v_oLg As Logics.Exp.CActionBase = v_oSeq.AddNewElmPos(v_oKind).Action

        Select Case v_oKind
            Case Logics.Exp.CActionBase.EElmType.LOOP_WHILE
                Dim oLExp As Logics.Exp.CActionLoopProc = v_oLg
                oLExp.MakeByCode(v_oCodeElm.CondProc.CondCode, v_oCodeElm.Code)
                oLExp.ProcExp.ActionPosList.DeleteRec()
                pMakeBlock(v_oCodeElm.CondProc.Proc, oLExp.ProcExp)

            Case Logics.Exp.CActionBase.EElmType.LOOP_FOR
                Dim oLExp As Logics.Exp.CLogicExpCntLoopProc = v_oLg
                oLExp.VarNm = v_oCodeElm.ForVar
                oLExp.Cnt = v_oCodeElm.ForVarLimit
                oLExp.ProcExp.ActionPosList.DeleteRec()
                pMakeBlock(v_oCodeElm.CondProc.Proc, oLExp.ProcExp)
        End Select

        Return v_oLg

    End Function

End Class

End Namespace
