' Builds an outline of class and method definitions from a linked tree of code fragments, where
' siblings are chained by ElmNext and a bracketed block hangs under ElmChild. ChkClass and ChkFunc
' decide whether the chain at a node begins a class or a function. Parse and ParseFunc then
' consume that chain, record names and attributes, and return the node where the caller should
' resume. A class body is scanned node by node: nested classes are parsed recursively, methods are
' collected, and each semicolon-terminated statement is kept in SubCodeList. Parsing cuts fragment
' links as it goes, and Delete releases the fragments that the lists hold.
Imports Util


Public Class CCodeFragmentClass
    Inherits CCodeFragmentFile

    Public ClassNm As String = "" 'クラス名
    Public ClassComment As String = "" 'クラスコメント
    Public PreAttr As String = "" 'クラス宣言直前までに設定されている属性
    Public PostAttr As String = "" 'クラス宣言部中で設定されている属性

    'クラスを開始するノード判定
    Public Shared Function ChkClass(ByVal v_oRootElm As CCodeFragment, _
                                    ByRef r_oClassNmElm As CCodeFragment) As Boolean
        Dim oRet As CCodeFragment = v_oRootElm

        r_oClassNmElm = Nothing

        ' Only nodes before the first ';', directive or child-bearing node are examined, so the
        ' 'class' keyword must come before any bracketed part of the chain.
        Do While oRet IsNot Nothing
            If oRet.Code = ";" Then
                'セミコロンがルートの場合はNothing
                Return False
            ElseIf oRet.Mode = CCodeFragment.EMode.DIRECTIVE Then
                '#define, #ifdef, #include などは無視
                Return False
            ElseIf oRet.HasChild Then
                '子供がいる場合はNot Class
                Return False
            ElseIf oRet.Code.ToLower() = "class" Then
                'classが見つかったら、class名定義を返す。
                If oRet.HasNext = False Then
                    Return False
                End If
                r_oClassNmElm = oRet.ElmNext

                ' Scans from the token after the name up to the first node with children. A ';'
                ' before that means a declaration with no body, such as class Foo;, and it is
                ' rejected. If the chain ends without either, the result is still True.
                Dim oChk As CCodeFragment = r_oClassNmElm.ElmNext
                Do While oChk IsNot Nothing AndAlso oChk.HasChild = False
                    If oChk.Code = ";" Then
                        r_oClassNmElm = Nothing
                        Return False
                    End If
                    oChk = oChk.ElmNext
                Loop

                Return True
            End If

            oRet = oRet.ElmNext
        Loop

        Return False
    End Function

    Public Function Parse(ByVal v_oStartElm As CCodeFragment, _
                          ByVal v_oClassNmElm As CCodeFragment, _
                          ByVal v_sComment As String) As CCodeFragment
        Dim oRet As CCodeFragment = v_oStartElm
        Dim oPreAttr As CCodeFragment = Nothing
        Dim oCurElm As CCodeFragment = Nothing

        'クラス名を設定
        ClassNm = v_oClassNmElm.Code
        ClassComment = v_sComment

        'フラグを初期化
        Dim bIsPreAttr As Boolean = True

        ' Tokens before the class name go to PreAttr; the walk starts where ChkClass started, so
        ' this includes the keyword. Tokens after the name go to PostAttr until the first node
        ' with children, whose child chain is the class body. For the chain class, Foo, final,
        ' then a body node, PreAttr becomes "class" and PostAttr "final".
        Do While oRet IsNot Nothing
            ' Equals compares against the exact name node that ChkClass returned, and the name
            ' itself is added to neither attribute string.
            If oRet.Equals(v_oClassNmElm) Then
                'クラス名に到着
                '-->Pre属性の解析終了
                bIsPreAttr = False
                oRet = oRet.ElmNext
            End If

            If bIsPreAttr Then
                'クラス名より前にある場合は属性
                PreAttr = PreAttr & " " & oRet.Code
            ElseIf oRet.HasChild Then
                'クラス名より後の子供がいたら
                'ループ終了
                oPreAttr = oRet.ElmChild
                ' Stepping past the body node makes the caller resume after the class.
                oRet = oRet.ElmNext
                Exit Do
            Else
                'クラス名後の属性
                PostAttr = PostAttr & " " & oRet.Code
            End If

            oRet = oRet.ElmNext
        Loop

        'Trimする
        PreAttr = PreAttr.Trim()
        PostAttr = PostAttr.Trim()

        ' oCurElm keeps the resume point while oRet is reused for the walk through the body.
        oCurElm = oRet

        '
        'クラスブロック中身の解析
        '
        oRet = oPreAttr

        Do While oRet IsNot Nothing
            Dim oClassNmElm As CCodeFragment = Nothing
            Dim oFuncElm As CCodeFragment = Nothing

            ' v_sComment is passed unchanged to nested classes and methods, so they share the
            ' outer class comment.
            If CCodeFragmentClass.ChkClass(oRet, oClassNmElm) Then
                'Classの場合は、変数として取り込む
                Dim oItem As New CCodeFragmentClass

                Dim oT As CCodeFragment = oRet

                'Class
                '-->子クラスの解析
                oRet = oItem.Parse(oRet, oClassNmElm, v_sComment)

                'クラス構造に登録
                ClassList.Add(oItem)

                ' The start node is unlinked only after Parse has walked forward from it through
                ' ElmNext; oRet already points past the nested class.
                oT.ElmNext = Nothing
            ElseIf CCodeFragmentMethod.ChkFunc(oRet, oFuncElm) Then
                'Functionの場合は、関数定義としてメンバーに取り込む
                Dim oItem As New CCodeFragmentMethod
                Dim oMth As CCodeFragment = oRet

                'Method
                '-->メソッドの解析
                oRet = oItem.ParseFunc(oRet, oFuncElm, v_sComment)

                'メソッドリストに登録
                MethodList.Add(oItem)

                ' Unlinked only after ParseFunc has read the name, arguments and block reached
                ' from this node.
                oMth.ElmNext = Nothing
            ElseIf oRet.HasStrToEnd(";") Then
                'セミコロンコードに達した
                Dim oCd As CCodeFragment = oRet

                '-->１つコードを読み飛ばし
                oRet = CCodeFragmentFile.GetOneSentence(oRet)

                'ファイルにコード記録
                Me.SubCodeList.Add(oCd)
            Else
                ' Nodes that fit no case are skipped one at a time.
                oRet = oRet.ElmNext
            End If
        Loop

        Return oCurElm
    End Function

    ''' <summary>
    ''' Releases the statement fragments and each method's body and argument chains, then empties
    ''' both lists; ClassList entries are left as they are.
    ''' </summary>
    Public Overrides Sub Delete()
        pDelListFrag(SubCodeList)

        For Each oMth As CCodeFragmentMethod In MethodList
            oMth.Delete()
        Next
        MethodList.Clear()
    End Sub

    Private Sub pDelListFrag(ByVal v_lstTarget As CList)
        For Each oFrg As CCodeFragment In v_lstTarget
            oFrg.DeleteAll()
        Next
        v_lstTarget.Clear()
    End Sub

End Class

''' <summary>
''' Holds one parsed function definition: its name, an owning class taken from a Cls::name form,
''' attributes around the name, argument chains and the detached body.
''' </summary>
Public Class CCodeFragmentMethod
    Public FuncNm As String = "" 'メソッド名
    Public FuncComment As String = ""
    Public Conts As CCodeFragment 'メソッド中の内容
    Public PreAttr As String = ""
    Public PostAttr As String = ""
    Public Arguments As New CList 'メソッドの引数
    Public IsClassMethod As Boolean = False 'クラス用メソッドの場合は、True
    Public ClassNm As String = "" '所属するクラスの名前

    Public Sub Delete()
        '関数内容
        If Conts IsNot Nothing Then
            ' Conts and each argument chain were detached by ParseFunc, so DeleteAll on each
            ' reaches this method's own fragments.
            Conts.DeleteAll()
        End If
        '引数
        For Each oFrg As CCodeFragment In Arguments
            oFrg.DeleteAll()
        Next
        Arguments.Clear()
    End Sub

    Public Function ParseFunc(ByVal v_oStartElm As CCodeFragment, _
                              ByVal v_oFuncNmElm As CCodeFragment, _
                              ByVal v_sComment As String) As CCodeFragment
        Dim oCurElm As CCodeFragment = Nothing
        Dim oRet As CCodeFragment = Nothing

        Me.FuncComment = v_sComment

        ' PreAttr is the text from the start node up to the node before the name, as built by
        ' GetTypeCode; it is empty when the name is the first node.
        If v_oStartElm.Equals(v_oFuncNmElm) Then
            Me.PreAttr = ""
        Else
            '関数直前にある、属性
            Me.PreAttr = CodeElm.CUnitVarDeclr.GetTypeCode(v_oStartElm, v_oFuncNmElm.ElmPre)
        End If

        '関数名
        Me.FuncNm = v_oFuncNmElm.Code

        ' Splits at the first '::'. Foo::Bar gives ClassNm Foo and FuncNm Bar; A::B::c gives
        ' ClassNm A and FuncNm B::c.
        If Me.FuncNm.Contains("::") Then
            Me.IsClassMethod = True
            Dim nIdx As Integer = Me.FuncNm.IndexOf("::")
            Me.ClassNm = Me.FuncNm.Substring(0, nIdx)
            Me.FuncNm = Me.FuncNm.Substring(nIdx + 2)
        Else
            Me.IsClassMethod = False
        End If

        '引数
        Dim oArg As CCodeFragment = v_oFuncNmElm.ElmChild.ElmChild
        If oArg IsNot Nothing Then
            Dim oStart As CCodeFragment = oArg
            Dim oEnd As CCodeFragment = oStart

            ' Each ',' ends an argument: the token before it gets ElmNext = Nothing. So int a ,
            ' char b becomes two chains, int a and char b, and the comma nodes belong to neither.
            ' The last argument is added after the loop.
            Do While oArg IsNot Nothing
                If oArg.Code = "," Then
                    oEnd.ElmNext = Nothing
                    Arguments.Add(oStart)
                    oStart = oArg.ElmNext
                    oEnd = oStart
                Else
                    oEnd = oArg
                End If
                oArg = oArg.ElmNext
            Loop

            Arguments.Add(oStart)

            If Arguments.Count = 1 AndAlso DirectCast(Arguments.Item(0), _
                                                      CCodeFragment).Code = "void" Then
                '引数１つでも、voidだった場合は引数なしとして扱う
                Arguments.Clear()
            End If
        End If

        '関数内容
        oCurElm = v_oFuncNmElm.ElmNext

        ' The body block is found in one of three layouts. After a ':' initializer list, it is the
        ' first later node whose child chain has '{' second, or a '{' node itself. If the '(' node
        ' has a following sibling, that sibling is the block. Otherwise, tokens up to a '{' node
        ' become PostAttr.
        Dim oBlockIn As CCodeFragment = Nothing
        If Me.pChkSpecialDef(v_oFuncNmElm) Then
            'デストラクタなど、特殊な定義の場合
            oBlockIn = v_oFuncNmElm.ElmNext

            Do While oBlockIn IsNot Nothing
                If oBlockIn.HasChild AndAlso oBlockIn.ElmChild.HasNext AndAlso _
                   oBlockIn.ElmChild.ElmNext.Code = "{" Then
                    'ブロック開始に到達した
                    oCurElm = oBlockIn.ElmNext
                    oBlockIn = oBlockIn.ElmChild.ElmNext
                    Exit Do
                ElseIf oBlockIn.Code = "{" Then
                    oCurElm = oBlockIn.ElmNext
                    Exit Do
                End If
                oBlockIn = oBlockIn.ElmNext
            Loop
        ElseIf v_oFuncNmElm.ElmChild.HasNext = True Then
            '普通の場合
            oBlockIn = v_oFuncNmElm.ElmChild.ElmNext
        Else
            '関数名の子どもがない場合、子供を探す

            oBlockIn = v_oFuncNmElm.ElmNext

            Do While oBlockIn IsNot Nothing

                If oBlockIn.Code = "{" Then
                    'ブロック開始のため、最初の行へ
                    oCurElm = oBlockIn.ElmNext
                    Exit Do
                End If

                Me.PostAttr = Me.PostAttr & " " & oBlockIn.Code

                oBlockIn = oBlockIn.ElmNext
            Loop
        End If

        ' Clearing the block's ElmChild and the body's ElmParent detaches the body from the source
        ' tree, leaving Conts as its only holder.
        Me.Conts = oBlockIn.ElmChild
        Me.PostAttr = Me.PostAttr.Trim()

        '本体を切り取ってしまう
        oBlockIn.ElmChild = Nothing
        If Me.Conts IsNot Nothing Then
            Me.Conts.ElmParent = Nothing
        End If

        ' In the ordinary layout the resume point is the node after the name; in the other two it
        ' is the node after the block.
        Return oCurElm
    End Function

    Public Shared Function ChkFunc(ByVal v_oRootElm As CCodeFragment, _
                                   ByRef r_oFuncNmElm As CCodeFragment) As Boolean
        Dim oRet As CCodeFragment = v_oRootElm

        r_oFuncNmElm = Nothing
        ' Only a node in OTHER mode can start a function.
        If v_oRootElm.Mode <> CCodeFragment.EMode.OTHER Then
            Return False
        End If

        ' The first sibling before any ';' or directive that passes ChkFuncFromat is the name
        ' node, for example main in int main ( ) { ... }.
        Do While oRet IsNot Nothing
            If oRet.Code = ";" Then
                Return False
            ElseIf oRet.Mode = CCodeFragment.EMode.DIRECTIVE Then
                Return False
            ElseIf CCodeFragmentMethod.ChkFuncFromat(oRet) Then
                r_oFuncNmElm = oRet
                Return True
            End If

            oRet = oRet.ElmNext
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Requires a child chain that opens with '(' and a body after it; a prototype such as int
    ''' f(int); fails in pChkBlockBracket.
    ''' </summary>
    Public Shared Function ChkFuncFromat(ByVal v_oRootElm As CCodeFragment) As Boolean
        'ブロック構文かどうか判定

        If v_oRootElm.HasChild() = False Then
            Return False
        End If

        If v_oRootElm.ElmChild.Code <> "(" Then
            Return False
        End If

        If CCodeFragmentMethod.pChkBlockBracket(v_oRootElm) Then
            Return True
        End If

        Return False

    End Function


    Private Shared Function pChkSpecialDef(ByVal v_oRootElm As CCodeFragment) As Boolean
        'デストラクタ・コンストラクタ等、特殊な定義の場合は、Trueを返す

        If v_oRootElm.HasNext() = False Then
            Return False
        End If

        ' A ':' right after the name marks an initializer list, as in Foo::Foo() : x(0) { }.
        If v_oRootElm.ElmNext.Code = ":" Then
            Return True
        End If

        Return False
    End Function

    Private Shared Function pChkBlockBracket(ByVal v_oRootElm As CCodeFragment) As Boolean
        'ブロック構文かどうか判定

        If v_oRootElm.HasChild() = False Then
            Return False
        End If

        Dim oRet As CCodeFragment = v_oRootElm.ElmChild

        If oRet.HasNext AndAlso oRet.ElmNext.Code = "{" Then
            'if() { --> OK
            Return True
        End If

        oRet = Nothing

        ' Otherwise the name's later siblings are scanned: a '{' before any ';' accepts, while a
        ' ';' first or the end of the chain rejects.
        Dim oCur As CCodeFragment = v_oRootElm.ElmNext

        Do While oCur IsNot Nothing
            If oCur.Code = ";" Then
                'if() ; -->NG
                Return False
            ElseIf oCur.Code = "{" Then
                'if ()
                ' { --> OK
                Return True
            End If

            oCur = oCur.ElmNext
        Loop

        Return False
    End Function
End Class
