' Turns C-style source text into a linked tree of CCodeFragment nodes and, through the shared
' entry points, into CodeElm block objects. CFirstParse first cuts the text into per-line
' fragments for code, comments, quoted text and directive lines. The instance MakeFragment then
' splits code fragments into tokens, folds increment operators into their operands, drops blank
' nodes, turns #if groups into switch nodes, and nests bracket contents as children. pModFragment
' runs its bracket steps in a fixed order, and the same steps are repeated inside every switch
' branch. The shared SwitchHash, when set, collapses each switch to one branch, and
' MakeSwitchingList fills such a hash with the names found in #ifdef, #ifndef, #if and #elif
' lines.
Option Explicit On

Imports System.Text.RegularExpressions

Public Class CMakeFragment
    ''' <summary>
    ''' Shared by every caller. When it is not Nothing, pMakeFragmentSub collapses each switch node
    ''' to the branch this hash selects; when it is Nothing, all branches are kept. Values are read
    ''' with CBool and keyed by the condition text stored on each branch.
    ''' </summary>
    Public Shared SwitchHash As Util.CHash
    ''' <summary>
    ''' Wraps an already grouped file fragment in a CBlockFile whose Code is "file" and lets that
    ''' block parse it; MakeFileElm is the text-based entry that builds the fragment first.
    ''' </summary>
    Public Shared Function MakeFileElmByFrag(ByVal v_oFrag As CCodeFragmentFile) As CodeStruct.CodeElm.CBase
        Dim b As New CodeStruct.CodeElm.CBlockFile() With {.Code = "file"}
        b.ParseFileCode(v_oFrag)

        Return b
    End Function

    Public Shared Function MakeFileElm(ByVal v_sCode As String) As CodeStruct.CodeElm.CBase

        Return CMakeFragment.MakeFileElmByFrag(CMakeFragment.MakeFileFragment(v_sCode))
    End Function

    ''' <summary>
    ''' Builds the fragment list with the default bracket sets and parses it into a plain CBlock,
    ''' without the file-level grouping that MakeFileElm adds.
    ''' </summary>
    Public Shared Function MakeElm(ByVal v_sCode As String) As CodeStruct.CodeElm.CBase
        Dim oFrag As CCodeFragment = CMakeFragment.MakeFragment(v_sCode)
        Dim oBlockElm As New CodeElm.CBlock
        oBlockElm.Parse(oFrag)
        Return oBlockElm
    End Function
    Public Shared Function MakeFragment(ByVal v_sCode As String) As CCodeFragment
        ' The first string holds the opening brackets and the second the closing ones. Only
        ' membership is tested with IndexOf; the pairing itself comes from pGetCorrespondBracket.
        Return (New CMakeFragment).MakeFragment(v_sCode, "{([", "])}")
    End Function
    Public Shared Function MakeFileFragment(ByVal v_sCode As String) As CCodeFragmentFile
        ' Runs the same pipeline as MakeFragment, after which CCodeFragmentFile.MakeFileFrag
        ' regroups the top-level list for MakeFileElmByFrag.
        Dim oTopFrag As CCodeFragment = (New CMakeFragment).MakeFragment(v_sCode, "{([", "])}")

        Dim oFileFrag As New CCodeFragmentFile
        oFileFrag.MakeFileFrag(oTopFrag)
        Return oFileFrag
    End Function
    ''' <summary>
    ''' Runs the fragment pipeline in order, and each step relies on the one before it. The result
    ''' is the head of the top-level list, or Nothing when switch resolution leaves no code.
    ''' </summary>
    Public Function MakeFragment(ByVal v_sCode As String, ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        Dim oFirstParseClass As New CFirstParse
        Dim oStartElm As CCodeFragment = oFirstParseClass.Parse(v_sCode)
        pClassifyByDlmt(oStartElm)
        ' The head's next link, and whether the head is itself an increment operator, are read
        ' before merging. pMergeIncrementalOperator deletes operator nodes, so without this a
        ' deleted head would be returned as the list start.
        Dim oHeadNext As CCodeFragment = oStartElm.ElmNext
        Dim bHeadMerged As Boolean = oStartElm.Mode = CCodeFragment.EMode.OTHER AndAlso _
            CodeElm.CUnitCalcExp.IsIncrementalOperator(oStartElm)
        pMergeIncrementalOperator(oStartElm)
        ' Example: for "++ i" the head "++" is folded into "i" as a prefix and then deleted, so
        ' "i" (the old next) becomes the head.
        If bHeadMerged AndAlso oHeadNext Is Nothing = False Then oStartElm = oHeadNext

        oStartElm = pCutOffBlankNode(oStartElm)
        oStartElm = pMakeFragmentSub(oStartElm, v_sFroms, v_sTos)
        Return oStartElm
    End Function
    ''' <summary>
    ''' Collects condition names from the preprocessor lines of the text into the given hash, which
    ''' can then serve as SwitchHash; SwitchHash itself is not changed here.
    ''' </summary>
    Public Shared Sub MakeSwitchingList(ByVal v_sCode As String, ByVal v_lstSwitchingHash As Util.CHash)
        CFirstParse.GetSwitch(v_sCode, v_lstSwitchingHash)
    End Sub
    Private Function pMakeFragmentSub(ByVal v_oStartElm As CCodeFragment, ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        Dim oStartElm As CCodeFragment = v_oStartElm
        ' Switch nodes are built while the list is still flat, before any bracket nesting, so
        ' directive fragments are reached by walking siblings.
        oStartElm = pParseSwitching(oStartElm, "#")
        If Not SwitchHash Is Nothing Then
            oStartElm = pDecideCodeBySwitchingList(oStartElm, SwitchHash)
            ' If every fragment belonged to an unselected switch, the list is empty and Nothing is
            ' returned without bracket processing.
            If oStartElm Is Nothing = True Then Return oStartElm
        End If
        CCodeFragment.DbgDeletedCnt = 0
        pModFragment(oStartElm, v_sFroms, v_sTos)
        ' Branch contents live in each switch's SwitchingList rather than in its child or next
        ' links, so pModFragment on the main list never reaches them; this pass applies the same
        ' steps to every branch.
        pMakeFragmentSubForSwitchingList(oStartElm, v_sFroms, v_sTos)
        Return oStartElm
    End Function
    ''' <summary>
    ''' Builds a file grouping from a fragment list, in the same way as the last step of
    ''' MakeFileFragment.
    ''' </summary>
    Private Function pMakeFileFrag(ByVal v_oStartElm As CCodeFragment) As CCodeFragmentFile
        Dim oFile As New CCodeFragmentFile
        oFile.MakeFileFrag(v_oStartElm)
        Return oFile
    End Function
    ''' <summary>
    ''' Order matters: groups are nested before pModBracket folds each closer into its opener,
    ''' unbraced bodies are wrapped only once groups exist, and the C++ joins look for a first child
    ''' "(", which only exists after nesting.
    ''' </summary>
    Private Sub pModFragment(ByVal v_oStartElm As CCodeFragment, ByVal v_sFroms As String, ByVal v_sTos As String)
        pParseBracket(v_oStartElm, v_sFroms, v_sTos)
        pModBracket(v_oStartElm, v_sFroms, v_sTos)
        pModIfBracket(v_oStartElm)
        pTrim(v_oStartElm)
        pModCPlusDest(v_oStartElm)
        pModCPlusConstFunc(v_oStartElm)
    End Sub
    ''' <summary>
    ''' Stores the detached contents of one bracket as comma-separated slots on the bracket
    ''' fragment. It returns False, leaving the list as it is, unless a comma exists, no ";" is
    ''' found, and no two non-comma fragments stand next to each other, so each slot holds at most
    ''' one fragment.
    ''' </summary>
    Public Function pMakeCommaNode(ByVal v_oBlockNode As CCodeFragment, ByVal v_oStartElm As CCodeFragment) As Boolean
        Dim oCommaElm As CCodeFragment = v_oStartElm.FindNodeByStr(",", Nothing)
        If oCommaElm Is Nothing = True Then Return False

        If v_oStartElm.FindNodeByStr(";", Nothing) Is Nothing = False Then
            Return False
        End If

        ' Validation pass: bNextIsVal is True at the start and after each comma, so "a , , b"
        ' passes while "int x , y" fails at "x".
        Dim oElm As CCodeFragment = v_oStartElm
        Dim iCommaCnt As Integer = 0
        Dim bNextIsVal As Boolean = True
        While oElm Is Nothing = False
            If oElm.Code = "," Then
                iCommaCnt += 1
                bNextIsVal = True
            Else
                If bNextIsVal = False Then Return False
                bNextIsVal = False
            End If
            oElm = oElm.ElmNext
        End While

        ' The slot count is the comma count plus one; for "a , b" it is 2.
        v_oBlockNode.AddCommaNodeInit(iCommaCnt + 1)

        ' Each value fragment is cut out up to the fragment before the next comma and stored. A
        ' comma met where a value is expected stores Nothing for an empty slot, and each consumed
        ' comma is deleted. Trace for "a , b": "a" is stored, the comma is deleted, "b" is stored,
        ' and finding no further comma ends the loop.
        oElm = v_oStartElm
        While True
            If oElm.Code <> "," Then
                If oCommaElm Is Nothing = False Then
                    oElm.RemoveTo(oCommaElm.ElmPre)
                End If
                v_oBlockNode.AddCommaNode(oElm)
                iCommaCnt += 1
            Else
                v_oBlockNode.AddCommaNode(Nothing)
            End If
            If oCommaElm Is Nothing = True Then Exit While
            oElm = oCommaElm.ElmNext
            oCommaElm.Delete()
            ' A trailing comma has nothing after it, so one empty slot is added for that position;
            ' "a ," gives "a" and Nothing.
            If oElm Is Nothing = True Then
                v_oBlockNode.AddCommaNode(Nothing)
                Exit While
            End If
            oCommaElm = oElm.FindNodeByStr(",", Nothing)
        End While
        Return True
    End Function
    ''' <summary>
    ''' スイッチをスイッチング条件に合うコードで置き換える
    ''' </summary>
    ''' <param name="v_oStartElm">評価対象</param>
    ''' <param name="v_oSwitchHash">スイッチ条件</param>
    ''' <returns>先頭</returns>
    Private Function pDecideCodeBySwitchingList(ByVal v_oStartElm As CCodeFragment, ByVal v_oSwitchHash As Util.CHash) As CCodeFragment
        Dim oTop As CCodeFragment = v_oStartElm
        Dim oElm As CCodeFragment = v_oStartElm
        Dim bFirst As Boolean = True
        While oElm Is Nothing = False
            If oElm.Mode = CCodeFragment.EMode.SWITCH Then
                ' The chosen branch is inserted after the switch, and the switch is deleted. When
                ' the switch had a predecessor, the walk resumes at the branch's first fragment,
                ' so switches nested inside the chosen branch are resolved by this same loop.
                Dim oTmp As CCodeFragment = pDecideCodeBySwitchingListSub(CType(oElm, CCodeFragmentSwitch), v_oSwitchHash)
                If oTmp Is Nothing = False Then
                    oElm.AddNext(oTmp)
                    Dim oPre As CCodeFragment = oElm.ElmPre
                    oElm.Delete()
                    If oPre Is Nothing = False Then
                        oElm = oTmp.ElmPre
                        oElm = oElm.ElmNext
                    Else
                        ' When the switch was the head, the branch becomes the new head and the
                        ' loop goes on from the branch's first fragment.
                        oTop = oTmp
                        oElm = oTop
                    End If
                Else
                    ' No branch was selected, so the switch and all its code vanish and the walk
                    ' goes on with the fragment after it.
                    Dim oTmpElm As CCodeFragment = oElm.ElmNext
                    If oElm.Equals(oTop) Then oTop = oTmpElm
                    oElm.Delete()
                    oElm = oTmpElm
                    ' A switch at the head that yields nothing moves the head to the fragment after
                    ' it; if it was the only fragment the head becomes Nothing and the caller stops.
                    If bFirst Then oTop = oTmpElm
                End If
            Else
                oElm = oElm.ElmNext
            End If
            bFirst = False
        End While
        Return oTop
    End Function
    ''' <summary>
    ''' Returns the fragment list of the first selected branch, checking branches in stored order,
    ''' or Nothing when none is selected. An empty condition is taken at once, and a numeric
    ''' condition is taken unless it is 0. A name found in the hash is taken when its value is True,
    ''' or when it is False and the branch is negated. A name missing from the hash never selects
    ''' its branch.
    ''' </summary>
    Private Function pDecideCodeBySwitchingListSub(ByVal v_oSwitch As CCodeFragmentSwitch, ByVal v_oSwitchHash As Util.CHash) As CCodeFragment
        Dim bIsNot As Boolean = False
        For Each oSub As CCodeFragmentSwitch.CSub In v_oSwitch.SwitchingList
            bIsNot = False
            If oSub.CondCode.Length = 0 Then
                Return oSub.Fragment
            End If
            If oSub.CondElm.Kind = CCodeFragmentSwitch.CCond.EKind.KIND_NOT Then
                ' bIsNot is cleared for each branch, so only a negated branch is read as negated.
                bIsNot = True
            End If
            ' The numeric test comes before negation is considered: a branch whose condition text
            ' is "0" is skipped and one with "1" is taken, whatever the hash holds.
            If Util.CCommon.IsNum(oSub.CondCode) Then
                If CInt(oSub.CondCode) = 0 Then Continue For
                Return oSub.Fragment
            End If
            If v_oSwitchHash.Contains(oSub.CondCode) Then
                If CBool(v_oSwitchHash(oSub.CondCode)) = True Then
                    If bIsNot = True Then Continue For
                    Return oSub.Fragment
                Else
                    If bIsNot = True Then Return oSub.Fragment
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Walks the whole tree through next and child links. For each switch it runs pModFragment on
    ''' every branch and then recurses into that branch, so switches nested in branches are handled
    ''' at any depth.
    ''' </summary>
    Private Sub pMakeFragmentSubForSwitchingList(ByVal v_oStartElm As CCodeFragment, ByVal v_sFroms As String, ByVal v_sTos As String)
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            If oElm.Mode = CCodeFragment.EMode.SWITCH Then
                Dim oCaseElm As CCodeFragmentSwitch = CType(oElm, CCodeFragmentSwitch)
                For Each oSub As CCodeFragmentSwitch.CSub In oCaseElm.SwitchingList
                    pModFragment(oSub.Fragment, v_sFroms, v_sTos)
                    pMakeFragmentSubForSwitchingList(oSub.Fragment, v_sFroms, v_sTos)
                Next
            End If
            If oElm.HasChild = True Then
                pMakeFragmentSubForSwitchingList(oElm.ElmChild, v_sFroms, v_sTos)
            End If
            oElm = oElm.ElmNext
        End While
    End Sub
    ''' <summary>
    ''' Trims the code of each fragment in the sibling list. It descends only into the children of
    ''' the first fragment of the list it is given, so children of later siblings keep their
    ''' whitespace.
    ''' </summary>
    Public Sub pTrim(ByVal v_oStartElm As CCodeFragment)
        If v_oStartElm.HasChild = True Then
            pTrim(v_oStartElm.ElmChild)
        End If
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            Dim sTmp As String = oElm.Code.Trim
            oElm.Code = sTmp
            oElm = oElm.ElmNext
        End While
    End Sub
    ''' <summary>
    ''' Trims every fragment and deletes those left empty, reading each next link before the delete
    ''' so the walk can go on. The head moves past leading blanks, so " ", "", "a" gives "a"; when
    ''' every fragment was blank, the original head is returned rather than Nothing.
    ''' </summary>
    Public Function pCutOffBlankNode(ByVal v_oStartElm As CCodeFragment) As CCodeFragment
        Dim oTmpStart As CCodeFragment = v_oStartElm
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            Dim oTmpElm As CCodeFragment = oElm.ElmNext
            oElm.Code = oElm.Code.Trim
            If oElm.Code.Trim.Length = 0 Then
                oElm.Delete()
                If oElm.Equals(oTmpStart) = True Then
                    oTmpStart = oTmpElm
                End If
            End If
            oElm = oTmpElm
        End While
        If oTmpStart Is Nothing = True Then
            Return v_oStartElm
        End If
        Return oTmpStart
    End Function
    ''' <summary>
    ''' Replaces each top-level conditional group with a switch node; any directive whose text after
    ''' the delimiter starts with "if" counts, which includes ifdef and ifndef. Stray else, elif or
    ''' endif directives found here are only skipped over. When the group began at the head, the
    ''' switch node takes its place and becomes the returned head.
    ''' </summary>
    Public Function pParseSwitching(ByVal v_oStartElm As CCodeFragment, ByVal v_sDlmt As String) As CCodeFragment
        Dim oRet As CCodeFragment = v_oStartElm
        Dim oDirect As CCodeFragment = pGetSwitchingDirective(v_oStartElm, v_sDlmt)
        While oDirect Is Nothing = False
            ' Substring(v_sDlmt.Length) drops the delimiter and Trim removes spacing, so "# ifdef
            ' X" and "#ifdef X" both read as "ifdef X".
            If oDirect.Code.Substring(v_sDlmt.Length).Trim.StartsWith("if") = True Then
                Dim oEndif As CCodeFragment = pParseSwitchingSub(oDirect, v_sDlmt)
                If oDirect.Equals(oRet) Then
                    oRet = oEndif
                End If
                oDirect = oEndif
            End If
            If oDirect.ElmNext Is Nothing Then Exit While
            oDirect = pGetSwitchingDirective(oDirect.ElmNext, v_sDlmt)
        End While
        Return oRet
    End Function
    ''' <summary>
    ''' Converts one directive group, starting at its opening directive, into a CCodeFragmentSwitch
    ''' and returns that node, or Nothing when nothing follows the directive. Each branch is the run
    ''' of fragments between two directives; it is detached and stored with the text of the
    ''' directive that opened it, and the directives are deleted. Example: "#if A", x, "#else", y,
    ''' "#endif" gives branches (x, "#if A") and (y, "#else").
    ''' </summary>
    Private Function pParseSwitchingSub(ByVal v_oStartElm As CCodeFragment, ByVal v_sDlmt As String) As CCodeFragment
        Dim oCase As New CCodeFragmentSwitch(v_oStartElm.Code)
        v_oStartElm.Replace(oCase)
        ' The original directive text is kept before Code is overwritten with "switching", because
        ' that text becomes the condition of the first branch.
        Dim sCaseCode As String = oCase.Code

        oCase.Code = "switching"
        oCase.Mode = CCodeFragment.EMode.SWITCH

        If oCase.ElmNext Is Nothing Then Return Nothing
        Dim oSub As CCodeFragment = oCase.ElmNext
        Dim oPre As CCodeFragment = pGetSwitchingDirective(oSub, v_sDlmt)
        ' sPreCode holds the condition of the branch being collected, and sCaseCode the text of
        ' the directive that ends it; both move forward by one directive on each pass.
        Dim sPreCode As String = sCaseCode
        sCaseCode = oPre.Code
        Dim sDirect As String = oPre.Code.Substring(v_sDlmt.Length).Trim
        Dim oPostOfSub As CCodeFragment
        Dim oFinal As CCodeFragment
        While True
            ' A nested conditional inside the branch becomes its own switch node first, and the
            ' search resumes after it, so its else and endif are not mistaken for this group's.
            While sDirect.StartsWith("if") = True
                oPostOfSub = pParseSwitchingSub(oPre, v_sDlmt)
                oPre = pGetSwitchingDirective(oPostOfSub.ElmNext, v_sDlmt)
                sDirect = oPre.Code.Substring(v_sDlmt.Length).Trim
            End While
            '末尾取得
            oFinal = oPre.ElmPre
            ' When the next directive directly follows the switch node, the branch is empty and is
            ' not added. For example, "#if A", "#else", y, "#endif" yields only the y branch,
            ' stored with "#else".
            If oCase.Equals(oFinal) = False Then
                'Switchへ追加
                oSub = oCase.ElmNext
                oSub.RemoveTo(oFinal)
                oCase.AddToSwitchingList(oSub, sPreCode)
            End If
            oSub = oPre.ElmNext
            oPre.Delete()

            '次へ移動
            If sDirect.StartsWith("endif") = True Then
                Exit While
            End If
            oPre = pGetSwitchingDirective(oSub, v_sDlmt)
            sPreCode = sCaseCode
            sCaseCode = oPre.Code
            sDirect = oPre.Code.Substring(v_sDlmt.Length).Trim()
        End While

        Return oCase
    End Function
    ''' <summary>
    ''' Returns the first fragment reachable through GetByModeByChildAndNext in DIRECTIVE mode whose
    ''' text after the delimiter starts with if, else, elif or endif. Other directives such as
    ''' #define or #include are passed over.
    ''' </summary>
    Public Function pGetSwitchingDirective(ByVal v_oStartElm As CCodeFragment, ByVal v_sDlmt As String) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm.GetByModeByChildAndNext(CCodeFragment.EMode.DIRECTIVE)

        While oElm Is Nothing = False
            Dim sDirect As String = oElm.Code.Substring(v_sDlmt.Length).Trim
            If sDirect.StartsWith("if") = True Then
                Return oElm
            ElseIf sDirect.StartsWith("else") Then
                Return oElm
            ElseIf sDirect.StartsWith("elif") Then
                Return oElm
            ElseIf sDirect.StartsWith("endif") Then
                Return oElm
            End If
            If oElm.ElmNext Is Nothing Then Exit While
            oElm = oElm.ElmNext.GetByModeByChildAndNext(CCodeFragment.EMode.DIRECTIVE)
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits every fragment in OTHER mode into single tokens. pClassifyByDlmtSub returns the next
    ''' fragment to look at, which is the remainder after a cut, so a fragment is cut again and
    ''' again until no cut is needed. Always returns Nothing.
    ''' </summary>
    Public Function pClassifyByDlmt(ByVal v_oStartElm As CCodeFragment) As CCodeFragment

        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            If oElm.Mode = CCodeFragment.EMode.OTHER Then
                oElm = pClassifyByDlmtSub(oElm)
            Else
                oElm = oElm.ElmNext
            End If
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Cuts one token off the front of a code fragment and returns the fragment to process next:
    ''' the remainder produced by DivideBy, or the next fragment when nothing is cut.
    ''' </summary>
    Public Function pClassifyByDlmtSub(ByVal v_oTargetElm As CCodeFragment) As CCodeFragment
        Dim oRet As CCodeFragment = v_oTargetElm
        Dim iSepPos As Integer = -1
        Dim sSub As String = ""
        Dim sCode As String = v_oTargetElm.Code
        For i As Integer = 0 To sCode.Length - 1
            If Char.IsWhiteSpace(sCode(i)) = False Then
                sSub = sCode.Substring(i)
                Exit For
            End If
        Next
        v_oTargetElm.Code = sSub
        ' A fragment that is all whitespace is left empty here; pCutOffBlankNode removes it later.
        If sSub.Length = 0 Then
            Return v_oTargetElm.ElmNext
        End If
        ' "&&" is cut off first because the pointer scan below treats every leading "&" as a
        ' prefix, which would otherwise attach "&&" to the following name.
        If sSub.StartsWith("&&") Then
            oRet = v_oTargetElm.DivideBy(2)
            Return oRet
        End If

        ' A "*" right after a fragment ending in a letter, digit or underscore is taken as
        ' multiplication and cut off alone, unless that fragment contains "=" or ";". Example: "a"
        ' followed by "*b" gives "*" and then "b".
        If sSub.StartsWith("*") AndAlso v_oTargetElm.ElmPre Is Nothing = False Then
            Dim sPreCode As String = v_oTargetElm.ElmPre.Code
            Dim cChk As Char = sPreCode(sPreCode.Length - 1)
            If Char.IsLetterOrDigit(cChk) Or cChk = "_" Then
                Dim bIsMulti As Boolean = True
                For i As Integer = 0 To sPreCode.Length - 1
                    Dim cPreChk As Char = sPreCode(i)
                    If Char.IsWhiteSpace(cPreChk) = False Then
                        If CStr(cPreChk) = "=" Or CStr(cPreChk) = ";" Then
                            bIsMulti = False
                        End If
                    End If
                Next
                If bIsMulti = True Then
                    oRet = v_oTargetElm.DivideBy(1)
                End If
                Return oRet
            End If
        End If

        ' A leading run of "*" and "&" moves into Pointer when the next character is a letter,
        ' "(", "+", "-" or "_" and the previous fragment allows it. An ending in "=", "%", "/",
        ' "*", "+" or "-" allows it, and ")", "]" or "_" blocks it. Any other ending blocks it
        ' before a letter or digit. Thus "=" then "*p" gives Pointer "*" and code "p", while "("
        ' then "*p" falls through to the operator rules.
        Dim sPointer As String = ""
        For i As Integer = 0 To sSub.Length - 1
            Dim c As Char = sSub(i)
            If (CStr(c) = "*" Or CStr(c) = "&") = False Then
                If i > 0 = False Then Exit For 'テキスト先頭ならとばす
                'ポインタとしてもつれる条件
                Dim bIsPointer As Boolean = False
                If Char.IsLetter(c) Then
                    bIsPointer = True
                Else
                    Select Case c
                        Case "(", "+", "-", "_"
                            bIsPointer = True
                    End Select
                End If
                If bIsPointer Then
                    'ポインタとしてもつれない条件
                    If v_oTargetElm.ElmPre Is Nothing = False Then
                        Dim cLastWord As Char = v_oTargetElm.ElmPre.Code(v_oTargetElm.ElmPre.Code.Length - 1)
                        Select Case cLastWord
                            Case "=", _
                                    "%", "/", "*", "+", "-"
                            Case ")", "]", "_"
                                bIsPointer = False
                            Case Else
                                If Char.IsLetterOrDigit(c) Then bIsPointer = False
                        End Select
                    End If
                End If
                If bIsPointer Then
                    sPointer = sSub.Substring(0, i)
                    sSub = sSub.Substring(i)
                End If
                Exit For
            End If
        Next
        sCode = sSub

        ' Code and Pointer are updated only when a prefix was actually removed.
        If sSub.Length <> v_oTargetElm.Code.Length Then
            v_oTargetElm.Code = sSub
            If sPointer.Length > 0 Then
                v_oTargetElm.Pointer = sPointer
            End If
        End If
        Dim cFirst = sCode.Chars(0)

        ' A name-like token runs until the first character that is not a letter or digit, except
        ' that ".", "_", "->" and "::" stay inside it. So "a.b->c" stays whole, "a+b" is cut after
        ' "a", and "Foo::~Foo" is cut after "Foo::". When no such character is found, iSepPos
        ' stays -1 and nothing is cut.
        If Char.IsLetterOrDigit(cFirst) Or CStr(cFirst) = "_" Then
            For i As Integer = 0 To sCode.Length - 1
                Dim c As Char = sCode.Chars(i)

                If Char.IsLetterOrDigit(c) = False Then
                    Dim bIsEnd As Boolean = True
                    Select Case c
                        Case ":", "+", "-"
                            If i + 1 < sCode.Length Then
                                Dim sTwoChar As String = sCode.Substring(i, 2)
                                If sTwoChar = "->" Or sTwoChar = "::" Then
                                    i += 1
                                    bIsEnd = False
                                End If
                            End If
                        Case ".", "_"
                            bIsEnd = False
                    End Select
                    If bIsEnd Then
                        iSepPos = i
                        Exit For
                    End If
                End If
            Next

        Else
            ' An operator token is one character by default. It is two when a character from the
            ' first list is followed by "=", as in "+=" or "!=", or when one from the second list
            ' is doubled, as in "++", "&&" or "::". Example: "<<=" gives 2 from the doubling rule,
            ' so "<<" is cut and "=" is handled on the next call.
            Dim lstDoubleOpe As String = "+-*/%^=<>&|!~"
            Dim lstSingleOpe As String = "+-<>=&|:"
            iSepPos = 1
            If lstDoubleOpe.IndexOf(cFirst) >= 0 Then
                If sCode.Length > 1 AndAlso CStr(sCode(1)) = "=" Then
                    iSepPos = 2
                End If
            End If
            If lstSingleOpe.IndexOf(cFirst) >= 0 Then
                If sCode.Length > 1 AndAlso sCode(1) = cFirst Then
                    iSepPos = 2
                End If
            End If

        End If
        ' A cut happens only when the token is shorter than the whole fragment; oRet still refers
        ' to the target fragment at this point.
        If iSepPos > 0 And oRet.Code.Length > iSepPos Then
            oRet = v_oTargetElm.DivideBy(iSepPos)
        Else
            oRet = v_oTargetElm.ElmNext
        End If

        Return oRet
    End Function
    ''' <summary>
    ''' Folds each OTHER fragment that CUnitCalcExp.IsIncrementalOperator accepts into a
    ''' neighbouring operand, deletes the operator fragment, and continues after the operand that
    ''' received it.
    ''' </summary>
    Public Sub pMergeIncrementalOperator(ByVal v_oStartElm As CCodeFragment)
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            If oElm.Mode = CCodeFragment.EMode.OTHER AndAlso _
                CodeElm.CUnitCalcExp.IsIncrementalOperator(oElm) Then
                Dim oTmp As CCodeFragment = pMergeIncrementalOperatorSub(oElm)
                oElm.Delete()
                oElm = oTmp
            End If
            oElm = oElm.ElmNext
        End While
    End Sub
    ''' <summary>
    ''' The next fragment receives the operator as a prefix (SubOperatorBef) when it is not an
    ''' operator; otherwise the previous one receives it as a suffix (SubOperatorAft). The next
    ''' fragment wins when both qualify, so "a ++ b" attaches it to "b". A Pointer on the operator
    ''' fragment is put in front of the prefix form, and with no usable neighbour the operator
    ''' fragment itself is returned.
    ''' </summary>
    Public Function pMergeIncrementalOperatorSub(ByVal v_oIncrement As CCodeFragment) As CCodeFragment
        Dim sAfter As String = ""
        Dim sBefore As String = ""
        'インクリメントの前に要素はあるか？
        If v_oIncrement.HasNext AndAlso _
            Not CodeElm.CUnitCalcExp.IsOperator(v_oIncrement.ElmNext) Then
            sAfter = v_oIncrement.Code
        End If
        If sAfter = "" AndAlso _
            v_oIncrement.ElmPre Is Nothing = False AndAlso _
            Not CodeElm.CUnitCalcExp.IsOperator(v_oIncrement.ElmPre) Then
            sBefore = v_oIncrement.Code
        End If
        If sAfter.Length + sBefore.Length = 0 Then
            Return v_oIncrement
        End If
        Dim oRet As CCodeFragment = Nothing
        Dim oTgt As CCodeFragment = v_oIncrement
        If sAfter.Length > 0 Then
            oRet = v_oIncrement.ElmNext
            oRet.SubOperatorBef = sAfter
            If oTgt.Pointer.Length > 0 Then
                oRet.SubOperatorBef = oTgt.Pointer & sAfter
            End If
        Else
            oRet = v_oIncrement.ElmPre
            oRet.SubOperatorAft = sBefore
        End If
        oTgt = Nothing
        Return oRet
    End Function
    ''' <summary>
    ''' Applies pModBracketSub to each fragment of a sibling list; always returns Nothing.
    ''' </summary>
    Public Function pModBracket(ByVal v_oStartElm As CCodeFragment, _
                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            pModBracketSub(oElm, v_sFroms, v_sTos)
            oElm = oElm.ElmNext
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' After pParseBracketSub, an opener holds its contents while its closer is still the next
    ''' sibling; this folds the closer into the opener's SubCode list and deletes it. Children and
    ''' comma slots are handled first, so inner groups fold before outer ones. Example: "(" with
    ''' child "x" followed by ")" becomes one "(" fragment with SubCode ")".
    ''' </summary>
    Public Function pModBracketSub(ByVal v_oStartElm As CCodeFragment, _
                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        If v_oStartElm.HasChild Then
            pModBracket(v_oStartElm.ElmChild, v_sFroms, v_sTos)
        End If
        If v_oStartElm.IsCommaNode Then
            Dim lstVal() As Object = v_oStartElm.CommaNodes
            For i As Integer = 0 To lstVal.Length - 1
                Dim oObj As Object = lstVal(i)
                ' Comma slot entries of type String are skipped; every other entry is treated as a
                ' fragment list.
                If oObj.GetType.Equals(GetType(String)) = False Then
                    Dim oSubElm As CCodeFragment = CType(oObj, CCodeFragment)
                    pModBracket(oSubElm, v_sFroms, v_sTos)
                End If
            Next
        End If
        If v_oStartElm.Mode <> CCodeFragment.EMode.OTHER OrElse _
            v_sFroms.IndexOf(v_oStartElm.Code) < 0 OrElse _
            v_oStartElm.HasNext = False Then
            Return Nothing
        End If
        Dim oNextElm As CCodeFragment = v_oStartElm.ElmNext
        If v_sTos.IndexOf(oNextElm.Code) < 0 Then
            Return Nothing
        End If
        v_oStartElm.AddSubCode(oNextElm.Code)
        For Each sSubCode As String In oNextElm.SubCodeList
            v_oStartElm.AddSubCode(sSubCode)
        Next
        ' Groups that pChkToChild attached to the closer, such as a "[" group following a call's
        ' ")", become the opener's children. The opener's own contents move to SubChild so they
        ' are kept.
        Dim oChild As CCodeFragment = oNextElm.ElmChild
        oNextElm.Delete()
        If oChild Is Nothing = False Then
            v_oStartElm.SubChild = v_oStartElm.ElmChild
            v_oStartElm.ElmChild = Nothing
            v_oStartElm.AddChild(oChild)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Wraps the body of each if, for, while, else and else-if without braces in a new brace
    ''' fragment, across the whole tree. The next link is read before the check; for "else if", that
    ''' saved link is the "if" fragment, on which the wrapping is done.
    ''' </summary>
    Public Function pModIfBracket(ByVal v_oStartElm As CCodeFragment) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            If oElm.HasChild Then
                pModIfBracket(oElm.ElmChild)
            End If
            Dim oNext As CCodeFragment = oElm.ElmNext
            If pModIfBracketChk(oElm) Then
                If pModIfBracketChkElseIf(oElm) Then
                    oElm = oNext
                End If
                oNext = pModIfBracketSub(oElm)
            End If
            oElm = oNext
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' For if/for/while, a following ";" means there is no body, as in "while (x);". A condition
    ''' group already followed by "{" means braces exist. Any other fragment after the condition
    ''' group is moved out to follow the keyword, where it becomes the first fragment of the body.
    ''' For "else if" the answer depends on whether the "if" already has something after its
    ''' condition, and an "else" without children always qualifies.
    ''' </summary>
    Public Function pModIfBracketChk(ByVal v_oStartElm As CCodeFragment) As Boolean
        Dim oElm As CCodeFragment = v_oStartElm
        If oElm.Mode <> CCodeFragment.EMode.OTHER Then Return False
        If pModIfBracketChkFirstWord(oElm) = True Then
            If oElm.HasNext AndAlso oElm.ElmNext.Code = ";" Then Return False
            If oElm.HasChild Then
                Dim oNode As CCodeFragment = oElm.ElmChild
                If oNode.HasNext Then
                    If oNode.ElmNext.Code = "{" Then
                        'Ifで取ると拙い
                        Return False
                    End If
                    Dim oChild As CCodeFragment = oNode.ElmNext
                    oChild.Remove()
                    oElm.AddNext(oChild)
                End If
                oNode = Nothing
            End If
            Return True
        End If
        If pModIfBracketChkElseIf(oElm) Then
            If oElm.ElmNext.ElmChild.HasNext Then
                Return False
            End If
            Return True
        End If
        If oElm.Code.StartsWith("else") AndAlso _
            oElm.HasChild = False Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only the exact words if, for and while qualify; everything else returns False.
    ''' </summary>
    Public Function pModIfBracketChkFirstWord(ByVal v_oStartElm As CCodeFragment) As Boolean
        Select Case v_oStartElm.Code
            Case "if", "for", "while"
            Case Else
                Return False
        End Select
        Return True
    End Function
    Public Function pModIfBracketChkElseIf(ByVal v_oStartElm As CCodeFragment) As Boolean
        Dim oElm As CCodeFragment = v_oStartElm
        Dim oNext As CCodeFragment = oElm.ElmNext
        If oElm.Code = "else" AndAlso _
            oElm.HasNext AndAlso _
            oNext.Code = "if" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Adds a new "{" fragment with SubCode "}" as a child of the keyword and moves the body
    ''' statement into it. The body runs from the fragment after the keyword through the first later
    ''' fragment whose code contains ";", and nothing moves if there is none. When the first body
    ''' fragment has a "(" child followed by "{", as with the "while" in "if (a) while (b) {...}",
    ''' only it moves. Returns the fragment now following the keyword.
    ''' </summary>
    Public Function pModIfBracketSub(ByVal v_oStartElm As CCodeFragment) As CCodeFragment
        Dim oCond As CCodeFragment = v_oStartElm.ElmNext
        Dim oBrace As New CCodeFragment("{", CCodeFragment.EMode.OTHER)
        oBrace.AddSubCode("}")
        v_oStartElm.AddChild(oBrace)

        ' A keyword with nothing after it keeps an empty brace, and the returned next is Nothing,
        ' which ends the caller's walk.
        If v_oStartElm.HasNext = False Then
            Return v_oStartElm.ElmNext
        End If
        Dim oNext As CCodeFragment = oCond.ElmNext
        If pChkKusoCode(oCond) Then
            oNext = oCond
        Else
            While oNext Is Nothing = False
                If oNext.Code.Contains(";") Then
                    Exit While
                End If
                oNext = oNext.ElmNext
            End While
        End If
        If oNext Is Nothing = False Then
            If oNext.Equals(oCond) Then
                oCond.Remove()
            Else
                oCond.RemoveTo(oNext)
            End If
            oBrace.AddChild(oCond)
        End If
        Return v_oStartElm.ElmNext
    End Function
    ''' <summary>
    ''' True when the fragment's first child is "(" and the child after it is "{".
    ''' </summary>
    Private Function pChkKusoCode(ByVal v_oFrag As CCodeFragment) As Boolean
        If v_oFrag.HasChild = False Then Return False
        If v_oFrag.ElmChild.Code <> "(" Then Return False
        If v_oFrag.ElmChild.HasNext = False Then Return False
        If v_oFrag.ElmChild.ElmNext.Code <> "{" Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Walks a sibling list and applies pModCPlusDestSub to each fragment; the next link is read
    ''' first because the current fragment may be merged into the one before it.
    ''' </summary>
    Public Function pModCPlusDest(ByVal v_oStartElm As CCodeFragment) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            Dim oNext As CCodeFragment = oElm.ElmNext
            pModCPlusDestSub(oElm)
            oElm = oNext
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Joins a destructor name split by tokenizing. A fragment with a "(" child, preceded by "~",
    ''' preceded by a fragment ending in "::", has its text appended to that fragment, so "Foo::",
    ''' "~", "Foo" gives the code "Foo::~Foo", followed by two MergeNext calls on that fragment.
    ''' </summary>
    Public Sub pModCPlusDestSub(ByVal v_oTargetElm As CCodeFragment)
        If v_oTargetElm.HasChild = False Then Return
        If v_oTargetElm.ElmChild.Code <> "(" Then Return 'Call
        Dim oTildaFrag As CCodeFragment = v_oTargetElm.ElmPre
        If oTildaFrag Is Nothing Then Return 'further match check
        If oTildaFrag.Code <> "~" Then Return 'further match check
        Dim oOpeFrag As CCodeFragment = oTildaFrag.ElmPre
        If oOpeFrag Is Nothing Then Return 'further match check
        If oOpeFrag.Code.EndsWith("::") Then
            oOpeFrag.Code &= oTildaFrag.Code & v_oTargetElm.Code
            oOpeFrag.MergeNext()
            oOpeFrag.MergeNext()
        End If
    End Sub
    ''' <summary>
    ''' Applies pModCPlusConstFuncSub along a sibling list, each call returning where to continue.
    ''' </summary>
    Public Function pModCPlusConstFunc(ByVal v_oStartElm As CCodeFragment) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            oElm = pModCPlusConstFuncSub(oElm)
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' A fragment with a "(" child followed by "const", as in "get() const", absorbs the "const"
    ''' fragment through MergeNext, and the walk continues after it.
    ''' </summary>
    Public Function pModCPlusConstFuncSub(ByVal v_oTargetElm As CCodeFragment) As CCodeFragment
        Dim oNext As CCodeFragment = v_oTargetElm.ElmNext
        If v_oTargetElm.HasChild = False Then Return oNext
        If v_oTargetElm.ElmChild.Code <> "(" Then Return oNext 'Call
        If v_oTargetElm.HasNext = False Then Return oNext
        If v_oTargetElm.ElmNext.Code <> "const" Then Return oNext
        v_oTargetElm.MergeNext()

        Return v_oTargetElm.ElmNext
    End Function
    ''' <summary>
    ''' Nests bracket contents across the sibling list. Closers with no opener are skipped. An
    ''' opener with nothing after it gets " ERROR" appended to its code and ends the pass.
    ''' pParseBracketSub handles each group and returns where to continue, or Nothing when no
    ''' matching closer exists, which also ends the pass.
    ''' </summary>
    Public Function pParseBracket(ByVal v_oStartElm As CCodeFragment, _
                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        Dim oElm As CCodeFragment = v_oStartElm
        While oElm Is Nothing = False
            Dim oBracket As CCodeFragment = pSearchBracket(oElm, v_sFroms, v_sTos)
            While oBracket Is Nothing = False AndAlso _
                v_sFroms.IndexOf(oBracket.Code) < 0
                oElm = oBracket.ElmNext
                oBracket = Nothing
                If oElm Is Nothing Then Exit While
                oBracket = pSearchBracket(oElm, v_sFroms, v_sTos)
            End While
            If oBracket Is Nothing Then Exit While
            If oBracket.ElmNext Is Nothing Then
                oBracket.Code &= " ERROR"
                Exit While
            End If
            '終わりの鍵括弧の抽出
            oElm = pParseBracketSub(oBracket, v_sFroms, v_sTos)
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the matching closer for one opener and restructures the group. Nested openers are
    ''' handled first by recursion, and a closer of the wrong kind is skipped, so "( a ] b )" pairs
    ''' "(" with ")". The enclosed fragments become comma slots or else the opener's children, and
    ''' the closer stays as the opener's next sibling for pModBracket.
    ''' </summary>
    Public Function pParseBracketSub(ByVal oBracketElm As CCodeFragment, _
                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        Dim oElm As CCodeFragment = oBracketElm.ElmNext
        Dim sEndBracket As String = pGetCorrespondBracket(oBracketElm.Code)
        '終わりの鍵括弧の抽出
        Dim oEndBracket As CCodeFragment = pSearchBracket(oElm, v_sFroms, v_sTos)
        While oEndBracket Is Nothing = False
            If v_sTos.IndexOf(oEndBracket.Code) >= 0 Then
                If oEndBracket.Code = sEndBracket Then
                    Exit While
                End If
                oElm = oEndBracket.ElmNext
            Else
                oElm = pParseBracketSub(oEndBracket, v_sFroms, v_sTos)
            End If
            oEndBracket = pSearchBracket(oElm, v_sFroms, v_sTos)
        End While
        ' With no matching closer the group is left as it is, and Nothing stops the caller's pass.
        If oEndBracket Is Nothing Then Return Nothing
        Dim oTmpElm As CCodeFragment = oBracketElm.ElmNext
        ' An empty group such as "()" gets no child; only the opener and closer remain.
        If oBracketElm.ElmNext.Equals(oEndBracket) = False Then
            oTmpElm.RemoveTo(oEndBracket.ElmPre)
            If pMakeCommaNode(oBracketElm, oTmpElm) = False Then
                'カンマ区切りではない場合、ブラケット内容を子要素とする
                oBracketElm.AddChild(oTmpElm)
            End If
        End If
        ' When pChkToChild agrees, opener through closer move under the preceding fragment, so "f"
        ' "(" "x" ")" becomes "f" with children "(" and ")". The walk then resumes at that
        ' fragment's new next sibling.
        If pChkToChild(oBracketElm) Then
            Dim oBracketPre As CCodeFragment = oBracketElm.ElmPre
            oBracketElm.RemoveTo(oEndBracket)
            oBracketPre.AddChild(oBracketElm)

            oElm = oBracketPre.ElmNext
        Else
            oElm = oEndBracket.ElmNext
        End If
        Return oElm
    End Function
    ''' <summary>
    ''' 鍵括弧を探す
    ''' </summary>
    ''' <param name="v_oStartElm">開始要素</param>
    Private Function pSearchBracket(ByVal v_oStartElm As CCodeFragment, _
                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment
        ' Only single-character fragments in OTHER mode count, so brackets inside quoted text,
        ' comments or longer tokens are never matched.
        Dim oElm As CCodeFragment = v_oStartElm
        Dim sTarget = v_sFroms & v_sTos
        While oElm Is Nothing = False
            If oElm.Mode = CCodeFragment.EMode.OTHER Then
                Dim sCode As String = oElm.Code
                If sCode.Length = 1 Then
                    If sTarget.IndexOf(sCode) >= 0 Then
                        Return oElm
                    End If
                End If
            End If
            oElm = oElm.ElmNext
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps an opening bracket to its closer; any other text gives an empty string.
    ''' </summary>
    Private Function pGetCorrespondBracket(ByVal v_FromBracket As String) As String
        Dim ToBracket As String = ""
        Select Case v_FromBracket
            Case "{"
                ToBracket = "}"
            Case "("
                ToBracket = ")"
            Case "["
                ToBracket = "]"
        End Select
        Return ToBracket
    End Function
    ''' <summary>
    ''' Decides whether a bracket group belongs to the fragment before it, which must start with a
    ''' letter, "_", ")" or "&gt;". "[" always attaches. "(" attaches unless that fragment already
    ''' has children or is else or case. "{" attaches when that fragment's children end in ")", or
    ''' to else, try, catch or finally. So "a [ i ]" puts "[" under "a", while "return ( x )" keeps
    ''' the group separate.
    ''' </summary>
    Private Function pChkToChild(ByVal v_oBracketElm As CCodeFragment) As Boolean
        If v_oBracketElm.ElmPre Is Nothing Then Return False
        Dim bRet As Boolean = False
        Dim oPreElm As CCodeFragment = v_oBracketElm.ElmPre
        'Return (hoge() ...) とはしないのでreturnの場合はChildにしない
        If oPreElm.Code.ToLower = "return" Then Return False
        Dim cLastWord As Char = oPreElm.Code(0)
        If Char.IsLetter(cLastWord) Or _
            CStr(cLastWord) = "_" Or _
            CStr(cLastWord) = ")" Or _
            CStr(cLastWord) = ">" Then
            Select Case v_oBracketElm.Code
                Case "["
                    bRet = True
                Case "("
                    ' Exit Function returns False here.
                    If oPreElm.HasChild OrElse _
                        (oPreElm.Code = "else" Or _
                        oPreElm.Code = "case") Then Exit Function 'Callの場合

                    If CStr(cLastWord) = ")" Then
                        'pre==ifの場合, pre.ElmChild.HasNext=True, pre.ElmChild.SubPointer.length=0ならばif (hoge) (hago) とはしないので、
                        'Then条件のif文が次に来ている場合だけTrue
                        Dim oPreChild As CCodeFragment = oPreElm.ElmPre.ElmChild
                        If oPreChild.Pointer.Length > 0 AndAlso _
                            oPreChild.HasNext = False Then
                            bRet = True
                        End If
                    Else
                        bRet = True
                    End If
                Case "{"
                    If oPreElm.HasChild Then
                        If oPreElm.ElmChild.GetNextEnd.Code = ")" Then
                            '最後の要素が)であればif(hoge) {...}でOK
                            bRet = True
                        End If
                    ElseIf oPreElm.Code = "else" Then
                        bRet = True
                    ElseIf oPreElm.Code = "try" Then
                        bRet = True
                    ElseIf oPreElm.Code = "catch" Then
                        bRet = True
                    ElseIf oPreElm.Code = "finally" Then
                        bRet = True
                    End If
            End Select
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Finds the closer for one bracket kind by searching only that pair's characters after the
    ''' opener, skipping each nested opener of the same kind through pSearchEndByStartBracket;
    ''' Nothing when the list runs out first.
    ''' </summary>
    Private Function pSearchEndBracket(ByVal v_oBracketFrom As CCodeFragment, _
                                        ByVal v_sFrom As String, ByVal v_sTo As String) As CCodeFragment
        Dim oEnd As CCodeFragment = pSearchBracket(v_oBracketFrom.ElmNext, v_sFrom, v_sTo)
        If oEnd Is Nothing Then Return Nothing
        While oEnd.Code = v_sFrom
            '子を飛ばす
            oEnd = pSearchEndByStartBracket(oEnd, v_sFrom, v_sTo)
            If oEnd Is Nothing Then Return Nothing
            oEnd = pSearchBracket(oEnd.ElmNext, v_sFrom, v_sTo)
            If oEnd Is Nothing Then Return Nothing
        End While
        Return oEnd

    End Function
    ''' <summary>
    ''' Returns Nothing when given a closing bracket; otherwise looks up its closer and searches for
    ''' it.
    ''' </summary>
    Private Function pSearchEndByStartBracket(ByVal v_oBracketStart As CCodeFragment, _
                                            ByVal v_sFroms As String, ByVal v_sTos As String) As CCodeFragment

        If v_sTos.IndexOf(v_oBracketStart.Code) >= 0 Then Return Nothing
        Dim sEndBracket As String = pGetCorrespondBracket(v_oBracketStart.Code)
        Return pSearchEndBracket(v_oBracketStart, v_oBracketStart.Code, sEndBracket)
    End Function
#Region "初期パース"
    ''' <summary>
    ''' Produces the flat first-pass list for each line, keeping comments, quoted text and directive
    ''' lines as whole fragments. Its EMode values label the scanner's state, and fragments are
    ''' created with the value cast to CCodeFragment.EMode.
    ''' </summary>
    Private Class CFirstParse
        Public Enum EMode
            COMMENT_LINE
            COMMENT_MULTI
            QUART_SINGLE
            QUART_DOUBLE
            OTHER
        End Enum
        Private m_sLineComment As String = "//"
        Private m_sMultiCommentStart As String = "/*"
        Private m_sMultiCommentEnd As String = "*/"
        Public Sub New()
        End Sub
        Public Function Parse(ByVal v_sCode As String) As CCodeFragment
            Dim oRet As CCodeFragment = Nothing
            Dim oStrCon As Util.CList = Util.CSrchRep.GetStringConts(v_sCode)
            Dim oElm As CCodeFragment = Nothing
            For i As Integer = 0 To oStrCon.Count - 1
                Dim sSub As String = ""
                If oElm Is Nothing = False Then '直前のコードを調査
                    Dim sLastLine As String
                    Select Case oElm.Mode
                        Case CCodeFragment.EMode.COMMENT
                            sLastLine = oElm.Code
                            If sLastLine.Substring(0, 2) = m_sMultiCommentStart AndAlso _
                                sLastLine.Substring(sLastLine.Length - 2, 2) <> m_sMultiCommentEnd Then

                                Dim sLine As String
                                Dim sToEnd As String
                                While i < oStrCon.Count
                                    sLine = CStr(oStrCon(i))
                                    If sLine.Trim.Length > 0 Then
                                        sToEnd = pGetStrTo(sLine, m_sMultiCommentEnd, 0)
                                        oElm.Code &= vbCrLf & sToEnd
                                        If sToEnd.Length > 1 AndAlso sToEnd.Substring(sToEnd.Length - 2, 2) = m_sMultiCommentEnd Then
                                            sSub = sLine.Substring(sToEnd.Length)
                                            If sSub.Length = 0 Then
                                                i += 1
                                            End If
                                            Exit While
                                        End If
                                    End If
                                    i += 1
                                End While
                                If i >= oStrCon.Count Then
                                    Exit For
                                End If
                            End If
                        Case CCodeFragment.EMode.QUART, CCodeFragment.EMode.DIRECTIVE
                            ' Each trailing "\" is dropped and the next entry appended after
                            ' trimming. For a quoted fragment, once no "\" remains, the text is
                            ' cut after the last quote of the same kind as its first character,
                            ' and the rest goes to sSub to be parsed as code.
                            If oElm.Code.EndsWith("\") Then
                                sLastLine = oElm.Code
                                While sLastLine.EndsWith("\")
                                    sLastLine = sLastLine.Substring(0, sLastLine.Length - 1)
                                    If i >= oStrCon.Count Then Exit While
                                    sLastLine &= oStrCon(i)
                                    sLastLine = sLastLine.Trim
                                    i += 1
                                    If sLastLine.EndsWith("\") = False And oElm.Mode = CCodeFragment.EMode.QUART Then
                                        Dim iCommentPos As Integer = -1
                                        For j As Integer = sLastLine.Length - 1 To 0 Step -1
                                            Dim c As Char = sLastLine(j)
                                            If sLastLine.StartsWith("'") Then
                                                If CStr(c) = "'" Then
                                                    iCommentPos = j
                                                    Exit For
                                                End If
                                            Else
                                                If CStr(c) = """" Then
                                                    iCommentPos = j
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        sSub = sLastLine.Substring(iCommentPos + 1)
                                        sLastLine = sLastLine.Substring(0, iCommentPos + 1)
                                    End If
                                End While
                                oElm.Code = sLastLine
                            End If
                    End Select
                End If
                ' Without leftover text from the checks above, the whole current entry is parsed;
                ' blank entries add nothing.
                If sSub.Length = 0 Then sSub = CStr(oStrCon(i))
                If sSub.Trim.Length > 0 Then
                    Dim oNew As CCodeFragment = ParseSub(sSub, i)
                    If oRet Is Nothing Then
                        oRet = oNew
                    End If
                    If oElm Is Nothing = False Then
                        oElm.ElmNext = oNew
                        oNew.ElmPre = oElm
                    End If
                    ' oElm tracks the tail of the chain, so the next entry links after the last
                    ' fragment ParseSub produced.
                    oElm = oNew.GetNextEnd
                End If
            Next
            If oRet Is Nothing = True Then
                oRet = MakeNextNode(Nothing, "", CMakeFragment.CFirstParse.EMode.OTHER, 0)
                Return oRet
            End If
            Return oRet
        End Function
        Public Function ParseSub(ByVal v_sCode As String, ByVal v_iLineNo As Integer) As CCodeFragment
            'この時点では単一行
            'プリプロセッサは行分断なし
            Dim sCode As String = v_sCode.Trim
            If CStr(sCode(0)) = "#" Or _
                sCode.StartsWith("import ") Then
                'コメントは終端だけコメントとする
                Dim iPos As Integer = sCode.IndexOf(m_sMultiCommentStart)
                If iPos > 0 Then
                    Dim sInnerCmt As String = pGetStrTo(sCode, m_sMultiCommentEnd, iPos)
                    While sInnerCmt.Substring(sInnerCmt.Length - 2, 2) = m_sMultiCommentEnd
                        'コメント
                        'コメント後ろ
                        Dim sPost As String = sCode.Substring(iPos + sInnerCmt.Length)
                        'コメント前
                        sCode = sCode.Substring(0, iPos) & sPost
                        iPos = sCode.IndexOf(m_sMultiCommentStart)
                        If iPos < 0 Then Return MakeNextNode(Nothing, sCode, CMakeFragment.CFirstParse.EMode.QUART_SINGLE, v_iLineNo)
                        sInnerCmt = pGetStrTo(sCode, m_sMultiCommentEnd, iPos)
                    End While
                    Dim sBodyCmt As String = sCode.Substring(iPos)
                    sCode = sCode.Substring(0, iPos)
                    Dim oRet As CCodeFragment = _
                        MakeNextNode(Nothing, sCode, CMakeFragment.CFirstParse.EMode.QUART_SINGLE, v_iLineNo)

                    Dim oTmp As CCodeFragment = ParseSub(sBodyCmt, v_iLineNo)
                    oRet.ElmNext = oTmp
                    oTmp.ElmPre = oRet
                    Return oRet
                Else
                    Return MakeNextNode(Nothing, sCode, CMakeFragment.CFirstParse.EMode.QUART_SINGLE, v_iLineNo)
                End If

            End If
            Dim oStartElm As CCodeFragment = Nothing
            Dim oCurElm As CCodeFragment = Nothing
            Dim eCurMode As CMakeFragment.CFirstParse.EMode = CFirstParse.EMode.OTHER
            Dim sCharGroup As String = ""

            ' Characters collect in sCharGroup until a comment or quote starts. The pending text
            ' is then emitted as a code fragment, the special section is read whole, and i jumps
            ' past it.
            For i As Integer = 0 To v_sCode.Length - 1
                Dim s As String = v_sCode.Substring(i, 1)
                Dim sTwoChar As String = s
                If i + 1 < v_sCode.Length Then
                    sTwoChar = v_sCode.Substring(i, 2)
                End If

                Dim eMode As CCodeFragment.EMode = CCodeFragment.EMode.OTHER
                eCurMode = CFirstParse.EMode.OTHER
                If sTwoChar = m_sLineComment Then
                    eCurMode = CFirstParse.EMode.COMMENT_LINE
                    eMode = CCodeFragment.EMode.COMMENT
                ElseIf sTwoChar = m_sMultiCommentStart Then
                    eCurMode = CFirstParse.EMode.COMMENT_MULTI
                    eMode = CCodeFragment.EMode.COMMENT
                Else
                    If s = """" Then
                        eCurMode = CMakeFragment.CFirstParse.EMode.QUART_DOUBLE
                        eMode = CCodeFragment.EMode.QUART
                    ElseIf s = "'" Then
                        eCurMode = CMakeFragment.CFirstParse.EMode.QUART_SINGLE
                        eMode = CCodeFragment.EMode.QUART
                    End If
                End If
                If eCurMode = CFirstParse.EMode.OTHER Then
                    sCharGroup &= s
                Else
                    If sCharGroup.Trim.Length > 0 Then
                        oCurElm = MakeNextNode(oCurElm, sCharGroup, CFirstParse.EMode.OTHER, v_iLineNo)
                        If oStartElm Is Nothing Then
                            oStartElm = oCurElm
                        End If
                    End If
                    sCharGroup = ""

                    Dim bReturn As Boolean = False
                    Select Case eCurMode
                        Case CFirstParse.EMode.COMMENT_LINE
                            'コメントを残す
                            sCharGroup = v_sCode.Substring(i)
                            bReturn = True
                        Case CFirstParse.EMode.COMMENT_MULTI
                            'コメントを残す
                            sCharGroup = pGetStrTo(v_sCode, m_sMultiCommentEnd, i)
                            If sCharGroup.Substring(sCharGroup.Length - 2, 2) = m_sMultiCommentEnd Then
                                bReturn = True
                            End If
                        Case CFirstParse.EMode.QUART_SINGLE, CFirstParse.EMode.QUART_DOUBLE
                            'クォーテーション区間パース
                            Dim sQuart As String = "'"
                            If eCurMode = CFirstParse.EMode.QUART_DOUBLE Then
                                sQuart = """"
                            End If
                            Dim sQuartCodeSub As String = s & pGetStrTo(v_sCode, sQuart, i + 1)
                            sCharGroup &= sQuartCodeSub

                    End Select
                    'コメントアウトだけして、コード部分が無い場合はスルー
                    If bReturn AndAlso oCurElm Is Nothing Then bReturn = False
                    ' A line comment, or a block comment closed on the same line, that follows
                    ' code is stored as the SubComment of the last code fragment instead of
                    ' becoming a node.
                    If bReturn Then
                        oCurElm.SubComment = sCharGroup
                    Else
                        oCurElm = MakeNextNode(oCurElm, sCharGroup, CType(eMode, CMakeFragment.CFirstParse.EMode), v_iLineNo)
                    End If
                    If oStartElm Is Nothing Then
                        oStartElm = oCurElm
                    End If

                    ' The For adds one more, so i lands on the first character after the consumed
                    ' section.
                    i += sCharGroup.Length - 1
                    sCharGroup = ""
                End If
            Next
            ' Text left after the last special section becomes the final code fragment.
            If sCharGroup.Trim.Length > 0 Then
                oCurElm = MakeNextNode(oCurElm, sCharGroup, CFirstParse.EMode.OTHER, v_iLineNo)
                If oStartElm Is Nothing Then
                    oStartElm = oCurElm
                End If
            End If
            Return oStartElm
        End Function
        ''' <summary>
        ''' Creates a fragment linked in both directions after v_oCurElm, when one is given, with a
        ''' line number one above the zero-based index passed in.
        ''' </summary>
        Public Function MakeNextNode(ByVal v_oCurElm As CCodeFragment, ByVal v_sCode As String, _
                                    ByVal v_eMode As CMakeFragment.CFirstParse.EMode, _
                                    ByVal v_iLineNo As Integer) As CCodeFragment
            Dim oNext As New CCodeFragment(v_sCode, CType(v_eMode, CCodeFragment.EMode))
            oNext.ElmPre = v_oCurElm
            oNext.LineNo = v_iLineNo + 1
            If v_oCurElm Is Nothing = False Then
                v_oCurElm.ElmNext = oNext
            End If
            Return oNext
        End Function
#Region "Utility"
        ''' <summary>
        ''' Finds the next line break from v_iStart, trying Environment.NewLine, then CR LF, then LF
        ''' alone; -1 when none is found.
        ''' </summary>
        Public Shared Function IndexOfNewLine(ByVal v_sCode As String, _
                                            ByVal v_iStart As Integer) As Integer

            Dim iIdx As Integer = v_sCode.IndexOf(Environment.NewLine, v_iStart)
            If iIdx < 0 Then iIdx = v_sCode.IndexOf(vbCrLf, v_iStart)
            If iIdx < 0 Then iIdx = v_sCode.IndexOf(vbLf, v_iStart)
            Return iIdx
        End Function

        ''' <summary>
        ''' Text from v_iStart up to, but not including, the next line break, or to the end; empty
        ''' when v_iStart is past the end.
        ''' </summary>
        Public Shared Function GetToLineEnd(ByVal v_sCode As String, _
                                            ByVal v_iStart As Integer) As String

            If v_iStart >= v_sCode.Length Then Return ""
            Dim iIdx As Integer = IndexOfNewLine(v_sCode, v_iStart)
            If iIdx < 0 Then Return v_sCode.Substring(v_iStart)
            Return v_sCode.Substring(v_iStart, iIdx - v_iStart)
        End Function

        ''' <summary>
        ''' Hands every line that starts with "#" after trimming, with "\" continuations joined, to
        ''' pAnalyze so its names are registered. Text without "#if" is skipped at once. Both paths
        ''' give False.
        ''' </summary>
        Public Shared Function GetSwitch(ByVal v_sCode As String, ByVal v_lstSwitchingHash As Util.CHash) As Boolean
            If v_sCode.IndexOf("#if") < 0 Then Return False
            Dim oStrCon As Util.CList = Util.CSrchRep.GetStringConts(v_sCode)
            For i As Integer = 0 To oStrCon.Count - 1
                Dim sLine As String = CStr(oStrCon(i))
                sLine = sLine.Trim
                If sLine.StartsWith("#") = False Then Continue For
                While sLine.EndsWith("\")
                    sLine = sLine.Substring(0, sLine.Length - 1)
                    If i >= oStrCon.Count Then Exit While
                    i += 1
                    sLine &= oStrCon(i)
                    sLine = sLine.Trim
                End While
                pAnalyze(sLine, v_lstSwitchingHash)
            Next
        End Function
        ''' <summary>
        ''' Registers the names a conditional directive tests, after cutting trailing comments.
        ''' "ifdef" and "ifndef" are checked before "if" because they also start with "if"; their
        ''' name is the rest of the line. For "if" and "elif" the condition is parsed with
        ''' MakeFragment, and each "defined(NAME)" adds NAME. Other directives are ignored.
        ''' </summary>
        Private Shared Sub pAnalyze(ByVal v_sCond As String, ByVal v_lstSwitchingHash As Util.CHash)
            Dim sLine As String = v_sCond.Substring(1)
            Dim sCmtPt As String = "/*"
            Dim i As Integer = sLine.IndexOf(sCmtPt)
            If i > 0 Then
                sLine = sLine.Substring(0, i)
                sLine = sLine.Trim
            End If

            Dim sLinCmtPt As String = "//"
            i = sLine.IndexOf(sLinCmtPt)
            If i > 0 Then
                sLine = sLine.Substring(0, i)
                sLine = sLine.Trim
            End If

            Dim sDefVal As String = ""
            Dim bIsIfCond As Boolean = False
            If sLine.StartsWith("ifdef") Then
                sDefVal = sLine.Substring(5).Trim
                pAddToSwitchingHashByDefVal(v_lstSwitchingHash, sDefVal)
            ElseIf sLine.StartsWith("ifndef") Then
                sDefVal = sLine.Substring(6).Trim
                pAddToSwitchingHashByDefVal(v_lstSwitchingHash, sDefVal)
            ElseIf sLine.StartsWith("if") Then
                bIsIfCond = True
                sLine = sLine.Substring(2).Trim
            ElseIf sLine.StartsWith("elif") Then
                sLine = sLine.Substring(4).Trim
                bIsIfCond = True
            Else
                Exit Sub
            End If
            Dim iPos As Integer = sLine.IndexOf("//")
            If iPos > 0 Then
                sLine = sLine.Substring(0, iPos)
            End If
            iPos = sLine.IndexOf("/*")
            If iPos > 0 Then
                sLine = sLine.Substring(0, iPos)
            End If
            If bIsIfCond Then
                'defined(fefe)
                'defined fefe
                Dim oFrag As CCodeFragment = CMakeFragment.MakeFragment(sLine)
                Dim bDefined As Boolean = False
                ' Without parentheses, as in "#if defined X", "defined" gets no child, so the full
                ' text "defined X" is registered; a plain "#if FOO" registers "FOO".
                While oFrag Is Nothing = False
                    If oFrag.HasChild AndAlso _
                        oFrag.Code = "defined" Then
                        bDefined = True
                        sDefVal = oFrag.ElmChild.Code
                        ' defined(X) parses as "defined" with child "(", whose own child is "X"; a
                        ' "(" with no content stops the scan and falls back to the whole
                        ' condition.
                        If sDefVal = "(" Then
                            If oFrag.ElmChild.HasChild Then
                                sDefVal = oFrag.ElmChild.ElmChild.Code
                            Else
                                bDefined = False
                                Exit While
                            End If
                        End If
                        pAddToSwitchingHashByDefVal(v_lstSwitchingHash, sDefVal)
                    End If
                    oFrag = oFrag.ElmNext
                End While
                If bDefined = False Then
                    sDefVal = sLine
                    pAddToSwitchingHashByDefVal(v_lstSwitchingHash, sDefVal)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Numeric conditions such as "0" or "1" are not registered; other text is passed to
        ''' AddWithKeychk together with False.
        ''' </summary>
        Private Shared Sub pAddToSwitchingHashByDefVal(ByVal v_lstSwitchingHash As Util.CHash, ByVal v_sTarget As String)
            If Util.CCommon.IsNum(v_sTarget) Then Return
            v_lstSwitchingHash.AddWithKeychk(False, v_sTarget)
        End Sub
        ''' <summary>
        ''' Returns text from v_iStart through the end of the first v_sTarget, or to the end of the
        ''' string when it is absent; empty when v_iStart is past the end. When a backslash appears
        ''' from v_iStart on, the position is looked up again character by character: each backslash
        ''' flips an escape flag, so "\\" cancels itself, and an unescaped target ends the search.
        ''' </summary>
        Private Function pGetStrTo(ByVal v_sCode As String, ByVal v_sTarget As String, _
                                    ByVal v_iStart As Integer) As String

            If v_iStart >= v_sCode.Length Then Return ""
            Dim iPos As Integer = v_sCode.IndexOf(v_sTarget, v_iStart)
            If iPos < 0 Then Return v_sCode.Substring(v_iStart)
            If iPos > 0 And v_sCode.IndexOf("\", v_iStart) >= 0 Then
                Dim bIsEsc As Boolean = False
                For i As Integer = v_iStart To v_sCode.Length - 1
                    If pIsEsc(v_sCode, i) Then
                        If bIsEsc Then
                            bIsEsc = False
                        Else
                            bIsEsc = True
                        End If
                    Else
                        If CStr(v_sCode.Chars(i)) = v_sTarget Then
                            If bIsEsc = False Then
                                iPos = i
                                Exit For
                            End If
                        End If
                        bIsEsc = False
                    End If

                Next
            End If
            Return v_sCode.Substring(v_iStart, iPos + v_sTarget.Length - v_iStart)
        End Function
        ''' <summary>
        ''' True when the character before v_iIdx is not a backslash, or when the two characters
        ''' before it are both backslashes.
        ''' </summary>
        Private Function pIsEnd(ByVal v_sCode As String, ByVal v_iIdx As Integer) As Boolean
            If pIsEsc(v_sCode, v_iIdx - 1) = False Then Return True
            If pIsEsc(v_sCode, v_iIdx - 2) Then Return True
            Return False
        End Function
        ''' <summary>
        ''' True only for a non-negative index that holds a backslash.
        ''' </summary>
        Private Function pIsEsc(ByVal v_sCode As String, ByVal v_iIdx As Integer) As Boolean
            If v_iIdx >= 0 = False Then Return False
            If v_sCode(v_iIdx) <> "\" Then Return False
            Return True

        End Function
        ''' <summary>
        ''' The character after v_iCur as a string, or empty at the end of the text.
        ''' </summary>
        Private Function pNext(ByVal v_sCode As String, ByVal v_iCur As Integer) As String
            If v_iCur + 1 >= v_sCode.Length Then Return ""
            Return CStr(v_sCode(v_iCur + 1))
        End Function
#End Region
    End Class
#End Region
End Class
