' Models a brace-delimited block. It turns a linked chain of code fragments into an ordered list
' of child elements and then drives the tree passes over them. ParseIn walks the fragments:
' conditional-switch fragments go to pParseForSwitching, which parses every branch into this same
' block, and everything else goes to pParseOne. Simple statements are buffered in m_oTmpGrp and
' flushed whenever a structured element (branch, loop, try, nested block) appears, which keeps the
' source order. The recursive passes (parent linking, variable collection, class-name rewriting,
' call collection, linking, name lookup) each fan out over CodeElmList in list order.
Namespace CodeElm

''' <summary>
''' 単位ブロック
''' </summary>
''' <remarks></remarks>
Public Class CBlock
    Inherits CBase

#Region "メンバ"
    Public Nm As String = ""    'Name
    ''' <summary>
    ''' Holds children in source order; GetContentsCode and every recursive pass iterate it front to
    ''' back.
    ''' </summary>
    Public CodeElmList As New Util.CList    '{}内のコードリスト
    ''' <summary>
    ''' Filled by MakeVarList with declaration units found directly in this block;
    ''' SetClassNmToMethodCall pushes it as one scope level.
    ''' </summary>
    Public VarList As New Util.CList 'この範囲に宣言されている変数のリスト
    Public FuncMapExp As Object
    Public GlobalElm As CBlockGlobal    'このエレメントの所属するグローバルブロック
    ''' <summary>
    ''' Accumulates consecutive simple statements during parsing; it is replaced with a fresh group
    ''' after each flush, so one group never spans a structured element.
    ''' </summary>
    Private m_oTmpGrp As CSentenceGrp   '分析中のステートメントグループ
#End Region '============================================================================================================

#Region "基本処理"

    Public Overridable Function GetOverviewCode() As String
        Return ""
    End Function

    Public Sub AddConts(ByVal v_oConts As CBase)
        ' Sets both parent links to this block, so elements added here never get a sentence group
        ' as ParentElm.
        Me.CodeElmList.Add(v_oConts)
        v_oConts.ParentElm = Me
        v_oConts.ParentBlock = Me
    End Sub

    ''' <summary>
    ''' 変数宣言リストの作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub MakeVarList()

        For Each oElm As CBase In Me.CodeElmList
            Select Case oElm.ElmKind
                Case EElmKind.SWITCHING, EElmKind.LOGIC
                    ' Declarations are collected into this block's own list before recursing, so
                    ' nested blocks build their own lists rather than adding to this one.
                    oElm.GetVarsIfUnit(Me.VarList)

            End Select
            oElm.MakeVarList()
        Next
    End Sub

    ''' <summary>
    ''' 関数呼び出し要素を列挙する
    ''' </summary>
    ''' <param name="v_oGrobal">グローバルエリア</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
        For Each oElm As CBase In Me.CodeElmList
            ' Forwards the global area unchanged, so every element links against the same function
            ' tables.
            oElm.SetFuncLink(v_oGrobal)
        Next
    End Sub

    ''' <summary>
    ''' 一緒に処理する要素群の登録
    ''' </summary>
    ''' <param name="v_oParentElm">親要素</param>
    ''' <param name="v_oParentBlock">親ブロック要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)

        ' Sets this block's own links first, then makes itself both parent element and parent
        ' block of each child, overwriting any group link set during parsing.
        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
        For Each oElm As CBase In Me.CodeElmList
            oElm.SetParentBlock(Me, Me)
        Next
    End Sub

    ''' <summary>
    ''' 全ブロックに渡り、参照中の関数を示すクラス名を呼び出しに変更
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub SetClassNmToMethodCall()
        ' Starts the pass with an empty scope stack; the recursive overload pushes and pops each
        ' block's variable list.
        Dim oVarList As New Util.CList
        Me.SetClassNmToMethodCall(oVarList)
    End Sub

    ''' <summary>
    ''' 参照している関数と同名の変数リストを関数呼び出しに変更する
    ''' </summary>
    ''' <param name="v_lstListOfVars">VarListを積み上げるスタック</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As Util.CList)

        If Me.VarList.Count > 0 Then
            ' Only a non-empty list is pushed, and the matching removal below uses the same test,
            ' so the stack stays balanced across blocks without variables.
            v_lstListOfVars.Add(Me.VarList)
        End If

        Dim iVarListCnt1 As Integer = v_lstListOfVars.Count
        For Each oElm As CBase In Me.CodeElmList
            oElm.SetClassNmToMethodCall(v_lstListOfVars)
            Dim iVarListCnt2 As Integer = v_lstListOfVars.Count
        Next

        If Me.VarList.Count > 0 Then
            ' Calls Remove with the last position after all children are processed, so the scope
            ' pushed above is visible to this block's descendants only.
            v_lstListOfVars.Remove(v_lstListOfVars.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' 関数呼び出し要素を列挙する
    ''' </summary>
    ''' <param name="v_lstElms">戻り値</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetFuncCallElm(ByVal v_lstElms As Util.CList)
        For Each oElm As CBase In Me.CodeElmList
            ' Collection order follows CodeElmList, so calls are listed in source order, depth
            ' first.
            oElm.GetFuncCallElm(v_lstElms)
        Next
    End Sub

#End Region '============================================================================================================

#Region "分析処理"

    ''' <summary>
    ''' コード断片の分析
    ''' </summary>
    ''' <param name="v_oRootElm">対象のコード断片</param>
    ''' <returns>nothing</returns>
    ''' <remarks></remarks>
    Public Overrides Function Parse(ByVal v_oRootElm As CCodeFragment) As CCodeFragment
        ' Parses up to the end of the chain (no stop fragment) and returns Nothing, so callers
        ' that parse a nested block must compute the next fragment themselves, as pParseOne does.
        Me.ParseIn(v_oRootElm, Nothing)
        Return Nothing
    End Function

#End Region '============================================================================================================

#Region "出力"

    Public Overrides Function GetCode() As String

        Dim sCodeBuf As String = Me.GetContentsCode
        ' Children are joined with CRLF, indented through AddIndent, and then wrapped in braces,
        ' each on its own line.
        sCodeBuf = Me.AddIndent(sCodeBuf)
        sCodeBuf = "{" & vbCrLf & sCodeBuf & vbCrLf & "}"

        Return sCodeBuf
    End Function
#End Region'============================================================================================================

#Region "検索"
    ''' <summary>
    ''' 要素名が一致する関数を取得する【見つかった時点で戻る】
    ''' </summary>
    ''' <param name="v_sElmName">対象の要素名</param>
    ''' <returns>対象の要素オブジェクト(なし時：nothing)</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetElmByName(ByVal v_sElmName As String) As CBlockFunc

        Dim oFunc As CBlockFunc
        For Each oElm As CBase In Me.CodeElmList
            oFunc = oElm.GetElmByName(v_sElmName)
            ' Depth first in list order; the first child that returns a function wins, and later
            ' matches are ignored.
            If oFunc Is Nothing = False Then Return oFunc
        Next

        Return Nothing
    End Function
#End Region '============================================================================================================

#Region "内部処理"

    ''' <summary>
    ''' 自分の中身のコードを取得
    ''' </summary>
    ''' <returns>コード</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetContentsCode() As String

        Dim sContent As String = ""
        For Each oElm As CBase In Me.CodeElmList
            Dim sRow As String = oElm.GetCodeWithComment
            ' A separator is added only between rows, so the result has no leading or trailing
            ' line break; an empty block gives an empty string.
            If sContent.Length > 0 Then
                sContent &= vbCrLf
            End If
            sContent &= sRow
        Next
        Return sContent
    End Function

    ''' <summary>
    ''' コード断片の分析
    ''' </summary>
    ''' <param name="v_oElmFr">対象断片コレクション開始エレメント</param>
    ''' <param name="v_oElmTo">対象断片コレクション終了エレメント</param>
    ''' <remarks></remarks>
    Public Sub ParseIn(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment)

        Dim oTmpElm As CCodeFragment = v_oElmFr
        ' The group is reset on each call, so statements buffered by an earlier parse are not
        ' carried over.
        Me.m_oTmpGrp = New CSentenceGrp
        Do Until oTmpElm Is Nothing
            If oTmpElm.Mode = CCodeFragment.EMode.SWITCH Then
                oTmpElm = Me.pParseForSwitching(oTmpElm)
            Else
                oTmpElm = Me.pParseOne(oTmpElm)
            End If
            If oTmpElm Is Nothing = False Then
                ' The check runs after a fragment is parsed, so v_oElmTo itself is excluded; a
                ' Nothing stop value means the loop ends only at the end of the chain.
                If oTmpElm.Equals(v_oElmTo) Then
                    Exit Do
                End If
            End If

        Loop

        'スイッチが無くてコードエレメント０の場合、直入れ
        If Me.CodeElmList.Count = 0 Then
            ' With no structured children, the statements become direct children with this block
            ' as parent element, instead of being wrapped in a group.
            For Each oElm As CBase In Me.m_oTmpGrp.SentenceList
                oElm.ParentElm = Me
                oElm.ParentBlock = Me
                Me.CodeElmList.Add(oElm)
            Next
        Else
            ' Otherwise the last buffered run of statements is flushed after the structured
            ' elements, which keeps the source order.
            Me.pAddGrpToLogicElmList(Me.m_oTmpGrp)
        End If
    End Sub

    ''' <summary>
    ''' コードスイッチの場合の処理
    ''' </summary>
    ''' <param name="v_oTargetFrag">対象のスイッチフラグ</param>
    ''' <returns>v_oTargetElm以降の残りのコード断片</returns>
    ''' <remarks></remarks>
    Private Function pParseForSwitching(ByVal v_oTargetFrag As CCodeFragmentSwitch) As CCodeFragment

        ' The continuation is captured before the branches are parsed, so parsing resumes after
        ' the whole switch no matter what the branches contain.
        Dim oNextFrag As CCodeFragment = v_oTargetFrag.ElmNext

        For Each oSub As CCodeFragmentSwitch.CSub In v_oTargetFrag.SwitchingList

            Dim oNowFrag As CCodeFragment = oSub.Fragment

            ' Every branch is parsed fully into this block in turn, so contents of all branches
            ' end up flattened into the same child list; nested switches recurse.
            Do Until oNowFrag Is Nothing
                If oNowFrag.Mode = CCodeFragment.EMode.SWITCH Then
                    oNowFrag = Me.pParseForSwitching(oNowFrag)
                Else
                    oNowFrag = Me.pParseOne(oNowFrag)
                End If
            Loop

        Next
        Return oNextFrag
    End Function

    ''' <summary>
    ''' 1単位の分析
    ''' </summary>
    ''' <param name="v_oFrag">対象断片オブジェクト</param>
    ''' <returns>v_oTargetElm以降の残りのコード断片</returns>
    ''' <remarks></remarks>
    Private Function pParseOne(ByVal v_oFrag As CCodeFragment) As CCodeFragment
        Dim oFragment As CCodeFragment = v_oFrag
        Dim sCommentBuf As New Text.StringBuilder
        'コメントの取得
        Do Until oFragment Is Nothing
            If oFragment.Mode <> CCodeFragment.EMode.COMMENT Then
                Exit Do
            End If
            sCommentBuf.AppendLine(oFragment.Code)
            oFragment = oFragment.ElmNext
        Loop

        If oFragment Is Nothing Then
            ' A run of comments with nothing after it ends the chain; those comments produce no
            ' element.
            Return Nothing
        End If

        Dim oNext As CCodeFragment = oFragment.ElmNext
        Dim oElm As CBase = Nothing
        Dim lstVarDclrSmpls As New Util.CList
        ' Only fragments with children can be structured statements; the keyword checks are tried
        ' in order, and a bare "{" becomes a nested block.
        If oFragment.HasChild Then
            If CLogicBranch.ChkKeyword(oFragment.Code) = True Then
                oElm = New CLogicBranch
                oNext = oElm.Parse(oFragment)

            ElseIf CLogicLoop.ChkKeyword(oFragment.Code) = True Then
                Dim oLoop As New CLogicLoop
                oNext = oLoop.ParseForLoop(oFragment, lstVarDclrSmpls)
                oElm = oLoop

            ElseIf CLogicTry.ChkKeyward(oFragment.Code) = True Then
                Dim oLogicTry As New CLogicTry
                oNext = oLogicTry.Parse(oFragment)
                oElm = oLogicTry

            ElseIf oFragment.Code = "{" Then
                oElm = New CBlock
                ' Parsing the child chain returns Nothing, so the continuation is set explicitly
                ' to the fragment after the brace.
                oElm.Parse(oFragment.ElmChild)
                oNext = oFragment.ElmNext

            End If
        End If

        If oElm Is Nothing = False Then
            oElm.Comment = sCommentBuf.ToString
            Me.m_oTmpGrp.ParentElm = Me
            Me.m_oTmpGrp.ParentBlock = Me
            ' Pending statements are flushed before the structured element is added, so statements
            ' written before it stay before it in CodeElmList.
            Me.pAddGrpToLogicElmList(Me.m_oTmpGrp)
            Me.m_oTmpGrp = New CSentenceGrp
            ' When the loop parse produced declaration elements, that list is added in place of
            ' oElm.
            If lstVarDclrSmpls.Count > 0 Then
                For Each oSmpl As CBase In lstVarDclrSmpls
                    Me.AddConts(oSmpl)
                Next
            Else
                Me.AddConts(oElm)
            End If
        Else

            Dim lstOneOprtSmpls As New Util.CList
            ' Non-structured code is split into one or more simple sentences; the comment goes
            ' only on the first so it prints once, above the sentence.
            oNext = CSentence.ParseOneOprt(oFragment, lstOneOprtSmpls)
            If lstOneOprtSmpls.Count > 0 Then
                CType(lstOneOprtSmpls(0), CBase).Comment = sCommentBuf.ToString
                For Each oSmpl As CBase In lstOneOprtSmpls
                    ' Sentences point to the pending group as parent element but to this block as
                    ' parent block, until SetParentBlock later relinks them.
                    oSmpl.ParentElm = Me.m_oTmpGrp
                    oSmpl.ParentBlock = Me
                Next
                Me.m_oTmpGrp.SentenceList.AddList(lstOneOprtSmpls)
                lstOneOprtSmpls.Clear()
            End If
        End If

        If oNext Is Nothing = False AndAlso oNext.Code = ";" Then
            ' A single trailing semicolon fragment is consumed here so the next call starts at
            ' real code.
            oNext = oNext.ElmNext
        End If
        Return oNext
    End Function

    ''' <summary>
    ''' 単純なステートメントと、ロケットだけのエレメント群かを判断する【スイッチ内である場合trueに強制】
    ''' </summary>
    ''' <returns>結果 true:単純なステートメントとロケットのみ</returns>
    ''' <remarks></remarks>
    Public Function HasUnitOnly() As Boolean

        ' An empty block counts as units only, since the loop never runs.
        For Each oElm As CBase In Me.CodeElmList
            If oElm.ElmKind <> CBase.EElmKind.LOGIC Then
                Return False
            End If
            If CType(oElm, CLogic).IsUnit = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' CSentenceGrp型をCodeElmListの型に変換する
    ''' </summary>
    ''' <param name="v_oGrp">対象のCSentenceGrp</param>
    ''' <remarks></remarks>
    Private Sub pAddGrpToLogicElmList(ByVal v_oGrp As CSentenceGrp)

        ' An empty group adds nothing, which makes flushing safe after every structured element.
        If v_oGrp.SentenceList.Count = 0 Then
            Return
        End If

        If v_oGrp.SentenceList.Count > 1 Then
            Me.CodeElmList.Add(v_oGrp)
        Else
            ' A single sentence is unwrapped and relinked to this block, so groups appear in the
            ' list only when they hold two or more sentences.
            Dim oElm As CLogic = v_oGrp.SentenceList(0)
            oElm.ParentElm = Me
            oElm.ParentBlock = Me
            Me.CodeElmList.Add(oElm)
        End If
    End Sub

#End Region '============================================================================================================

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.BLOCK
    End Sub
#End Region '============================================================================================================

End Class

End Namespace
