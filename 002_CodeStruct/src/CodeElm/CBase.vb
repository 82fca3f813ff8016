' Defines the common base for every element of the parsed code tree, along with a shared
' indentation string. Each element carries a kind tag, its code text, its leading comment, and two
' upward links. ParentElm points to the immediate owner, which may be a sentence group, while
' ParentBlock points to the enclosing block. The ancestor searches walk those links. The
' overridable tree passes (variable lists, class-name rewriting, call collection, function
' linking, name lookup) do nothing here; block types override them to recurse into their children.
' Callers dispatch by reading ElmKind and then casting, so the tag set in each constructor must
' match the concrete type.
Namespace CodeElm
''' <summary>
''' ステートメント共通情報
''' </summary>
Public Class CInfo
    ''' <summary>
    ''' Shared and writable, so changing it alters the indentation of every block emitted afterwards
    ''' through AddIndent.
    ''' </summary>
    Public Shared TAB_STR As String = "    " '１タブあたりの空白文字列
End Class

''' <summary>
''' 基底クラス
''' </summary>
Public Class CBase

#Region "メンバ変数"

    ''' <summary>
    ''' Each subclass constructor overwrites this; the Select Case dispatch and casts across the
    ''' tree rely on it matching the real type.
    ''' </summary>
    Public ElmKind As EElmKind = EElmKind.OTHER     ''要素種別
    Public Code As String = ""          'コード
    Public Comment As String = ""  'コメント
    Public CodeTemplate As String = ""  'View用 コードのテンプレート
    Public SubInfo As Object        'View用 表示用データ
    Public ViewInfo As Object       'View用 表示用データ

    ''' <summary>
    ''' ParentElm can be a CSentenceGrp when the element was parsed as a simple statement, whereas
    ''' ParentBlock always names a CBlock, so the two chains can differ by one level.
    ''' </summary>
    Public ParentElm As CBase
    Public ParentBlock As CBlock

#End Region '============================================================================================================

#Region "基本処理"
    ''' <summary>
    ''' 行頭に半角４スペースを追加
    ''' </summary>
    ''' <param name="v_sCode">対象コード</param>
    ''' <returns>対象コード(半角4スペース追加済み)</returns>
    ''' <remarks></remarks>
    Public Function AddIndent(ByVal v_sCode As String) As String
        ' Delegates to the utility with the shared TAB_STR, so the indent width is controlled only
        ' by CInfo.
        Return Util.CSrchRep.AddIndent(v_sCode, CInfo.TAB_STR)
    End Function

    ''' <summary>
    ''' 親のファイルクラス
    ''' </summary>
    ''' <returns>親のファイルクラス</returns>
    ''' <remarks></remarks>
    Public Function GetParentFile() As CBlockFile

        ' Walks the ParentElm chain starting one level up, so the element itself is never
        ' returned; the result is Nothing when no FILE ancestor exists.
        Dim oTmpBlock As CBlock = Me.ParentElm
        Do Until oTmpBlock Is Nothing
            If oTmpBlock.ElmKind = EElmKind.FILE Then
                Exit Do
            End If
            oTmpBlock = oTmpBlock.ParentElm
        Loop

        Return oTmpBlock
    End Function

    ''' <summary>
    ''' 親のクラスを取得
    ''' </summary>
    ''' <returns>親のクラス</returns>
    ''' <remarks></remarks>
    Public Function GetParentClass() As CBlockClass

        ' Same walk as GetParentFile but stops at a CLAS ancestor; an element outside any class
        ' gets Nothing.
        Dim oTmpBlock As CBlock = Me.ParentElm
        Do Until oTmpBlock Is Nothing
            If oTmpBlock.ElmKind = EElmKind.CLAS Then
                Exit Do
            End If
            oTmpBlock = oTmpBlock.ParentElm
        Loop

        Return oTmpBlock
    End Function

    ''' <summary>
    ''' コードの分散している場所を１行にまとめる（「:」で終わる場所のみ再編集）
    ''' </summary>
    ''' <param name="v_sCode">対象コード</param>
    ''' <returns>対象コード</returns>
    ''' <remarks></remarks>
    Public Function ModifyCode(ByVal v_sCode As String) As String

        Dim sbuf As New Text.StringBuilder
        ' The utility splits the code into pieces; each piece is written back with AppendLine, so
        ' the result always ends with a line break, even for a single piece.
        Dim lstConts As Util.CList = Util.CSrchRep.GetStringConts(v_sCode)
        For Each sConts As String In lstConts
            If sConts.Length > 0 Then
                If CStr(sConts(sConts.Length - 1)) = ":" Then
                    If Me.pHasBlank(sConts) = False Then
                        sConts = sConts.Trim
                    End If
                End If
            End If
            sbuf.AppendLine(sConts)
        Next

        Return sbuf.ToString
    End Function

    ''' <summary>
    ''' コード文節の表示
    ''' </summary>
    ''' <param name="v_sStart">コード文節の始まり</param>
    ''' <returns>文節のコード</returns>
    ''' <remarks></remarks>
    Public Function MergeCode(ByVal v_sStart As CCodeFragment) As String

        ' Each fragment contributes a space, its trimmed leading operator and its code; for
        ' example, fragments "a" and then "b" with leading operator "= " produce " a =b".
        Dim sCodeBuf As String = ""
        Dim oFrag As CCodeFragment = v_sStart
        Do Until oFrag Is Nothing

            sCodeBuf &= " " & oFrag.SubOperatorBef.Trim & oFrag.Code

            ' A child chain is merged recursively and inserted before this fragment's sub code, so
            ' nested fragments keep their position in the text.
            If oFrag.HasChild = True Then
                sCodeBuf &= " " & Me.MergeCode(oFrag.ElmChild)
            End If

            If oFrag.SubCode.Trim.Length > 0 Then
                sCodeBuf &= " " & oFrag.SubCode
            End If

            If oFrag.SubOperatorAft.Trim.Length > 0 Then
                sCodeBuf &= oFrag.SubOperatorAft
            End If
            oFrag = oFrag.ElmNext
        Loop

        Return sCodeBuf
    End Function

    ''' <summary>
    ''' 変数宣言リストの作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub MakeVarList()
    End Sub

    ''' <summary>
    ''' 一緒に処理する要素群の登録
    ''' </summary>
    ''' <param name="v_oParentElm">親要素</param>
    ''' <param name="v_oParentBlock">親ブロック要素</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)
        ' Base version only records the two links; CBlock overrides it to also push itself down to
        ' its children.
        Me.ParentElm = v_oParentElm
        Me.ParentBlock = v_oParentBlock
    End Sub

    ''' <summary>
    ''' 自分を含めた所につながる一番近いFuncを探す
    ''' </summary>
    ''' <returns>親の関数(ない場合:nothing)</returns>
    ''' <remarks></remarks>
    Public Function GetParentFunc() As CBlockFunc

        ' Follows ParentBlock rather than ParentElm, so sentence groups are skipped and only real
        ' blocks are tested; the search starts at the parent, and Nothing is returned when no FUNC
        ' block is found.
        Dim oTmpBlock As CBlock = Me.ParentBlock
        Do Until oTmpBlock Is Nothing
            If oTmpBlock.ElmKind = EElmKind.FUNC Then
                Return oTmpBlock
            End If
            oTmpBlock = oTmpBlock.ParentBlock
        Loop

        Return Nothing 'ない場合
    End Function

    ''' <summary>
    ''' ユニットタイプだった場合自分の参照する変数を列挙
    ''' </summary>
    ''' <param name="v_lstVars">戻り値リスト</param>
    ''' <remarks></remarks>
    Public Sub GetVarsIfUnit(ByVal v_lstVars As Util.CList)

        ' Only switching and logic elements contribute; any other kind adds nothing. Switching
        ' recurses into every branch, so declarations in all conditional branches are collected,
        ' not just one.
        Select Case Me.ElmKind
            Case EElmKind.SWITCHING
                Dim oElm As CSwitching = Me
                For Each oSub As CSwitching.CSub In oElm.SwitchingList
                    oSub.Elm.GetVarsIfUnit(v_lstVars)
                Next

            Case EElmKind.LOGIC
                Dim oElm As CLogic = Me
                Select Case oElm.LogicKind
                    Case CLogic.ELogicKind.SENTENCE
                        Dim oSentence As CSentence = oElm
                        Select Case oSentence.SentenceKind
                            Case CSentence.ESentenceKind.SUBSTITUTE
                                Dim ostbs As CLogicSubs = oSentence
                                ' For an assignment, only the destination is checked, so a
                                ' declaration written as the target of a substitution is recorded.
                                If ostbs.Dest.UnitKind = CUnit.EUnitKind.VAR_DCLR Then
                                    v_lstVars.Add(ostbs.Dest)

                                End If

                            Case CSentence.ESentenceKind.OTHER
                                If oSentence.Unit.UnitKind = CUnit.EUnitKind.VAR_DCLR Then
                                    v_lstVars.Add(oSentence.Unit)
                                End If

                        End Select

                        ''３文節のグループの場合
                    Case CLogic.ELogicKind.SENTENCE_GRP
                        Dim oGrp As CSentenceGrp = oElm
                        ' A group is not checked itself; each contained sentence is handled by the
                        ' same method, so the single-sentence cases above apply to each.
                        For Each oBase As CLogic In oGrp.SentenceList
                            oBase.GetVarsIfUnit(v_lstVars)
                        Next
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' 参照している関数と同名のクラスリストを関数呼び出しに変更する
    ''' </summary>
    ''' <param name="v_lstListOfVars">変数リスト</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As Util.CList)
    End Sub

    ''' <summary>
    ''' 関数呼び出し要素を列挙する
    ''' </summary>
    ''' <param name="v_lstElms">戻り値</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetFuncCallElm(ByVal v_lstElms As Util.CList)
    End Sub

#End Region '============================================================================================================

#Region "分析処理"

    ''' <summary>
    ''' コード断片の分析
    ''' </summary>
    ''' <param name="v_oRootElm">対象のコード断片</param>
    ''' <returns>v_oTargetElm以降の残りのコード断片、処理対象外の場合はノータッチ</returns>
    ''' <remarks></remarks>
    Public Overridable Function Parse(ByVal v_oRootElm As CCodeFragment) As CCodeFragment
        'オーバーライドしてください
        Return v_oRootElm.ElmNext
    End Function

#End Region '============================================================================================================

#Region "出力"
    ''' <summary>
    ''' Base output is just the stored code; blocks override this to rebuild text from their
    ''' children.
    ''' </summary>
    Public Overridable Function GetCode() As String
        Return Me.Code
    End Function

    Public Overridable Function GetCodeWithComment() As String

        Dim sCode As String = Me.GetCode
        ' The comment is prepended with no separator; comments gathered in CBlock.pParseOne end
        ' with a line break, which puts them on the lines above the code.
        If Me.Comment.Length > 0 Then
            sCode = Me.Comment & sCode
        End If
        Return sCode
    End Function
#End Region'============================================================================================================

#Region "検索"
    ''' <summary>
    ''' 要素名が一致する関数を取得する【見つかった時点で戻る】
    ''' </summary>
    ''' <param name="v_sElmName">対象の要素名</param>
    ''' <returns>対象の要素オブジェクト(なし時：nothing)</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetElmByName(ByVal v_sElmName As String) As CBlockFunc
        ' Leaf elements never hold functions, so the base lookup always fails; CBlock overrides it
        ' to search its children.
        Return Nothing
    End Function
#End Region '============================================================================================================

#Region "関数呼び出し先リンク"
    ''' <summary>
    ''' No-op for leaves; CBlock overrides it to forward the global area down the tree.
    ''' </summary>
    Public Overridable Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
    End Sub
#End Region '============================================================================================================

#Region "内部処理"
    ''' <summary>
    ''' 半角空白で文字列を分割
    ''' </summary>
    ''' <param name="v_sCode">対象の文字列</param>
    ''' <returns>分割後の文字列配列</returns>
    ''' <remarks></remarks>
    Protected Function pSplitByBlank(ByVal v_sCode As String) As String()
        ' Regex.Split keeps empty pieces, so leading or trailing whitespace yields an empty first
        ' or last element.
        Dim reg As New Text.RegularExpressions.Regex("\s+")
        Return reg.Split(v_sCode)
    End Function

    ''' <summary>
    ''' 文字列内にスペースらしきものが含まれているか
    ''' </summary>
    ''' <param name="v_sCode">対象の文字列</param>
    ''' <returns>結果 含む:true 含まない:false</returns>
    ''' <remarks></remarks>
    Protected Function pHasBlank(ByVal v_sCode As String) As Boolean
        ' True if the string contains any whitespace character at all, not just half-width spaces.
        Dim reg As New Text.RegularExpressions.Regex("\s+")
        Return reg.Match(v_sCode).Success
    End Function

#End Region'============================================================================================================

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.OTHER
    End Sub
#End Region '============================================================================================================

#Region "列挙型"
    ''' <summary>
    ''' Values tag the concrete element type for dispatch; COMMENT marks a non-statement line and
    ''' SWITCHING a multi-branch conditional region.
    ''' </summary>
    Public Enum EElmKind
        COMMENT '≠ステートメント
        DIRECTIVE '#
        SWITCHING '#～#
        GLOBAL_AREA
        DIR
        FILE
        CLAS
        FUNC
        LOGIC
        LOGIC_UNIT
        VAR
        BLOCK
        OTHER
    End Enum
#End Region '============================================================================================================

End Class

End Namespace
