''' <summary>
''' Evaluates a text formula of arithmetic, comparison and &amp;&amp;/|| operators whose operands
''' are numbers, quoted strings or variable names. GetEvalObj parses the text once in pMakeElmList
''' into a binary tree of OperatorElm nodes and records each variable name in m_lstVarList. The
''' caller reads those names with GetReplaceList, supplies values with SetReplaceVal and calls Eval.
''' Eval writes the values into matching leaves and then lets the tree compute. Every value,
''' booleans included, travels as a string, with "1" and "0" for true and false.
''' </summary>
Public Class CEval

    Private m_lstVarList As CList       '変数一覧(FIELD名リスト)
    Private m_lstRepList As CList       '変数の置き換え情報
    Private m_oBinTree As CBinTree

    ''' <summary>
    ''' 計算式のオペレータ要素クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class OperatorElm
        Inherits CBinTree.Node
        ''' <summary>
        ''' Maps the operator text to Kind, and setting Kind also sets Priority. Comparison and
        ''' &amp;&amp;/|| kinds are marked logical, so Calc sends them to JudgeLogic. An empty
        ''' string gives SUPER, used for value leaves. Any other text gives NONE, and CalcNum
        ''' computes 0 for it.
        ''' </summary>
        Public Sub New(ByVal v_sOprtr As String)
            '文字列に応じて設定
            Select Case v_sOprtr
                Case "+"
                    Kind = EKind.PLUS
                Case "-"
                    Kind = EKind.MINUS
                Case "*"
                    Kind = EKind.MULTI
                Case "/"
                    Kind = EKind.DIV
                Case "^"
                    Kind = EKind.POW
                Case "=="
                    Kind = EKind.EQUAL
                    m_bIsLogicOprtr = True
                Case ">="
                    Kind = EKind.GREATER_EQ
                    m_bIsLogicOprtr = True
                Case ">"
                    Kind = EKind.GREATER
                    m_bIsLogicOprtr = True
                Case "<="
                    Kind = EKind.LESS_EQ
                    m_bIsLogicOprtr = True
                Case "<"
                    Kind = EKind.LESS
                    m_bIsLogicOprtr = True
                Case "&&"
                    Kind = EKind.LOGIC_AND
                    m_bIsLogicOprtr = True
                Case "||"
                    Kind = EKind.LOGIC_OR
                    m_bIsLogicOprtr = True
                Case ""
                    Kind = EKind.SUPER
                Case Else
                    Kind = EKind.NONE
            End Select
            m_sSymbol = v_sOprtr
        End Sub

        Public ReadOnly Property Symbol() As Char
            Get
                Return m_sSymbol
            End Get
        End Property

        Public Enum EKind As Integer
            NONE = 0
            PLUS
            MINUS
            MULTI
            DIV
            POW
            EQUAL           '=
            GREATER         '>
            GREATER_EQ      '>=
            LESS            '<
            LESS_EQ         '<=
            LOGIC_AND       '&&
            LOGIC_OR        '||
            SUPER
        End Enum

        Private Const OPERATOR_STR As String = "+-*/^"
        ''' <summary>
        ''' pMakeElmList joins two of these into one operator; only '&lt;' and '&gt;' form an
        ''' operator alone.
        ''' </summary>
        Private Const LOGIC_OPERATOR_STR As String = "=<>&|"       '論理型演算子文字

        Private m_sSymbol As String = ""
        Private m_eKind As EKind = EKind.NONE
        Private m_bIsLogicOprtr As Boolean = False
        Private m_sVal As String = ""
        Private m_lstReplaceList As CList

        Public Shared Function IsOperator(ByVal v_cChar As Char) As Boolean
            If OPERATOR_STR.IndexOf(v_cChar) > -1 Then
                Return True
            End If
            Return False
        End Function

        Public Shared Function IsLogicOperator(ByVal v_cChar As Char) As Boolean
            If LOGIC_OPERATOR_STR.IndexOf(v_cChar) > -1 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Picks out the logic characters that are an operator without a second character; '=',
        ''' '&amp;' and '|' need a partner.
        ''' </summary>
        Public Shared Function IsSingleLogicOperator(ByVal v_cChar As Char) As Boolean
            'IFで判定している処理と同じことやってるだけ
            If v_cChar = ">" Or v_cChar = "<" Then
                Return True
            End If
            Return False
        End Function

        Public Property Val() As String
            Get
                Return m_sVal
            End Get
            Set(ByVal v_sVal As String)
                m_sVal = v_sVal
            End Set
        End Property

        ''' <summary>
        ''' ParseSimple uses this to check a formula character by character. Letters, digits, the
        ''' quote, tab, space, parentheses, dot, underscore and operator characters pass; anything
        ''' else, such as '!' or ',', fails.
        ''' </summary>
        Public Shared Function IsValidChar(ByVal v_cChar As Char) As Boolean
            If Char.IsLetterOrDigit(v_cChar) Then
                Return True
            End If
            Select Case v_cChar
                Case Chr(34), vbTab, " ", "("c, ")"c, "."c, "_"c    'Chr(34)='"'
                    Return True
            End Select
            If IsOperator(v_cChar) Then Return True
            If IsLogicOperator(v_cChar) Then Return True
            Return False
        End Function

        Public Property Kind() As EKind
            Get
                Return m_eKind
            End Get
            Set(ByVal v_eKind As EKind)
                m_eKind = v_eKind
                ' A larger Priority binds tighter: || and && get 0, comparisons 1, + and - 2, *
                ' and / 3, ^ 4, and value leaves 10. NONE leaves Priority as it was.
                Select Case v_eKind
                    Case OperatorElm.EKind.LOGIC_AND, OperatorElm.EKind.LOGIC_OR    '&&もしくは||なら
                        Priority = 0
                    Case OperatorElm.EKind.EQUAL, OperatorElm.EKind.GREATER, OperatorElm.EKind.GREATER_EQ, OperatorElm.EKind.LESS, OperatorElm.EKind.LESS_EQ   'もしくは、==,>,>=,<,<=なら
                        Priority = 1
                    Case OperatorElm.EKind.PLUS, OperatorElm.EKind.MINUS
                        Priority = 2
                    Case OperatorElm.EKind.MULTI, OperatorElm.EKind.DIV
                        Priority = 3
                    Case OperatorElm.EKind.POW
                        Priority = 4
                    Case OperatorElm.EKind.SUPER
                        Priority = 10
                End Select
            End Set
        End Property

        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Property Text() As String
            Get
                ' A value leaf shows only its value. An operator shows its symbol plus its last
                ' stored result, for example "+ (7)" after a sum of 7.
                If Kind = EKind.SUPER Then Return m_sVal   'SUPER なら
                Dim sText As String = m_sSymbol
                If m_sVal.Length > 0 Then sText &= " (" & m_sVal & ")"
                Return sText
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' 変数の値を置き換える
        ''' </summary>
        ''' <param name="v_lstReplaceList">置き換え情報一覧</param>
        ''' <remarks></remarks>
        Public Sub ReplaceKeywordVal(ByVal v_lstReplaceList As CList)

            ' Values that are empty, numeric or start with a quote are literals and are never
            ' looked up. Any other value found in the list is overwritten in place, and the walk
            ' continues into both children, which must be OperatorElm nodes.
            If m_sVal.Length > 0 AndAlso _
               Not CCommon.IsNum(m_sVal) AndAlso _
               Not m_sVal.StartsWith("""") AndAlso _
               v_lstReplaceList.Contains(m_sVal) Then

                m_sVal = v_lstReplaceList(m_sVal)

            End If

            If Not IsNothing(Me.NodeL) Then DirectCast(Me.NodeL, OperatorElm).ReplaceKeywordVal(v_lstReplaceList)
            If Not IsNothing(Me.NodeR) Then DirectCast(Me.NodeR, OperatorElm).ReplaceKeywordVal(v_lstReplaceList)
        End Sub

        ''' <summary>
        ''' When either child result is Nothing, the node returns its stored Val. Otherwise the
        ''' computed result is kept in Val, so Text shows it afterwards.
        ''' </summary>
        Public Overrides Function Oprt(ByVal v_oLeftRes As Object, ByVal v_oRightRes As Object) As Object
            If IsNothing(v_oLeftRes) Or IsNothing(v_oRightRes) Then Return m_sVal
            m_sVal = Calc(v_oLeftRes, v_oRightRes)
            Return m_sVal
        End Function

        '''' <summary>
        '''' 計算
        '''' </summary>
        '''' <returns>結果</returns>
        '''' <remarks></remarks>
        Public Function Calc(ByVal v_sVal1 As String, ByVal v_sVal2 As String) As String
            Dim sRslt As String = ""

            ' Logic operators work on the raw strings; only arithmetic needs numbers.
            If m_bIsLogicOprtr = True Then  '論理型演算子なら
                sRslt = JudgeLogic(v_sVal1, v_sVal2)
            Else
                ' An empty operand counts as zero; implicit conversion stores it as the string
                ' "0".
                If v_sVal1.Length = 0 Then v_sVal1 = 0
                If v_sVal2.Length = 0 Then v_sVal2 = 0

                ' A non-numeric operand makes the arithmetic result "0", e.g. "abc"+1 gives "0".
                If Not CCommon.IsNum(v_sVal1) Or Not CCommon.IsNum(v_sVal2) Then

                    Return 0
                End If

                ' The strings convert to Double for CalcNum and the Double result converts back,
                ' e.g. "2"^"3" gives "8".
                sRslt = CalcNum(v_sVal1, v_sVal2)      'シンボルに応じて計算
            End If

            Return sRslt
        End Function

        '''' <summary>
        '''' 真偽判断
        '''' </summary>
        '''' <param name="v_sRes1">比較文字列1</param>
        '''' <param name="v_sRes2">比較文字列2</param>
        '''' <returns>"1" : 真
        ''''          "0" : 偽</returns>
        '''' <remarks></remarks>
        Public Function JudgeLogic(ByVal v_sRes1 As String, ByVal v_sRes2 As String) As String
            'ダブルクォートは削除
            Dim vRes1 As String = v_sRes1
            ' Quotes are stripped, so a quoted ab compares equal to a bare ab.
            If vRes1.IndexOf("""") >= 0 Then vRes1 = vRes1.Replace("""", "")
            Dim vRes2 As String = v_sRes2
            If vRes2.IndexOf("""") >= 0 Then vRes2 = vRes2.Replace("""", "")

            Dim sRslt As String = "0"
            ' && and || count only the exact string "1" as true. == compares text, so "1.0" == "1"
            ' is false. The ordering operators go to pJudgeLogicByNum.
            Select Case Kind
                Case OperatorElm.EKind.LOGIC_AND    '&&なら
                    If vRes1 = "1" And vRes2 = "1" Then sRslt = "1"           '真
                Case OperatorElm.EKind.LOGIC_OR
                    If vRes1 = "1" Or vRes2 = "1" Then sRslt = "1"           '真
                Case OperatorElm.EKind.EQUAL
                    If vRes1 = vRes2 Then sRslt = "1"                  '真
                Case Else
                    sRslt = pJudgeLogicByNum(vRes1, vRes2)
            End Select

            Return sRslt
        End Function

        ''' <summary>
        ''' 数値として計算
        ''' </summary>
        ''' <param name="v_dVal1">計算対象数値1</param>
        ''' <param name="v_dVal2">計算対象数値2</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalcNum(ByVal v_dVal1 As Double, ByVal v_dVal2 As Double) As Double
            Dim dRslt As Double = 0
            Select Case Kind
                Case OperatorElm.EKind.PLUS : dRslt = v_dVal1 + v_dVal2
                Case OperatorElm.EKind.MINUS : dRslt = v_dVal1 - v_dVal2
                Case OperatorElm.EKind.MULTI : dRslt = v_dVal1 * v_dVal2
                Case OperatorElm.EKind.DIV
                    ' Division by zero returns the left operand unchanged, e.g. 6/0 gives 6.
                    If v_dVal2 <> 0 Then
                        dRslt = v_dVal1 / v_dVal2
                        Return dRslt
                    End If
                    Return v_dVal1   '0除算回避。
                Case OperatorElm.EKind.POW : dRslt = v_dVal1 ^ v_dVal2
            End Select
            Return dRslt
        End Function

        '''' <summary>
        '''' 真偽判断（数値比較）
        '''' </summary>
        '''' <param name="v_sRes1">比較文字列1</param>
        '''' <param name="v_sRes2">比較文字列2</param>
        '''' <returns>"1" : 真
        ''''          "0" : 偽</returns>
        '''' <remarks></remarks>
        Private Function pJudgeLogicByNum(ByVal v_sRes1 As String, ByVal v_sRes2 As String) As String
            ' Ordering needs both sides numeric; a non-numeric side gives "0" (false), e.g. "a" >
            ' 1 is false.
            Dim sRslt As String = "0"
            If Not CCommon.IsNum(v_sRes1) Then Return sRslt     '数値以外なら処理しない
            If Not CCommon.IsNum(v_sRes2) Then Return sRslt

            Dim v1 As Double = Double.Parse(v_sRes1)
            Dim v2 As Double = Double.Parse(v_sRes2)
            Select Case Kind
                Case OperatorElm.EKind.GREATER
                    If v1 > v2 Then sRslt = "1"
                Case OperatorElm.EKind.GREATER_EQ
                    If v1 >= v2 Then sRslt = "1"
                Case OperatorElm.EKind.LESS
                    If v1 < v2 Then sRslt = "1"
                Case OperatorElm.EKind.LESS_EQ
                    If v1 <= v2 Then sRslt = "1"
            End Select
            Return sRslt
        End Function

    End Class

#Region "パブリック関数"

    ''' <summary>
    ''' 新しい自身インスタンスを生成する
    ''' </summary>
    ''' <param name="v_sFormula">計算式</param>
    ''' <returns>自身インスタンス</returns>
    ''' <remarks></remarks>
    Public Shared Function GetEvalObj(ByVal v_sFormula As String) As CEval
        Dim oEval As New CEval
        oEval.MakeBinTree(v_sFormula)    '2分木インスタンス生成
        Return oEval
    End Function

    'コンストラクタ
    Public Sub New()
        m_lstVarList = New CList
        m_lstRepList = New CList
        m_oBinTree = New CBinTree
    End Sub

    '文字列を解析。
    Public Shared Function ParseSimple(ByVal v_sFormula As String) As Boolean
        ' Only characters are checked, not structure, so unbalanced brackets or "1++2" still pass.
        v_sFormula = v_sFormula.Trim
        For i As Integer = 0 To v_sFormula.Length - 1
            If Not OperatorElm.IsValidChar(v_sFormula(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    '変数一覧取得
    Public Function GetReplaceList() As CList
        Return m_lstVarList
    End Function

    '置き換え情報を設定
    Public Sub SetReplaceVal(ByVal v_sFr As String, ByVal v_sTo As String)
        ' Pairs variable name v_sFr with value v_sTo. ReplaceKeywordVal looks entries up by a
        ' leaf's variable text.
        m_lstRepList.Add(v_sTo, v_sFr)
    End Sub

    '置き換え情報を全削除
    Public Sub ReplaceInfoClear()
        m_lstRepList.Clear()
    End Sub

    'エラーチェック
    Public Function ErrChk() As Boolean
        Dim oRootNode As OperatorElm = m_oBinTree.RootNode
        Return True
    End Function

    '置き換えた値で計算を実行し結果を返す
    Public Function Eval() As String
        Dim oTopElm As OperatorElm = m_oBinTree.RootNode
        ' An empty tree yields "0", because the Integer 0 converts to the String return type. A
        ' result that is Nothing or empty also yields "0".
        If IsNothing(oTopElm) Then Return 0
        ' Replacement must run before Oprt, because values are written into the leaf nodes
        ' themselves.
        oTopElm.ReplaceKeywordVal(m_lstRepList)   'Val(変数の値)の置き換え
        Dim sRslt As String = m_oBinTree.Oprt()
        If IsNothing(sRslt) Then Return 0
        If sRslt.Length = 0 Then Return 0
        Return sRslt
    End Function
#End Region

#Region "プライベート関数"
    'リストから2分木生成
    Public Sub MakeBinTree(ByVal v_sFormula As String)
        ' An empty formula gives Nothing as the root passed to AddNode.
        m_oBinTree.AddNode(pMakeElmList(v_sFormula))
    End Sub

    '文字列解析
    Private Function pMakeElmList(ByVal v_sFormula As String) As OperatorElm
        ' Scans left to right and cuts operand text between operators. Each operator becomes a
        ' node whose NodeL is the operand before it, and that same operand node also becomes NodeR
        ' of the previous operator. Trace for a+b*2: '+' gets NodeL a; '*' gets NodeL b, which
        ' also becomes NodeR of '+'; after the loop, 2 becomes NodeR of '*'.
        Dim oElmTop As OperatorElm = Nothing        '先頭のノード
        Dim oElmPrev As OperatorElm = Nothing       '直前に作成したノード
        Dim oElmInBrackets As OperatorElm = Nothing
        Dim iStartIdxNext As Integer = 0

        v_sFormula = v_sFormula.Trim()
        For i As Integer = 0 To v_sFormula.Length - 1
            Dim vChar As Char = v_sFormula(i)   '要素取得
            Dim bAddNode As Boolean = False     'ノード作成済みフラグ
            Dim iIdxStartPrev As Integer = -1
            Dim iIdxEndPrev As Integer = -1
            Dim sOprtr As String = ""           '要素の文字列

            If vChar = "(" Then                   '※（）付加演算が出現したら。鬼の再帰関数。
                ' The group inside the brackets is parsed recursively and held until the next
                ' operator uses it as its left operand, or until the text ends. For a*(b+c)-d, the
                ' (b+c) subtree becomes NodeL of '-' and NodeR of '*'. With no matching bracket,
                ' the '(' stays in the operand text.
                Dim iIdxBracketEnd As Integer = CSrchRep.SearchPairBracket(v_sFormula, "("c, ")"c, i + 1)
                If iIdxBracketEnd >= 0 Then
                    Dim sInBrackets As String = CSrchRep.SubStr(v_sFormula, i + 1, iIdxBracketEnd - 1)
                    oElmInBrackets = pMakeElmList(sInBrackets)
                    i = iIdxBracketEnd
                    iStartIdxNext = i + 1
                End If

            ElseIf OperatorElm.IsOperator(vChar) Then   '演算子なら
                ' The left operand is the text from the previous start up to just before this
                ' operator.
                iIdxStartPrev = iStartIdxNext
                iIdxEndPrev = i - 1
                bAddNode = True
                sOprtr = vChar
                iStartIdxNext = i + 1

            ElseIf OperatorElm.IsLogicOperator(vChar) Then  '論理型演算子なら
                sOprtr = vChar

                ' A logic character at the very end creates no node. A pair such as ">=" becomes
                ' one two-character operator, and i skips its second character. '<' or '>' before
                ' any other character stands alone. A lone '=', '&' or '|' creates no node.
                If i + 1 < v_sFormula.Length Then
                    If OperatorElm.IsLogicOperator(v_sFormula(i + 1)) Then  '==, >=, <=, &&, || 直前の文字と合わせた2文字で演算判断。
                        sOprtr &= v_sFormula(i + 1)
                        iIdxStartPrev = iStartIdxNext
                        iIdxEndPrev = i - 1
                        bAddNode = True
                        i += 1
                    ElseIf OperatorElm.IsSingleLogicOperator(vChar) Then    '直前の文字と合わせなければ演算判断できない文字。< or > なら次の文字までは含めない。
                        '文字種だけで判定していい。
                        iIdxStartPrev = iStartIdxNext
                        iIdxEndPrev = i - 1
                        bAddNode = True
                    End If
                End If
                ' The next operand starts after the consumed characters, e.g. in x>=5 it starts at
                ' the 5.
                iStartIdxNext = i + 1
            End If

            If bAddNode Then    '新ノード作成
                Dim oElm As New OperatorElm(sOprtr)  'ノード生成
                ' A pending bracket subtree takes the place of the text operand.
                If Not IsNothing(oElmInBrackets) Then

                    oElm.NodeL = oElmInBrackets
                    oElmInBrackets = Nothing

                Else    '計算式
                    Dim sValLeft As String = CSrchRep.SubStr(v_sFormula, iIdxStartPrev, iIdxEndPrev)
                    sValLeft = sValLeft.Trim()
                    If sValLeft.Length > 0 Then                '空文字列なら左側ノードは作成しない
                        oElm.NodeL = pMakeNewElm(sValLeft)
                    End If
                End If

                If Not IsNothing(oElmPrev) Then oElmPrev.NodeR = oElm.NodeL  '一つ前のノードのNodeRに今作ったノードのNodeLを設定

                If IsNothing(oElmTop) Then          'Topノードの作成
                    oElmTop = oElm
                Else
                    ' The new node becomes the top only when AddIfHighPriority on the current top
                    ' returns False; the Priority set through Kind drives that choice.
                    If Not oElmTop.AddIfHighPriority(oElm) Then   '優先順位検証
                        oElmTop = oElm                      '優先順位高い場合、順序入れ替え。
                    End If
                End If

                oElmPrev = oElm
                oElm = Nothing
            End If
        Next
        'ループ終了後のノード作成
        If iStartIdxNext < v_sFormula.Length Then
            Dim sValRight As String = CSrchRep.SubStr(v_sFormula, iStartIdxNext, v_sFormula.Length - 1)
            sValRight = sValRight.Trim()
            If sValRight.Length > 0 Then
                If Not IsNothing(oElmPrev) Then
                    oElmPrev.NodeR = pMakeNewElm(sValRight)
                Else
                    oElmTop = pMakeNewElm(sValRight)
                End If
            End If
        Else
            ' A formula ending in a bracket group gives that subtree to the last operator as its
            ' right operand. For "(a+b)" the subtree is the whole result.
            If Not IsNothing(oElmInBrackets) Then

                If Not IsNothing(oElmPrev) Then
                    oElmPrev.NodeR = oElmInBrackets
                Else
                    oElmTop = oElmInBrackets
                End If

            End If
        End If
        Return oElmTop
    End Function

    ''' <summary>
    ''' 新しいノード生成
    ''' </summary>
    ''' <param name="v_sVal">値文字列</param>
    ''' <returns>値を設定した新規ノード</returns>
    ''' <remarks></remarks>
    Private Function pMakeNewElm(ByVal v_sVal As String) As OperatorElm
        ' Every operand becomes a SUPER leaf holding its text. Text that is not numeric, not
        ' wrapped in quotes and not yet listed is recorded as a variable, so price is recorded
        ' while 3.5 and a quoted abc are not. The Contains check keeps each name once.
        Dim oElm As New OperatorElm("")
        oElm.Val = v_sVal
        If Not CCommon.IsNum(v_sVal) AndAlso _
           Not (v_sVal.StartsWith("""") And v_sVal.EndsWith("""")) AndAlso _
           Not m_lstVarList.Contains(v_sVal) Then
            m_lstVarList.Add(v_sVal, v_sVal)
        End If
        Return oElm
    End Function

#End Region

End Class
