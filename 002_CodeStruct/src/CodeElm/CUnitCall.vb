' CUnitCall models a call or a new-expression. ParseIn (used by MakeUnit with a fragment range)
' and Parse (used by MakeUnitOld with a root fragment) both fill FuncNm, VarNm and CallPhrase.
' Both then hand the argument fragment to pParseArgByFrag, which makes one unit per argument
' through CUnitCalcExp.MakeLogic. Later passes resolve more: SetClassNmToMethodCall finds ClassNm
' from a declared variable whose name equals VarNm. SetFuncLink looks up the called CBlockFunc and
' records caller and callee lists on both sides. GetFuncCallElm collects one entry per call key.
Imports Util
Imports Util.CCommon

Namespace CodeElm
Public Class CUnitCall
    Inherits CUnit

#Region "変数"
    Public CallPhrase As String = ""
    Public CallPhraseWithArg As String = ""
    ''' <summary>
    ''' 引数一覧
    ''' value = 各引数に対する値用の計算式。
    ''' </summary>
    ''' <remarks></remarks>
    Public ArgList As New CList
    ''' <summary>
    ''' 関数名
    ''' </summary>
    ''' <remarks></remarks>
    Public FuncNm As String = ""

    ''' <summary>
    ''' Set by Parse when "new" is followed by a bracket. The bracket text then goes into CallPhrase
    ''' and no arguments are parsed.
    ''' </summary>
    Public IsNewArray As Boolean = False

    ''' <summary>
    ''' VarNm is the receiver part of a.f or a-&gt;f. A non-empty VarNm makes IsClassMethod True.
    ''' ParseIn always copies FuncNm into VarNm.
    ''' </summary>
    Public VarNm As String = ""
    Public ClassNm As String = ""

    ''' <summary>
    ''' call funcName()の部分のパースをする。
    ''' </summary>
    ''' <param name="v_oRootFrag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Parse(ByVal v_oRootFrag As CCodeFragment) As CCodeFragment

        ' The base Parse sets Code, and for a->b style names also SpecialNameElm, which decides
        ' below whether the name is split.
        MyBase.Parse(v_oRootFrag)

        Dim oElmStartArg As CCodeFragment

        Dim oElm As CCodeFragment
        ' A "(" followed by another "(" is a call through a parenthesised expression. The
        ' arguments are in the second parenthesis.
        If v_oRootFrag.Code = "(" And v_oRootFrag.NextCode = "(" Then
            ' call hoge()() の場合
            ' function hoge()
            CallPhrase = Code
            oElmStartArg = v_oRootFrag.ElmNext

        ElseIf v_oRootFrag.Code = "(" Then
            CallPhrase = ""
            oElmStartArg = v_oRootFrag

        ElseIf v_oRootFrag.Code.ToLower = "new" Then
            CallPhrase = v_oRootFrag.Code & " "
            oElm = v_oRootFrag.ElmNext
            ' Example: for new Foo(1), "Foo" has a "(" child, so CallPhrase becomes "new Foo" and
            ' the arguments come from that child. If no sibling has such a child, oElm ends as
            ' Nothing and there are no arguments.
            Do
                CallPhrase &= oElm.Code
                If oElm.HasChild Then
                    Select Case oElm.ElmChild.Code
                        Case "(", "["
                            Exit Do
                    End Select
                End If
                oElm = oElm.ElmNext
            Loop While oElm IsNot Nothing

            oElmStartArg = Nothing
            If oElm IsNot Nothing Then oElmStartArg = oElm.ElmChild

            ' In an array new, the bracket text is appended to CallPhrase and the arguments are
            ' cleared, so the size is not parsed as an argument.
            If oElmStartArg IsNot Nothing AndAlso oElmStartArg.Code = "[" Then
                'NEWで配列を定義する場合。
                IsNewArray = True
                CallPhrase &= oElm.ElmChild.GetCodeToEndWithoutBlankWithChild
                oElmStartArg = Nothing
            End If

        Else
            ' The ordinary case: the name is Code and the arguments are in the root's child.
            CallPhrase = Code
            oElmStartArg = v_oRootFrag.ElmChild
        End If

        FuncNm = CallPhrase
        ' Special names are left unsplit, so FuncNm stays the full CallPhrase.
        If Not IsSpecialName() Then
            Dim sPhrase As String = CallPhrase
            ' Only the last two "." parts are examined. "a.b.c" gives VarNm "b" and FuncNm "c". If
            ' the last part contains "->", it is split on "->" below instead. If only the part before
            ' it does, the two parts are joined with "->" and split below.
            If sPhrase.Contains(".") Then
                'value0.value1->value2の場合に、
                '先頭からsplit(".")を実行する場合と逆になる場合が発生するので
                Dim sElms As String() = sPhrase.Split(".")
                ' Split on a string containing "." yields at least two parts, so both indexes are
                ' valid.
                Dim sElm1 As String = sElms(sElms.Length - 2)
                Dim sElm2 As String = sElms(sElms.Length - 1)
                If sElm2.IndexOf("->") >= 0 Then
                    sPhrase = sElm2
                ElseIf sElm1.IndexOf("->") >= 0 Then
                    sPhrase = sElm1 & "->" & sElm2
                Else
                    VarNm = sElm1
                    FuncNm = sElm2
                End If
            End If

            ' The loop keeps only the last "->" pair. Example: "a->b->c" first gives s2 "b->c",
            ' which still contains "->"; the next pass gives VarNm "b" and FuncNm "c". The test
            ' nIdx > 0 leaves a leading "->" unsplit.
            Dim nIdx As Integer = sPhrase.IndexOf("->")
            Do While nIdx > 0
                Dim s1 As String = sPhrase.Substring(0, nIdx)
                Dim s2 As String = sPhrase.Substring(nIdx + 2)
                nIdx = s2.IndexOf("->")
                If nIdx < 0 Then
                    VarNm = s1
                    FuncNm = s2
                    Exit Do
                Else
                    sPhrase = s2
                End If
            Loop
        End If


        pParseArgByFrag(oElmStartArg)

        Return v_oRootFrag.ElmNext
    End Function

    ''' <summary>
    ''' A comma node gives one unit per entry. A fragment with a child gives one argument. Anything
    ''' else, such as an empty parenthesis, adds no arguments.
    ''' </summary>
    Private Sub pParseArgByFrag(v_oStartArg As CCodeFragment)


        If v_oStartArg IsNot Nothing Then
            If v_oStartArg.IsCommaNode Then
                ' Comma entries may be strings or fragments, so they are passed as Object and
                ' pParseArg sorts them out.
                For Each oElm As Object In v_oStartArg.CommaNodes
                    Dim oUnit As CUnit = pParseArg(oElm)
                    ArgList.Add(oUnit, Nothing)
                Next
            ElseIf v_oStartArg.HasChild Then
                Dim oUnit As CUnit = pParseArg(v_oStartArg.ElmChild)
                ArgList.Add(oUnit, Nothing)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Example: when fr equals to ("foo" with a "(" child), FuncNm is "foo". For a range ending in
    ''' "run(", the text up to the fragment before "run" is joined with "run", and "new" gets a
    ''' space: "new Foo".
    ''' </summary>
    Public Overrides Sub ParseIn(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment)
        Dim oArgFrag As CCodeFragment

        ' *Call* hoge(123)... の[*]の部分
        If v_oElmFr.Equals(v_oElmTo) Then
            FuncNm = v_oElmFr.Code
            VarNm = FuncNm
            oArgFrag = v_oElmFr.ElmChild
        Else
            ' v_oElmTo.ElmPre is read here, so a multi-fragment range needs a predecessor for its
            ' last fragment.
            FuncNm = GetCodeByFragment(v_oElmFr, v_oElmTo.ElmPre)
            If v_oElmTo.HasChild Then
                If FuncNm = "new" Then
                    FuncNm &= " " & v_oElmTo.Code
                Else
                    FuncNm &= v_oElmTo.Code
                End If

                oArgFrag = v_oElmTo.ElmChild
            Else
                ' A last fragment with no child is itself taken as the argument holder.
                oArgFrag = v_oElmTo
            End If
            VarNm = FuncNm
        End If

        CallPhrase = FuncNm
        ' This full text, arguments included, is what GetCode returns.
        CallPhraseWithArg = GetCodeByFragment(v_oElmFr, v_oElmTo)


        pParseArgByFrag(oArgFrag)

    End Sub


    ''' <summary>
    ''' A string argument is parsed into a temporary fragment, turned into a unit, and the temporary
    ''' fragment is then deleted. A fragment argument belongs to the caller's tree and is not
    ''' deleted.
    ''' </summary>
    Private Shared Function pParseArg(v_oArgItem As Object) As CUnit
        Dim oUnit As CUnit = Nothing
        Dim oCode As CCodeFragment = Nothing
        Dim bDelete As Boolean = False

        If v_oArgItem.GetType.Equals(GetType(String)) Then
            Dim sCode As String = CType(v_oArgItem, String)
            If sCode = "" Then
                oCode = Nothing
            Else
                oCode = CMakeFragment.MakeFragment(sCode)
                bDelete = True
            End If
        Else
            oCode = CType(v_oArgItem, CCodeFragment)
        End If


        ' An empty string gives an empty CUnit, so an empty argument still takes a slot and
        ' argument positions are kept.
        If oCode Is Nothing Then
            oUnit = New CUnit
        Else
            oUnit = CUnitCalcExp.MakeLogic(oCode, oCode.GetNextEnd)
            If bDelete Then
                oCode.Delete()
            End If
        End If


        Return oUnit
    End Function


#End Region


#Region "関数リンク"
    ''' <summary>
    ''' Stays Nothing until SetFuncLink finds a matching function.
    ''' </summary>
    Public CalledFunc As CBlockFunc

    ''' <summary>
    ''' Every call site is added to CallingUnitList. The caller-to-callee pairing is recorded only
    ''' once per pair of functions.
    ''' </summary>
    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)

        'とりあえず関数というカテゴリだけで登録する
        CalledFunc = v_oGrobal.SearchFuncElm(Me)

        If CalledFunc IsNot Nothing Then
            ' 呼び出し元   <CUnitCall>
            ' 呼び出し先   <CBlockFunc>
            ' ■呼び出し先に呼び出し元で何回やられてるかをリストで教える。呼び出し元がどんな場合何回やられてるか
            CalledFunc.CallingUnitList.Add(Me, Nothing)

            Dim oCallingFunc As CBlockFunc = Me.GetParentFunc()
            ' 呼び出し元 CallingFunc

            If oCallingFunc IsNot Nothing Then
                With CalledFunc.CallingFuncList
                    ' The caller and callee lists and the same-file or other-file flags are
                    ' updated only the first time this caller is linked to this callee.
                    If Not .ContainsByObj(oCallingFunc) Then
                        .Add(oCallingFunc, Nothing)
                        With oCallingFunc.FuncCallList
                            If Not .ContainsByObj(CalledFunc) Then
                                .Add(CalledFunc, Nothing)
                            End If
                        End With

                        If oCallingFunc.IsSameFile(CalledFunc) Then
                            '同一ファイル内の場合
                            oCallingFunc.IsCallingInside = True
                            CalledFunc.IsCalledByInside = True
                        Else
                            oCallingFunc.IsCallingOutside = True
                            CalledFunc.IsCalledByOutside = True
                        End If
                    End If
                End With
            End If

        End If
    End Sub
#End Region


#Region "初期設定"
    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)

        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

        Dim oElm As CUnit
        For Each oElm In ArgList
            oElm.SetParentBlock(Me, v_oParentBlock)
        Next
    End Sub
#End Region


#Region "関数一覧"
    ''' <summary>
    ''' The key is FuncNm, or "ClassNm:FuncNm" for a method. For example, run on a Foo variable
    ''' gives "Foo:run". The first call with a given key is kept.
    ''' </summary>
    Public Overrides Sub GetFuncCallElm(v_lstElms As Util.CList)
        Dim lst As Util.CList = v_lstElms
        Dim sKey As String = FuncNm
        If Me.IsClassMethod Then
            sKey = ClassNm & ":" & sKey
        End If
        If Not lst.Contains(sKey) Then
            lst.Add(Me, sKey)
        End If
    End Sub
    ''' <summary>
    ''' Arguments are resolved first, so nested method calls get their class too. The search stops
    ''' at the first declaration whose VarNm matches.
    ''' </summary>
    Public Overrides Sub SetClassNmToMethodCall(v_lstListOfVars As CList)

        Dim oArg As CUnit
        For Each oArg In ArgList
            oArg.SetClassNmToMethodCall(v_lstListOfVars)
        Next
        If Me.IsClassMethod Then


            Dim oLst As CList
            For Each oLst In v_lstListOfVars
                For Each oUnit As CUnitVarDeclr In oLst
                    If oUnit.VarNm = Me.VarNm Then
                        Me.Var = oUnit
                        Me.ClassNm = oUnit.VarType
                        ' The type is cut at the first "*" and trimmed. For example, "Foo *"
                        ' becomes "Foo ", then "Foo". A "*" at position 0 is not cut.
                        Dim nIdx As Integer = Me.ClassNm.IndexOf("*")
                        If nIdx > 0 Then
                            Me.ClassNm = Me.ClassNm.Substring(0, nIdx)
                        End If
                        Me.ClassNm = Me.ClassNm.Trim
                        Return
                    End If
                Next
            Next
        End If
    End Sub

#End Region

    Public Var As CUnit
    Public Function IsClassMethod() As Boolean
        If VarNm.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This gives "Foo::run" when the class is known. If the receiver's class was not found it
    ''' falls back to CallPhrase, and for a plain call it gives FuncNm.
    ''' </summary>
    Public Function GetFuncNmWithClass() As String
        If IsClassMethod() Then
            If ClassNm.Length > 0 Then
                Return ClassNm & "::" & FuncNm
            Else
                Return CallPhrase
            End If
        Else
            Return FuncNm
        End If
    End Function

    Public Overrides Function GetCode() As String
        Return CallPhraseWithArg
    End Function

    ''' <summary>
    ''' The result can be Nothing even when the name matches, if SetFuncLink found no function.
    ''' </summary>
    Public Overrides Function GetElmByName(v_sElmName As String) As CBlockFunc
        If FuncNm = v_sElmName Then
            Return CalledFunc
        Else
            Return Nothing
        End If
    End Function

    Public Sub New()
        UnitKind = EUnitKind.FUNC_CALL
    End Sub
End Class
End Namespace
