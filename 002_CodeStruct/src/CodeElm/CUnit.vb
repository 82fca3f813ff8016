' CUnit models one operand-level piece of parsed code built from a range of CCodeFragment nodes.
' The shared MakeUnit factory inspects that range, picks a subclass (variable declaration, call,
' array initializer or plain unit) and then runs its ParseIn or Parse. ChkCast, MakeCastVar,
' MakeCastCode and MakeCastUnit recognise a parenthesised type in front of an operand and record
' its text in CastCode. SetDecorateInfo copies pointer and prefix/suffix operator text from the
' fragment, and GetDecorateCode wraps Code with it whenever GetCode rebuilds the text.
Imports Util.CCommon

Namespace CodeElm
Public Class CUnit
    Inherits CBase
#Region "メンバ"
    ''' <summary>
    ''' Defaults to NORM. Subclass constructors overwrite it (ARRAY in CUnitAry, FUNC_CALL in
    ''' CUnitCall), and MakeLabel sets LABEL.
    ''' </summary>
    Public UnitKind As EUnitKind = EUnitKind.NORM

    ''' <summary>
    ''' キャストがある場合のキャスト情報。
    ''' </summary>
    ''' <remarks></remarks>
    Public CastCode As String = ""

    ''' <summary>
    ''' These three strings are filled only by SetDecorateInfo. GetDecorateCode puts SubOperatorBef
    ''' before Code and SubOperatorAft after it, then puts Pointer in front of both.
    ''' </summary>
    Public Pointer As String = ""
    Public SubOperatorBef As String = ""
    Public SubOperatorAft As String = ""

    ''' <summary>
    ''' アドレスやポインタの頭が付く名前の場合
    ''' p->aa とか &bb とか
    ''' </summary>
    ''' <remarks></remarks>
    Public SpecialNameElm As CUnit = Nothing
#End Region

#Region "継承メソッド"
    Public Sub New()
        MyBase.New()
        ' The base constructor runs first, so ElmKind is always LOGIC_UNIT for this class and its
        ' subclasses.
        ElmKind = EElmKind.LOGIC_UNIT
    End Sub

    Public Shared Function MakeUnit(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As CUnit
        ' Passing False, False keeps both declaration detection and call detection enabled.
        Return MakeUnit(v_oElmFr, v_oElmTo, False, False)
    End Function
    ''' <summary>
    ''' The declaration test runs before any other test. A range that CUnitVarDeclr.IsDclr accepts
    ''' therefore becomes a declaration even when it ends in a parenthesis.
    ''' </summary>
    Public Shared Function MakeUnit(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment, v_bNoFuncCall As Boolean, v_bNoDclr As Boolean) As CUnit
        Dim iUnitKind As EUnitKind = EUnitKind.NORM

        'ただし、関数呼び出しの場合は定義部分にしか無く、
        'そこから探しにくいのでここの処理で対処
        If Not v_bNoDclr And CUnitVarDeclr.IsDclr(v_oElmFr, v_oElmTo) Then
            Dim oElm As New CUnitVarDeclr
            oElm.ParseIn(v_oElmFr, v_oElmTo)
            Return oElm
        End If

        ' The range is treated as a call when its last fragment is "(" or when the last fragment's
        ' child is "(".
        If v_oElmTo.ChildCode = "(" Or v_oElmTo.Code = "(" Then
            iUnitKind = EUnitKind.FUNC_CALL
        ElseIf v_oElmFr.Code.ToLower = "new" And v_oElmTo.ChildCode = "[" Then
            iUnitKind = EUnitKind.FUNC_CALL
        ElseIf v_oElmFr.Code = "{" Then
            iUnitKind = EUnitKind.ARRAY_VAL
        End If

        Dim oUnit As CUnit
        If iUnitKind = EUnitKind.FUNC_CALL Then
            oUnit = New CUnitCall
            oUnit.ParseIn(v_oElmFr, v_oElmTo)
        ElseIf iUnitKind = EUnitKind.ARRAY_VAL Then
            oUnit = New CUnitAryVal
            ' The initializer is parsed from the brace's child when there is one, otherwise from
            ' the brace itself if it is a comma node. If neither holds, the unit is returned with
            ' an empty Code.
            If v_oElmFr.HasChild Then
                oUnit.Parse(v_oElmFr.ElmChild)
            ElseIf v_oElmFr.IsCommaNode Then
                oUnit.Parse(v_oElmFr)
            End If
        Else
            oUnit = New CUnit
            oUnit.ParseIn(v_oElmFr, v_oElmTo)
        End If
        Return oUnit
    End Function

    ''' <summary>
    ''' This variant classifies by the children of the first fragment and can also produce CUnitAry.
    ''' It honours v_bNoFuncCall and tests for a declaration only after every other kind has failed.
    ''' It uses Parse instead of ParseIn for calls and arrays.
    ''' </summary>
    Public Shared Function MakeUnitOld(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment _
                                    , v_bNoFuncCall As Boolean, v_bNoDclr As Boolean) As CUnit
        Dim iUnitKind As EUnitKind = EUnitKind.NORM


        If v_oElmFr.HasChild Then
            'Unit内にComma構文がない場合(括弧内なので。普通に太客付き)
            If v_oElmFr.Code = "{" Then
                iUnitKind = EUnitKind.ARRAY_VAL
            ElseIf v_oElmFr.Code = "(" And v_oElmFr.HasChild And v_oElmTo.Code = "(" Then
                If v_oElmTo.IsCommaNode Then
                    iUnitKind = EUnitKind.FUNC_CALL
                ElseIf Not v_oElmTo.HasChild Then
                    iUnitKind = EUnitKind.FUNC_CALL
                End If

            Else
                ' The first child's opening symbol decides the kind. "(" means a call unless
                ' v_bNoFuncCall is set, and "[" means indexed access.
                Select Case v_oElmFr.ElmChild.Code
                    Case "("
                        If Not v_bNoFuncCall Then
                            iUnitKind = EUnitKind.FUNC_CALL
                        End If
                    Case "["
                        iUnitKind = EUnitKind.ARRAY
                End Select
            End If

        Else
            ' With no child, a parenthesis or brace counts only when it carries comma-separated
            ' contents.
            If v_oElmFr.Code = "(" And v_oElmFr.IsCommaNode Then
                iUnitKind = EUnitKind.FUNC_CALL
            ElseIf v_oElmFr.Code = "{" And v_oElmFr.IsCommaNode Then
                iUnitKind = EUnitKind.ARRAY_VAL
            ElseIf v_oElmFr.Code.ToLower = "new" Then
                'New構文の場合
                Dim oElm As CCodeFragment = v_oElmFr
                ' The scan follows ElmNext to the end of the sibling chain, not just to v_oElmTo.
                ' It stops at the first sibling whose child is "(" or "[".
                Do
                    If oElm.HasChild Then
                        Select Case oElm.ElmChild.Code
                            Case "(", "["
                                iUnitKind = EUnitKind.FUNC_CALL
                                Exit Do
                        End Select
                    End If
                    oElm = oElm.ElmNext
                Loop While oElm IsNot Nothing
            End If
        End If

        Dim oUnit As CUnit
        If iUnitKind = EUnitKind.FUNC_CALL Then
            oUnit = New CUnitCall
            oUnit.Parse(v_oElmFr)
        ElseIf iUnitKind = EUnitKind.ARRAY Then
            oUnit = New CUnitAry
            oUnit.Parse(v_oElmFr)
        ElseIf iUnitKind = EUnitKind.ARRAY_VAL Then
            oUnit = New CUnitAryVal
            If v_oElmFr.HasChild Then
                oUnit.Parse(v_oElmFr.ElmChild)
            ElseIf v_oElmFr.IsCommaNode Then
                oUnit.Parse(v_oElmFr)
            End If
        Else
            If Not v_bNoDclr And CUnitVarDeclr.IsDclr(v_oElmFr, v_oElmTo) Then
                oUnit = New CUnitVarDeclr
                oUnit.ParseIn(v_oElmFr, v_oElmTo)
            Else
                oUnit = New CUnit
                oUnit.ParseIn(v_oElmFr, v_oElmTo)
            End If
        End If
        Return oUnit
    End Function


    ''' <summary>
    ''' Only Code and the LABEL kind are set. No decoration or cast info is copied from the
    ''' fragment.
    ''' </summary>
    Public Shared Function MakeLabel(v_oElm As CCodeFragment) As CUnit

        Dim oUnit As New CUnit With {
            .Code = v_oElm.Code,
            .UnitKind = EUnitKind.LABEL
        }
        Return oUnit
    End Function


    ''' <summary>
    ''' Worked example: for (int)x, the bracket has child "int" and the next fragment starts with a
    ''' letter, so the result is True. For (char *)p, the child run is "char", "*", and the only
    ''' operator is "*", so the result is True. For (p)-&gt;x, the next fragment starts with '-', so
    ''' the result is False.
    ''' </summary>
    Public Shared Function ChkCast(v_oElmBracket As CCodeFragment) As Boolean
        If v_oElmBracket.Code <> "(" Then
            Return False
        ElseIf Not v_oElmBracket.HasChild Then
            Return False
        End If

        ' 次の行頭が記号以外ならキャストとする。
        ' 行頭が記号でも右辺が括弧だったらキャストとする。
        If Not v_oElmBracket.HasNext Then
            Return False
        Else
            ' Only the first character of the following fragment is examined.
            Select Case v_oElmBracket.ElmNext.Code(0)
                Case "("
                    ' 右辺が括弧なのでキャストOK
                Case Else
                    If Char.IsLetterOrDigit(v_oElmBracket.ElmNext.Code(0)) _
                        Or v_oElmBracket.ElmNext.Code(0) = "_" Then
                        ' 文字なのでキャストOK
                        ' 次の要素が括弧で無く文字列で、括弧内がポインタでもキャストOK
                    ElseIf v_oElmBracket.ElmNext.Mode = CCodeFragment.EMode.QUART Then
                        ' クォートで囲われた文字列の場合はキャストOK
                    Else
                        Return False
                    End If
            End Select
        End If


        ' 括弧の中身が以下以外の場合
        ' １つの符号名称である。
        '  → *以外の記号は許可しないだけ
        ' ２つの符号名称＋符号である。
        '  → *以外の記号は許可しない、ただし通常の演算子+ - * / は許可しない。

        Dim oElmSign As CCodeFragment = v_oElmBracket.ElmChild

        Select Case oElmSign.Code
            ' A child starting with "*" is rejected.
            Case "*"
                ' *以外の記号は許可しないだけ
                ' If *ab とかだと困るので *だけは許可しない
                Return False

            ' A nested parenthesis as the first child means this is a grouped expression, not a
            ' type.
            Case "("
                Return False
            Case Else
                ' *以外の記号は許可しないだけ
                If oElmSign.HasChild Then
                    Return False
                End If

                ' The single-child case: one name inside the parentheses.
                If oElmSign.ElmNext Is Nothing Then
                    ' 単一のの記号系の場合は
                    '＊を含んでいる場合だけキャストを許可する

                    For i1 As Integer = 0 To oElmSign.Code.Length - 1
                        ' Member access such as (a.b) or (p->x) is rejected because its text
                        ' contains '.', '-' or '>'.
                        Select Case oElmSign.Code(i1)
                            Case "-", ".", ">"
                                Return False
                        End Select
                    Next

                    ' A lone numeric child such as (128) is rejected when IsNum accepts its code.
                    If IsNum(oElmSign.Code) Then
                        ' (128)でも((char*)128)のようにキャストされる可能性があったため
                        ' 128 の場合の１つだけの数字の場合とする。
                        ' 文字列中に数字が含まれている場合は変数の可能性が高く、
                        ' 数字が単一である場合は数字の可能性が高い
                        Return False
                    End If

                Else
                    Dim oElm As CCodeFragment = oElmSign
                    Do While oElm IsNot Nothing

                        ' In a multi-part child run, any fragment that CUnitCalcExp.IsOperator
                        ' reports is allowed only if it is "*". Any nested child also rejects the
                        ' cast.
                        If CUnitCalcExp.IsOperator(oElm) Then
                            ' *だけは許可する。
                            Select Case oElm.Code
                                Case "*"
                                Case Else
                                    Return False
                            End Select
                        End If
                        If oElm.HasChild Then
                            Return False
                        End If
                        oElm = oElm.ElmNext
                    Loop

                End If
        End Select

        Return True
    End Function

    ''' <summary>
    ''' True only after Parse has built SpecialNameElm for a name like a-&gt;b.
    ''' </summary>
    Public Function IsSpecialName() As Boolean
        If SpecialNameElm IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' x->hogeとかの形のElmであればTrueを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsMultiVar() As Boolean
        Dim sCode As String = Code
        Select Case True
            Case sCode.Contains(".")
                Return True
            Case sCode.Contains("->")
                Return True
            Case Else
                sCode = Nothing
                Return False
        End Select
    End Function


    ''' <summary>
    ''' キャストの計算式を作る
    ''' </summary>
    ''' <param name="v_oElmBracket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeCastUnit(v_oElmBracket As CCodeFragment) As CUnit

        ' MakeCastVar skips over stacked casts to the operand. CastCode comes from the first
        ' bracket only.
        Dim oElmFrom As CCodeFragment = MakeCastVar(v_oElmBracket)

        Dim oUnit = CUnitCalcExp.MakeLogic(oElmFrom, oElmFrom)
        oUnit.CastCode = MakeCastCode(v_oElmBracket)

        Return oUnit
    End Function

    Public Shared Function MakeCastVar(v_oElmBracket As CCodeFragment) As CCodeFragment
        'キャストしてる場合のオブジェクトを返す
        Dim oElm As CCodeFragment = v_oElmBracket.ElmNext
        ' Example: starting from (int) in (int)(char)c, the loop visits (char). ChkCast accepts
        ' it, so the loop moves on to c and returns it.
        Do While ChkCast(oElm)
            oElm = oElm.ElmNext
        Loop
        Return oElm
    End Function

    ''' <summary>
    ''' Child codes are joined with single spaces. For example, children "unsigned" and "char" give
    ''' "unsigned char".
    ''' </summary>
    Public Shared Function MakeCastCode(v_oElmBracket As CCodeFragment) As String
        'キャストの型の文字列を返す
        Dim oElm As CCodeFragment = v_oElmBracket.ElmChild
        Dim sCode As String = ""
        Do While oElm IsNot Nothing
            If sCode.Length > 0 Then
                sCode &= " "
            End If
            sCode &= oElm.Code
            oElm = oElm.ElmNext
        Loop
        Return sCode
    End Function

    Public Overrides Function GetCode() As String
        Return GetDecorateCode(Code)
    End Function

    ''' <summary>
    ''' Example: Code "p", SubOperatorBef "++", Pointer "*" and CastCode "int" give "++p", then
    ''' "*++p", then "(int)*++p".
    ''' </summary>
    Public Function GetDecorateCode(sCode As String) As String

        If SubOperatorBef.Length > 0 Then
            sCode = SubOperatorBef & sCode
        End If
        If SubOperatorAft.Length > 0 Then
            sCode = sCode & SubOperatorAft
        End If
        If Pointer.Length > 0 Then
            sCode = Pointer & sCode
        End If
        If CastCode.Length > 0 Then
            sCode = "(" & CastCode & ")" & sCode
        End If

        Return sCode
    End Function

    ''' <summary>
    ''' Only non-empty fragment values overwrite the fields, so values set earlier survive a
    ''' fragment that has none.
    ''' </summary>
    Public Sub SetDecorateInfo(v_oElm As CCodeFragment)
        If v_oElm.Pointer.Length > 0 Then
            Pointer = v_oElm.Pointer
        End If
        If v_oElm.SubOperatorBef.Length > 0 Then
            SubOperatorBef = v_oElm.SubOperatorBef
        End If
        If v_oElm.SubOperatorAft.Length > 0 Then
            SubOperatorAft = v_oElm.SubOperatorAft
        End If
    End Sub


    ''' <summary>
    ''' A comma node is abbreviated as its first code, "...", then its SubCode. Otherwise the text
    ''' of the whole range is taken.
    ''' </summary>
    Public Overridable Sub ParseIn(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment)
        SetDecorateInfo(v_oElmFr)
        If v_oElmFr.IsCommaNode Then
            Code = v_oElmFr.Code & "..." & v_oElmFr.SubCode
        Else
            Code = GetCodeByFragment(v_oElmFr, v_oElmTo)
        End If
    End Sub
    Public Function GetCodeByFragment(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment) As String

        Return v_oElmFr.GetCode(v_oElmTo)

    End Function

    ''' <summary>
    ''' Parse does not apply SetDecorateInfo. It returns the next sibling so the caller can continue
    ''' walking the chain.
    ''' </summary>
    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment
        Dim oElm As CCodeFragment = v_oRootElm
        If oElm.IsSpecialName Then
            'a->b
            'a.b
            'などの場合
            '  aの部分のCCodeFragmentをb側から作る
            SpecialNameElm = CUnitCalcExp.MakeLogic(oElm.SubChild, oElm.SubChild.GetNextEnd)
            Code = SpecialNameElm.GetCode
        Else
            Dim sCode As String = oElm.Code
            If sCode = "(" And oElm.HasChild Then
                sCode &= oElm.ElmChild.Code
            End If
            sCode &= oElm.SubCode
            Code = sCode
        End If

        Return oElm.ElmNext
    End Function

#End Region

#Region "列挙"
    Public Enum EUnitKind
        NORM        '普通
        FUNC_CALL   'AAA(bbb)
        ARRAY       'aaa[bbb]
        CALC_EXP
        CALC_ELM
        VAR_DCLR    '変数宣言
        ARRAY_VAL   '配列宣言 { 0, 0, 0}等
        LABEL 'goto 用のラベル
    End Enum

#End Region

End Class
End Namespace
