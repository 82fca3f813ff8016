' Models tokenized source code as a tree of fragments. Each fragment holds one token in Code plus
' a Mode. It is linked to its siblings through ElmPre/ElmNext, a doubly linked chain, and to
' nested content through ElmChild, whose chain head points back through ElmParent. Search methods
' walk a chain and may descend into child chains. The editing methods (MakeNext, AddNext,
' AddChild, Remove, RemoveTo, Replace, DivideBy, NextToChild) relink nodes in place. The GetCode
' family rebuilds text and re-adds the closing brackets that the tree does not store as nodes.
' Delete and DeleteAll unlink and clear nodes and update shared debug counters, which InitCurState
' resets and ViewCurState displays.
Imports System.Text
Imports Util

Public Class CCodeFragment
    Public Enum EMode
        COMMENT
        QUART
        DIRECTIVE
        SWITCH
        OTHER
    End Enum

    ''' <summary>
    ''' Sibling links of the chain this fragment belongs to; the editing methods below set both
    ''' sides of each link they change, so a chain can be walked in either direction.
    ''' </summary>
    Public ElmPre As CCodeFragment
    Public ElmNext As CCodeFragment
    ''' <summary>
    ''' Set on the head of a child chain and on chains attached through AddChild; GetParent reaches
    ''' it by first walking back to the chain head.
    ''' </summary>
    Public ElmParent As CCodeFragment
    Public ElmChild As CCodeFragment
    Public Code As String = ""
    ''' <summary>
    ''' Stays -1 until assigned; MakeNext and DivideBy copy it to the fragments they create.
    ''' </summary>
    Public LineNo As Integer = -1
    Public Mode As EMode = EMode.OTHER
    ''' <summary>
    ''' Argument strings attached to this fragment; AddSubCode skips blank entries, and SubCode
    ''' joins the entries.
    ''' </summary>
    Public SubCodeList As CList = New CList()
    ''' <summary>
    ''' After AddCommaNodeInit, each slot holds either a String (a plain token) or a CCodeFragment
    ''' (anything with structure); pGetCommaCodeByFrag handles both.
    ''' </summary>
    Public CommaNodes() As Object
    Public IsCommaNode As Boolean = False
    ''' <summary>
    ''' Next free slot in CommaNodes; AddCommaNodeInit resets it to zero.
    ''' </summary>
    Private m_iCurCommaNodeIdx As Integer = 0
    Public Pointer As String = ""
    Public SubOperatorBef As String = "" ' + -
    Public SubOperatorAft As String = "" ' ++ --
    ''' <summary>
    ''' A non-Nothing SubChild is what makes IsSpecialName true; Delete also deletes it.
    ''' </summary>
    Public SubChild As CCodeFragment = Nothing

    Public SubComment As String = ""

    ''' <summary>
    ''' Makes DbgDeletedCnt count each object once, even if Delete runs more than once on it.
    ''' </summary>
    Private m_bDelFlag As Boolean = False

    ' デバッグ用に、どの程度生成されていれば、解放されているか程度を
    ' 手早く参照するための変数。不要時は.削除可能
    ' それほど負担にはならないはず。
    Public Shared DbgCreatedCnt As Integer = 0
    Public Shared DbgDeletedCnt As Integer = 0
    Public Shared DbgDelCallCnt As Integer = 0
    Public Shared DbgDelDoneCnt As Integer = 0
    ''' <summary>
    ''' Fragments created minus fragments deleted, e.g. 10 created and 7 deleted gives 3 still
    ''' alive.
    ''' </summary>
    Public Shared Function CreateCnt() As Integer
        Return DbgCreatedCnt - DbgDeletedCnt
    End Function

    Public Shared Sub InitCurState()
        DbgDelCallCnt = 0
        DbgDelDoneCnt = 0
        DbgCreatedCnt = 0
        DbgDeletedCnt = 0
    End Sub
    Public Shared Sub ViewCurState()
        MsgBox("DbgDelCallCnt = " & DbgDelCallCnt & vbCrLf &
               "DbgDelDoneCnt = " & DbgDelDoneCnt & vbCrLf &
               "DbgCreateCnt = " & DbgCreatedCnt & vbCrLf &
               "DbgDeleted = " & DbgDeletedCnt & vbCrLf &
               "DbgValidCnt = " & CreateCnt())

    End Sub


    ' メソッド引数から得たコードを格納します。
    Public ReadOnly Property SubCode As String
        Get
            ' Each entry is prefixed with a space, so {"a","b"} yields " a b"; an empty list
            ' yields "".
            Dim sReturn As String = ""

            For Each sCode As String In Me.SubCodeList
                sReturn &= " " & sCode
            Next
            Return sReturn
        End Get
    End Property
    Public Function IsSpecialName() As Boolean
        If Not (Me.SubChild Is Nothing) Then
            Return True
        End If
        Return False
    End Function

    Public Function HasBlank() As Boolean
        If Me.Code.Contains(" ") Then
            Return True
        Else
            If Me.Code.Contains(vbTab) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function HasStrToEnd(v_sStr As String) As Boolean

        ' Only fragments from this one to the chain's last node are searched, and only OTHER-mode
        ' ones.
        If (Me.FindNodeByStr(v_sStr, Me.GetNextEnd()) IsNot Nothing) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Substring match on OTHER-mode fragments, starting at Me. A match on v_oElmTo itself is still
    ''' returned, because the match test runs before the end test. Returns Nothing when the chain
    ''' ends or v_oElmTo is reached first.
    ''' </summary>
    Public Function FindNodeByStr(
        v_sStr As String,
        v_oElmTo As CCodeFragment) As CCodeFragment

        Dim oCurFrag As CCodeFragment = Me
        Do While (oCurFrag IsNot Nothing)
            With oCurFrag
                If ((.Mode = EMode.OTHER) AndAlso
                    (.Code.Contains(v_sStr))) Then
                    Return oCurFrag
                ElseIf (.Equals(v_oElmTo)) Then
                    Return Nothing
                End If
            End With
            oCurFrag = oCurFrag.ElmNext
        Loop
        Return Nothing
    End Function


    ''' <summary>
    ''' Depth-first search. A fragment's child chain is searched only when that fragment is OTHER
    ''' mode and does not match itself. Next siblings are then searched recursively, so recursion
    ''' depth grows with chain length.
    ''' </summary>
    Public Function FindStrInCodeByChildAndNext(v_sStr As String) As CCodeFragment
        Dim oResult As CCodeFragment

        If Me.Mode = EMode.OTHER Then
            If Me.Code.IndexOf(v_sStr) >= 0 Then
                Return Me
            Else
                If (Me.ElmChild IsNot Nothing) Then
                    oResult = Me.ElmChild.FindStrInCodeByChildAndNext(v_sStr)
                    If (oResult IsNot Nothing) Then
                        Return oResult
                    End If
                End If
            End If
        End If
        If (Me.ElmNext IsNot Nothing) Then
            oResult = Me.ElmNext.FindStrInCodeByChildAndNext(v_sStr)
            If (oResult IsNot Nothing) Then
                Return oResult
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Walks the sibling chain iteratively and returns the first fragment that
    ''' GetByModeByChildAndNextSub yields for any sibling.
    ''' </summary>
    Public Function GetByModeByChildAndNext(v_eMode As EMode) As CCodeFragment

        Dim oResult As CCodeFragment
        Dim oCur As CCodeFragment

        oResult = Me.GetByModeByChildAndNextSub(v_eMode)
        If (oResult IsNot Nothing) Then
            Return oResult
        End If
        oCur = Me.ElmNext
        Do While (oCur IsNot Nothing)
            oResult = oCur.GetByModeByChildAndNextSub(v_eMode)
            If (oResult IsNot Nothing) Then
                Return oResult
            End If
            oCur = oCur.ElmNext
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Me on a mode match; otherwise it searches the child chain. Children of COMMENT
    ''' fragments are never entered.
    ''' </summary>
    Public Function GetByModeByChildAndNextSub(v_eMode As EMode) As CCodeFragment

        Dim oResult As CCodeFragment

        If Me.Mode = v_eMode Then
            Return Me
        Else

            If Me.Mode <> EMode.COMMENT Then
                If (Me.ElmChild IsNot Nothing) Then
                    oResult = Me.ElmChild.GetByModeByChildAndNext(v_eMode)
                    If (oResult IsNot Nothing) Then
                        Return oResult
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

    Public Function HasChild() As Boolean

        If (Me.ElmChild Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function HasNext() As Boolean

        If (Me.ElmNext Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function

    ' Nextの Code を保有します。
    Public Function NextCode() As String
        If (Me.HasNext()) Then
            Return Me.ElmNext.Code
        End If
        Return ""
    End Function
    Public Function ChildCode() As String
        If (Me.HasChild) Then
            Return Me.ElmChild.Code
        End If
        Return ""
    End Function

    ' 本インスタンスから、末尾までの Code を空白区切りで連結します。
    Public Function GetCodeToEnd() As String
        Dim sBuf As StringBuilder = New StringBuilder()
        Dim oCurFrag As CCodeFragment = Me

        Do While (oCurFrag IsNot Nothing)
            If (sBuf.Length > 0) Then
                sBuf.Append(" ")
            End If
            sBuf.Append(oCurFrag.Code)
            oCurFrag = oCurFrag.ElmNext
        Loop
        Return sBuf.ToString
    End Function

    ' 本インスタンスから、末尾までの Code を区切りなしで連結します。
    ' vbTab や Blank はそのままになります。
    Public Function GetCodeToEndWithoutBlank() As String

        Dim oSb As StringBuilder = New StringBuilder()
        Dim oCur As CCodeFragment = Me

        Do While (oCur IsNot Nothing)
            oSb.Append(oCur.Code)
            oCur = oCur.ElmNext
        Loop
        Return oSb.ToString
    End Function


    ''' <summary>
    ''' Each fragment's child chain is written right after it, followed by the closing bracket for
    ''' "(" or "[", since those brackets are stored as parents of their contents. For example, "f"
    ''' followed by "(" with child "x" gives "f(x)". "{" is not closed here.
    ''' </summary>
    Public Function GetCodeToEndWithoutBlankWithChild() As String

        Dim oSb As StringBuilder = New StringBuilder()
        Dim oCur As CCodeFragment = Me

        Do While (oCur IsNot Nothing)
            oSb.Append(oCur.Code)
            If (oCur.HasChild) Then
                oSb.Append(oCur.ElmChild.GetCodeToEndWithoutBlankWithChild())
            End If

            Select Case oCur.Code
                Case "("
                    oSb.Append(")")
                Case "["
                    oSb.Append("]")
            End Select
            oCur = oCur.ElmNext
        Loop
        Return oSb.ToString
    End Function
    ''' <summary>
    ''' Returns Me when there is no next fragment.
    ''' </summary>
    Public Function GetNextEnd() As CCodeFragment
        Dim oCur As CCodeFragment = Me
        Dim oNext As CCodeFragment = Me.ElmNext

        Do While (oNext IsNot Nothing)
            oCur = oNext
            oNext = oCur.ElmNext
        Loop
        Return oCur
    End Function
    Public Function GetPrevTop() As CCodeFragment
        If (Me.ElmPre Is Nothing) Then
            Return Me
        Else
            Return Me.ElmPre.GetPrevTop()
        End If
    End Function
    ''' <summary>
    ''' Reads ElmParent from the head of this fragment's sibling chain.
    ''' </summary>
    Public Function GetParent() As CCodeFragment
        Dim oEnd As CCodeFragment = Me.GetPrevTop()
        If (oEnd Is Nothing) Then
            Return Nothing
        Else
            Return oEnd.ElmParent
        End If
    End Function


    ' Me の、次のパーツを
    ' 自分の Child として取り込む。
    Public Sub NextToChild()
        Dim oNext As CCodeFragment = Me.ElmNext
        Dim oChildElm As CCodeFragment = Me.ElmChild

        Me.ElmNext = Nothing
        oNext.ElmPre = Nothing
        If (oChildElm Is Nothing) Then
            oNext.ElmParent = Me
            Me.ElmChild = oNext
        Else
            oChildElm.GetNextEnd().AddNext(oNext)
        End If
    End Sub
    ''' <summary>
    ''' Moves Me's child chain: it is appended to the next sibling's children, or it becomes Me's
    ''' next siblings when Me is last. Me must have a child.
    ''' </summary>
    Public Sub ChildToNextChild()
        Dim oNext As CCodeFragment = Me.ElmNext
        Dim oChild As CCodeFragment = Me.ElmChild

        oChild.ElmParent = Nothing
        If (oNext IsNot Nothing) Then
            If (oNext.ElmChild Is Nothing) Then
                oNext.ElmChild = oChild
                oChild.ElmParent = oNext
            Else
                oNext.ElmChild.GetNextEnd().AddNext(oChild)
            End If
        Else
            Me.ElmNext = oChild
            oChild.ElmPre = Me
        End If
        Me.ElmChild = Nothing
    End Sub
    ''' <summary>
    ''' The next fragment's sub codes and children move onto Me, its Code is dropped, and Delete
    ''' unlinks it. Me must have a next fragment.
    ''' </summary>
    Public Sub MergeNext()

        Dim oNext As CCodeFragment = Me.ElmNext

        For Each sSubCode As String In oNext.SubCodeList
            Me.AddSubCode(sSubCode)
        Next
        If (oNext.HasChild()) Then
            Me.AddChild(oNext.ElmChild)
        End If
        oNext.Delete()
    End Sub

    ''' <summary>
    ''' Prefixes "-" to the next fragment's Code and deletes Me, e.g. a next fragment "5" becomes
    ''' "-5". Callers must continue from the returned fragment, because Me is unlinked.
    ''' </summary>
    Public Function MergeNextAsMinus() As CCodeFragment
        Dim oCurFrag As CCodeFragment
        Dim oNext As CCodeFragment

        oCurFrag = Me
        oNext = Me.ElmNext
        oNext.Code = "-" & oNext.Code
        oCurFrag.Delete()
        Return oNext
    End Function

    ''' <summary>
    ''' Appends a whole chain after the last existing child.
    ''' </summary>
    Public Sub AddChild(v_oChildElm As CCodeFragment)

        Dim oElmChilds As CCodeFragment = Me.ElmChild

        If (oElmChilds Is Nothing) Then
            Me.ElmChild = v_oChildElm
        Else
            oElmChilds.GetNextEnd().AddNext(v_oChildElm)
        End If
        v_oChildElm.ElmParent = Me
    End Sub

    ''' <summary>
    ''' Inserts the whole chain headed by v_oNextElm between Me and Me's old next fragment. The
    ''' Equals check stops the old next from linking to itself when that fragment already ends the
    ''' inserted chain, e.g. when AddNext is given Me's own last-next fragment.
    ''' </summary>
    Public Sub AddNext(v_oNextElm As CCodeFragment)

        Dim oNext As CCodeFragment = Me.ElmNext

        Me.ElmNext = v_oNextElm
        v_oNextElm.ElmPre = Me
        Dim oLastOfNext As CCodeFragment = v_oNextElm.GetNextEnd
        If Not (oLastOfNext.Equals(oNext)) Then
            oLastOfNext.ElmNext = oNext
            If oNext IsNot Nothing Then
                oNext.ElmPre = oLastOfNext
            End If
        End If
    End Sub

    ' sub メソッド等の引数を SubCodeList に登録。
    ' 区切動作はなしでそのまま登録。
    Public Sub AddSubCode(v_sCode As String)

        ' Whitespace-only codes are ignored; v_sCode must not be Nothing.
        If (v_sCode.Trim.Length = 0) Then
            Exit Sub
        End If
        Me.SubCodeList.Add(v_sCode, Nothing)
    End Sub


    ''' <summary>
    ''' Joins Me's neighbours and isolates Me from its siblings only; ElmChild and ElmParent are
    ''' kept. Returns the former next fragment so a caller can keep walking.
    ''' </summary>
    Public Function Remove() As CCodeFragment

        Dim oPre As CCodeFragment = Me.ElmPre
        Dim oNext As CCodeFragment = Me.ElmNext

        If (oPre IsNot Nothing) Then
            oPre.ElmNext = oNext
        End If
        If (oNext IsNot Nothing) Then
            oNext.ElmPre = oPre
        End If
        Me.ElmNext = Nothing
        Me.ElmPre = Nothing
        Return oNext
    End Function

    ''' <summary>
    ''' Cuts the run from Me through v_oToFrag out as a standalone chain. v_oToFrag must be
    ''' reachable from Me through ElmNext.
    ''' </summary>
    Public Sub RemoveTo(v_oToFrag As CCodeFragment)
        Dim oPre As CCodeFragment = Me.ElmPre
        Dim oNext As CCodeFragment = v_oToFrag.ElmNext

        If (oPre IsNot Nothing) Then
            oPre.ElmNext = oNext
        End If
        If (oNext IsNot Nothing) Then
            oNext.ElmPre = oPre
        End If
        Me.ElmPre = Nothing
        v_oToFrag.ElmNext = Nothing
    End Sub

    ''' <summary>
    ''' Unlinks and clears this one fragment but does not delete its children (DeleteAll does).
    ''' SubCodeList becomes Nothing, so the fragment must not be used afterwards.
    ''' </summary>
    Public Overridable Sub Delete()
        Me.Remove()
        Me.ElmNext = Nothing
        Me.ElmPre = Nothing
        Me.ElmChild = Nothing
        Me.ElmParent = Nothing
        If Me.SubCodeList IsNot Nothing Then
            Call Me.SubCodeList.Clear()
        End If
        Me.SubCodeList = Nothing
        If (Me.SubChild IsNot Nothing) Then
            Me.SubChild.Delete()
        End If
        Me.SubChild = Nothing
        Me.CommaNodes = Nothing
        If Not Me.m_bDelFlag Then
            DbgDeletedCnt += 1
        End If
        Me.m_bDelFlag = True
        DbgDelCallCnt += 1
    End Sub

    Public Sub DeleteAll()
        Dim oCur As CCodeFragment

        oCur = Me
        Do While (oCur IsNot Nothing)
            ' Next is saved first because Delete clears ElmNext.
            Dim oNext As CCodeFragment = oCur.ElmNext
            If (oCur.HasChild) Then
                oCur.ElmChild.DeleteAll()
            End If
            oCur.Delete()
            oCur = oNext
        Loop
    End Sub

    ''' <summary>
    ''' The cut range is deleted node by node; ElmChild is cleared first, so child chains are
    ''' detached rather than deleted.
    ''' </summary>
    Public Sub DeleteTo(v_oToFrag As CCodeFragment)

        Me.RemoveTo(v_oToFrag)

        Dim oCur As CCodeFragment = Me
        Dim oNext As CCodeFragment

        Do While (oCur IsNot Nothing)
            oNext = oCur.ElmNext
            oCur.ElmChild = Nothing
            oCur.Delete()
            oCur = oNext
        Loop
    End Sub

    ' Me 本体から、ElmNext を使用し、数を数えます。
    ' ElmChild も計測に含みます。
    Public Function GetCount() As Integer
        Dim iCnt As Integer = 0
        Dim oCurFrag As CCodeFragment = Me

        Do While (oCurFrag IsNot Nothing)
            iCnt += 1
            If (oCurFrag.HasChild) Then
                iCnt += oCurFrag.ElmChild.GetCount
            End If
            oCurFrag = oCurFrag.ElmNext
        Loop
        Return iCnt
    End Function


    ''' <summary>
    ''' The replacement takes Me's place among Me's siblings and receives Me's children and sub
    ''' codes. Me keeps its Code and its own SubCodeList entries.
    ''' </summary>
    Public Sub Replace(v_oReplaceFrag As CCodeFragment)

        Dim oPre As CCodeFragment = Me.ElmPre
        Dim oNext As CCodeFragment = Me.ElmNext

        If (oPre IsNot Nothing) Then
            oPre.ElmNext = v_oReplaceFrag
        End If
        v_oReplaceFrag.ElmPre = oPre
        If (oNext IsNot Nothing) Then
            oNext.ElmPre = v_oReplaceFrag
        End If
        v_oReplaceFrag.ElmNext = oNext
        Me.ElmNext = Nothing
        Me.ElmPre = Nothing
        If (Me.HasChild) Then
            v_oReplaceFrag.AddChild(Me.ElmChild)
            Me.ElmChild = Nothing

        End If
        For Each sSubCode As String In Me.SubCodeList
            v_oReplaceFrag.AddSubCode(sSubCode)

        Next

    End Sub


    ''' <summary>
    ''' Splits at the first occurrence into up to three fragments: text before, the delimiter, text
    ''' after. Returns the delimiter fragment. For example, "a=b" split on "=" gives "a", "=", "b".
    ''' " =b" gives "=", "b", with Me becoming the delimiter. Whitespace-only remainders are
    ''' dropped. Returns Nothing when the delimiter is absent, and Me unchanged when Code equals the
    ''' delimiter.
    ''' </summary>
    Public Function DivideBy(
        v_sDlmt As String) As CCodeFragment

        If (Me.Code = v_sDlmt) Then
            Return Me
        Else
            Dim iIdx As Integer
            Dim sCode As String
            Dim sTmp As String
            Dim oCur As CCodeFragment

            iIdx = Me.Code.IndexOf(v_sDlmt)
            If (iIdx < 0) Then
                Return Nothing
            End If
            sCode = Me.Code.Substring(0, iIdx)
            sTmp = Me.Code.Substring(iIdx + v_sDlmt.Length)
            If (sCode.Trim.Length > 0) Then
                oCur = Me.MakeNext(v_sDlmt, EMode.OTHER)
                Me.Code = sCode
            Else
                oCur = Me
                Me.Code = v_sDlmt
            End If
            If (sTmp.Trim.Length > 0) Then
                oCur.MakeNext(sTmp, EMode.OTHER)
            End If
            Return oCur
        End If
    End Function

    ''' <summary>
    ''' For example, "abcd" split at 2 leaves "ab" in Me and returns a new next fragment "cd";
    ''' v_iIdx must lie between 0 and Code.Length.
    ''' </summary>
    Public Function DivideBy(
        v_iIdx As Integer) As CCodeFragment

        Dim sCode As String
        Dim sTmp As String
        Dim oNext As CCodeFragment

        sCode = Me.Code.Substring(0, v_iIdx)
        sTmp = Me.Code.Substring(v_iIdx)
        oNext = Me.MakeNext(sTmp, EMode.OTHER)
        Me.Code = sCode
        Return oNext
    End Function

    ' 次に要素を追加する。
    Public Function MakeNext(
            v_sCode As String,
            v_eMode As EMode) As CCodeFragment

        Dim oNext As CCodeFragment
        Dim oNextNext As CCodeFragment

        ' The new fragment is inserted between Me and Me's old next fragment.
        oNext = New CCodeFragment(v_sCode, v_eMode)
        oNextNext = Me.ElmNext
        oNext.ElmNext = oNextNext
        If oNextNext IsNot Nothing Then
            oNextNext.ElmPre = oNext
        End If

        Me.ElmNext = oNext
        oNext.ElmPre = Me
        oNext.LineNo = Me.LineNo
        Return oNext
    End Function

    ''' <summary>
    ''' ReDim Preserve keeps entries already stored. This must run before AddCommaNode, and more
    ''' AddCommaNode calls than v_iNodeCnt overflow the array.
    ''' </summary>
    Public Sub AddCommaNodeInit(ByVal v_iNodeCnt As Integer)
        ReDim Preserve Me.CommaNodes(v_iNodeCnt - 1)
        Me.m_iCurCommaNodeIdx = 0
        Me.IsCommaNode = True
    End Sub
    ''' <summary>
    ''' A missing argument is stored as "". A lone token with no children, siblings, comma list or
    ''' SubChild is stored as its Code string. Anything else is stored as the fragment, so GetCode
    ''' can render its structure.
    ''' </summary>
    Public Sub AddCommaNode(v_oNode As CCodeFragment)
        Dim oTarget As Object = Nothing

        If (v_oNode Is Nothing) Then
            oTarget = ""
        Else
            With v_oNode
                If (.HasChild() Or
                   .IsCommaNode Or
                   .IsSpecialName Or
                   (.HasNext)) Then
                    oTarget = v_oNode
                Else
                    oTarget = v_oNode.Code
                End If
            End With
        End If
        Me.CommaNodes(Me.m_iCurCommaNodeIdx) = oTarget
        Me.m_iCurCommaNodeIdx += 1
    End Sub
    ''' <summary>
    ''' Renders from Me through v_oElmTo inclusive; v_oElmTo must be reachable through ElmNext.
    ''' Pieces are space-separated, except after "!", "~" or "." and before ".", "," or "[". For
    ''' example, "f" then "(" with child "x" traces to "f (x)".
    ''' </summary>
    Public Function GetCode(v_oElmTo As CCodeFragment) As String
        Dim oCurFrag As CCodeFragment = Me
        Dim sCode As String
        Dim sAns As String

        sAns = ""
        sCode = ""
        Do
            If Not ((sCode = "!") OrElse
                    (sCode = "~") OrElse
                    (sCode = ".")) Then
                If sAns.Length > 0 Then
                    Select Case oCurFrag.Code
                        Case "."
                        Case ","
                        Case "["
                        Case Else
                            sAns &= " "
                    End Select
                End If
            End If
            ' sCode is later overwritten by rendered child or comma text, so the spacing check on
            ' the next pass looks at the last piece appended.
            sCode = oCurFrag.Code
            If Not (oCurFrag.IsCommaNode) Then
                sAns &= sCode
            End If
            Dim oNode As CCodeFragment
            If (oCurFrag.HasChild()) Then
                oNode = oCurFrag.ElmChild.GetNextEnd()
                sCode = oCurFrag.ElmChild.GetCode(oNode)
                sAns &= sCode
            End If
            ' A comma node's own Code is written only here, after its children, followed by its
            ' argument list.
            If (oCurFrag.IsCommaNode) Then
                sCode = oCurFrag.pGetCommaCodeByFrag()
                sAns &= (oCurFrag.Code & sCode)
            End If
            Select Case oCurFrag.Code
                Case "("
                    sAns &= ")"
                Case "["
                    sAns &= "]"
                Case "{"
                    sAns &= "}"
                Case Else
            End Select
            If (oCurFrag.Equals(v_oElmTo)) Then
                Exit Do
            End If
            oCurFrag = oCurFrag.ElmNext
        Loop
        Return sAns
    End Function
    ''' <summary>
    ''' Joins the stored arguments with ", ", e.g. {"x","y"} gives "x, y". Nested comma nodes expand
    ''' recursively; other fragments render through GetCode to the end of their chain.
    ''' </summary>
    Protected Function pGetCommaCodeByFrag() As String
        Dim sAns As String = ""

        For Each oCur As Object In CommaNodes
            If (sAns.Length > 0) Then
                sAns &= ", "
            End If
            If oCur.GetType.Equals(GetType(String)) Then
                sAns &= oCur
            Else
                Dim oCurFragComma As CCodeFragment = DirectCast(oCur, CCodeFragment)

                If (oCurFragComma.IsCommaNode) Then
                    sAns &= oCurFragComma.pGetCommaCodeByFrag()
                Else
                    sAns &= oCurFragComma.GetCode(oCurFragComma.GetNextEnd)
                End If
            End If
        Next
        Return sAns
    End Function
    Public Sub New(v_sCode As String,
                   v_eMode As EMode)
        Me.Code = v_sCode
        Me.Mode = v_eMode
        ' Every construction is counted, which CreateCnt compares with deletions.
        DbgCreatedCnt += 1
    End Sub
End Class
