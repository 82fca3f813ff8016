Imports CodeStruct
Imports CodeStruct.CodeElm

''' <summary>
''' CodeStruct's parser as the chart's Modeling item uses it (CMakeFragment.MakeElm).
''' </summary>
Public Class CodeStructTests

    ''' <summary>
    ''' Joins the type names of the block's top-level elements in CodeElmList order, each followed
    ''' by ";". An empty block gives "", and an if, a while and a call give
    ''' "CLogicBranch;CLogicLoop;CSentence;".
    ''' </summary>
    Private Function pKinds(ByVal v_oBlk As CBlock) As String
        Dim sKinds As String = ""
        For i As Integer = 0 To v_oBlk.CodeElmList.Count - 1
            sKinds &= v_oBlk.CodeElmList.Item(i).GetType().Name & ";"
        Next
        Return sKinds
    End Function

    <Fact>
    Public Sub MakeElm_BuildsIfElseLoopAndCall()
        Dim sCode As String = "if (a > 0) {" & vbCrLf & "b = 1;" & vbCrLf & "} else {" & vbCrLf & "b = 2;" & vbCrLf & "}" & vbCrLf & _
            "while (i < 10) {" & vbCrLf & "i++;" & vbCrLf & "}" & vbCrLf & "func(b);" & vbCrLf
        ' If MakeElm returns anything other than a CBlock, DirectCast throws and the test fails
        ' there.
        Dim oBlk As CBlock = DirectCast(CMakeFragment.MakeElm(sCode), CBlock)

        Assert.Equal("CLogicBranch;CLogicLoop;CSentence;", pKinds(oBlk))
        Dim oIf As CLogicBranch = DirectCast(oBlk.CodeElmList.Item(0), CLogicBranch)
        Assert.Equal(CLogicBranch.EKind.IF_BRANCH, oIf.Kind)
        ' The if and its else form one branch with two entries: the first holds the condition, and
        ' the else (checked below) holds none.
        Assert.Equal(2, oIf.CondPrcList.Count)
        Assert.Equal("a > 0", DirectCast(oIf.CondPrcList.Item(0), CUnitCondProc).GetCondCode().Trim())
        Assert.False(DirectCast(oIf.CondPrcList.Item(1), CUnitCondProc).HasCond())
        Assert.Contains("func(b);", oBlk.GetCode())
    End Sub

    <Fact>
    Public Sub MakeElm_KeepsMultiLineCommentWhole()
        Dim sCode As String = "/* first" & vbCrLf & "second */" & vbCrLf & "x = 1;" & vbCrLf
        Dim oBlk As CBlock = DirectCast(CMakeFragment.MakeElm(sCode), CBlock)

        ' The comment text lives only in the output with comments, so a comment's second line must
        ' survive the parse.
        Dim sOut As String = oBlk.GetCodeWithComment()
        Assert.Contains("x = 1;", sOut)
        Assert.Contains("second */", sOut)
    End Sub

    <Fact>
    Public Sub MakeElm_SwitchDefaultLabelHasNoCondition()
        Dim sCode As String = "switch (m) { case 1: speed = 3; break; case 2: speed = 4; break; default: speed = 0; break; }" & vbCrLf
        Dim oSw As CLogicBranch = DirectCast(DirectCast(CMakeFragment.MakeElm(sCode), CBlock).CodeElmList.Item(0), CLogicBranch)

        ' Three labels give three entries, and default comes last with an empty condition.
        Assert.Equal(3, oSw.CondPrcList.Count)
        Dim oDef As CUnitCondProc = DirectCast(oSw.CondPrcList.Item(2), CUnitCondProc)
        Assert.Equal("", oDef.CondCode)
        Assert.Contains("speed = 0;", oDef.Proc.GetCode())
        Dim sOut As String = oSw.GetCode()
        Assert.Contains("default:", sOut)
        ' The default label must be written bare, not as a case value.
        Assert.DoesNotContain("case default", sOut)
    End Sub

    <Fact>
    Public Sub MakeElm_KeepsPreIncrements()
        ' The pre-increment line must not swallow the statement after it.
        Assert.Contains("y = 2;", CMakeFragment.MakeElm("++i;" & vbCrLf & "y = 2;" & vbCrLf).GetCode())
        ' The regenerated for header puts a space before each semicolon, so the expected text
        ' carries them.
        Assert.Contains("for (i = 0 ; ++j < n ; i++)", CMakeFragment.MakeElm("for (i = 0; ++j < n; i++) {" & vbCrLf & "x = 1;" & vbCrLf & "}" & vbCrLf).GetCode())
    End Sub

End Class
