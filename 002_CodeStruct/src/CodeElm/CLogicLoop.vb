' Models a for, while or do-while loop as one CUnitCondProc that holds the condition and the body.
' ParseForLoop is the entry point: it creates that unit and then dispatches on the keyword.
' CondProc is Nothing until then, so the forwarding overrides, GetCode and GetElmByName must not
' run before it. When a for header splits into exactly three ';' parts and pChkFor rejects them,
' pParseFor recasts the loop as init sentences placed in the caller's list ahead of a while loop
' whose body ends with the step sentences. GetCode writes the form chosen by Kind.
Option Explicit On
Option Strict On

Imports Util

Namespace CodeElm

  '-------------------------------------------------------------------------------
  '     繰り返し文クラス(for, while/do-while, )
  '-------------------------------------------------------------------------------
  Public Class CLogicLoop
    Inherits CLogic

    ''' <summary>
    ''' Trims the text and returns True only for "for", "while" or "do".
    ''' </summary>
    Public Shared Function ChkKeyword(ByVal v_sCode As String) As Boolean
      Dim RtV As Boolean = False

      Dim sCode As String = v_sCode.Trim
      Select Case sCode
        Case "for"
          RtV = True
        Case "while"
          RtV = True
        Case "do"
          RtV = True
        Case Else
      End Select

      Return RtV
    End Function

    Public Enum EKind
      FOR_LOOP
      WHILE_LOOP
      DO_LOOP
    End Enum
    ''' <summary>
    ''' Holds FOR_LOOP, the enum's first value, until one of the pParse functions sets it.
    ''' </summary>
    Public Kind As EKind

    Public CondProc As CUnitCondProc
    ''' <summary>
    ''' These four fields are filled only by the pattern-3 scan in pParseFor. ForStp becomes 1 when
    ''' the step starts with "+", -1 otherwise, and stays 0 if the scan never reaches the second
    ''' ';'.
    ''' </summary>
    Public ForVar As String = ""
    Public ForVarStart As String = ""
    Public ForVarLimit As String = ""
    Public ForStp As Integer = 0

    Public Sub New()
      Me.LogicKind = ELogicKind.LOOP_LOGIC
    End Sub

    Public Overrides Sub MakeVarList()
      Me.CondProc.MakeVarList()
    End Sub

    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)
      Me.CondProc.SetFuncLink(v_oGrobal)
    End Sub

    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
      MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
      Me.CondProc.SetParentBlock(Me, v_oParentBlock)
    End Sub
    '----------------------------------------------------------------------------------
    '  For文の解析のとりまとめ
    '     v_oRootElm: For文の開始CCodeFragment
    '           戻り値：解析終了位置のCCodeFragment
    '     v_lstElm:    初期化式要素リスト
    '----------------------------------------------------------------------------------
    Public Function ParseForLoop(v_oRootElm As CCodeFragment, v_lstElm As Util.CList) As CCodeFragment
      ' A fresh unit is made on each call. Its parents are set before InitByParent, which comes
      ' after them in this sequence.
      Me.CondProc = New CUnitCondProc
      Me.CondProc.ParentElm = Me
      Me.CondProc.ParentBlock = Me.ParentBlock
      Me.CondProc.InitByParent()
      Dim Elm As CCodeFragment = v_oRootElm
      Select Case v_oRootElm.Code.Trim
        Case "for"
          Me.pParseFor(v_oRootElm, v_lstElm)
          ' For and while return the sibling after the loop fragment, while do returns the sibling
          ' two places on, skipping its trailing while fragment as well.
          Return Elm.ElmNext
        Case "while"
          Me.CondProc.Parse(Elm.ElmChild)
          Me.pParseWhile(v_oRootElm)
          Return Elm.ElmNext
        ' A do loop needs a following sibling, and both it and the do fragment need nested
        ' children; their grandchildren are what ParseSub receives.
        Case "do"
          '       do [   {
          ' ElmChild-> ElmChild ... 
          Me.CondProc.ParseSub(Elm.ElmNext.ElmChild.ElmChild, Elm.ElmChild.ElmChild)
          Me.pParseDo(v_oRootElm)
          Return Elm.ElmNext.ElmNext
      End Select
      ' Reached only for an unrecognised keyword; CondProc already exists, but Kind and Code are
      ' unchanged.
      Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    '　　コードを取得する
    '----------------------------------------------------------------------------------
    Public Overrides Function GetCode() As String
      Dim RtS As String = ""
      ' FOR_LOOP writes the raw CondCode text. A while loop with a blank condition is written as
      ' "while (1)". A do loop is written as "do", then the body, then "while (cond);", with no
      ' separators added.
      Dim sCode As String = Me.CondProc.GetProcCode
      Dim sCond As String = ""
      Select Case Me.Kind
        Case EKind.FOR_LOOP
          sCond = Me.CondProc.CondCode
          RtS &= "for (" & sCond & ") " & vbCrLf & sCode
        Case EKind.WHILE_LOOP
          sCond = Me.CondProc.GetCondCode
          If sCond.Trim.Length = 0 Then
            sCond = "1"
          End If
          RtS &= "while (" & sCond & ") " & vbCrLf & sCode
        Case EKind.DO_LOOP
          sCond = Me.CondProc.GetCondCode
          RtS &= "do" & sCode & "while (" & sCond & ");"
      End Select
      Return RtS
    End Function
    '----------------------------------------------------------------------------------
    '   名前によって処理単位を取得
    '----------------------------------------------------------------------------------
    Public Overrides Function GetElmByName(v_sElmName As String) As CBlockFunc
      Dim Rt = Me.CondProc.Proc.GetElmByName(v_sElmName)
      If Rt IsNot Nothing Then
        Return Rt
      End If

      Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:for
    '    for([初期化]; [条件]; [後処理]) ※ ","による複数記載は現時点でサポートしない
    '     パターン1
    '       for([初期化];[条件];[後処理])※";"はセットで使用。","による複数記載あり
    '     パターン2
    '       for([初期化];[条件];[後処理])※";"はセットで使用。ただし[条件] は単純な形
    '     パターン3
    '       for([初期化];[条件];[後処理])※";"はセットで使用。ただし[条件], [後処理]は単純な形
    '     パターン4
    '       for([type] ) ※[条件]は単純な形成 a< b       [後処理]は+1:++, +2 +3
    '----------------------------------------------------------------------------------
    Private Function pParseFor(v_oRootElm As CCodeFragment, v_lstElm As Util.CList) As CCodeFragment
      Me.Kind = EKind.FOR_LOOP
      Me.Code = "for"

      Dim RootElm As CCodeFragment = v_oRootElm.ElmChild
      ' CondCode first holds the whole header text merged from the header's children. The body is
      ' parsed from the next sibling's child when one exists.
      Me.CondProc.CondCode = MergeCode(RootElm.ElmChild)
      If RootElm.HasNext AndAlso RootElm.ElmNext.HasChild Then
        Me.CondProc.Proc.Parse(RootElm.ElmNext.ElmChild)
      End If
      RootElm = Nothing

      '----------------------------------------------------------------------------------
      '       条件式を";"で区切る
      '----------------------------------------------------------------------------------
      If Me.CondProc.CondCode.Contains(";") = False Then
        '----------------------------------------------------------------------------------
        '   パターン4
        '----------------------------------------------------------------------------------
        Return Nothing
      Else
        ' Example: "i=0;i<n;i++" splits into three parts. A header with no ';' returns Nothing
        ' earlier, keeping Kind FOR_LOOP and the whole header as CondCode.
        Dim saCond() As String = Me.CondProc.CondCode.Split(";"c)
        If saCond.Length <> 3 Then
          ' Any other number of parts returns with Kind FOR_LOOP and the whole header text as the
          ' condition.
          Return Nothing                       ' 3文以外
        ElseIf pChkFor(saCond) = False Then

          '----------------------------------------------------------------------------------
          '       初期化、後処理を分離
          '----------------------------------------------------------------------------------
          Me.CondProc.CondCode = saCond(1)
          Dim lstInit As New Util.CList
          Dim lstStep As New Util.CList
          Dim oCond As CBase = Nothing
          ' This split works on fragments rather than on the split strings, so init and step
          ' become full sentences and the condition becomes a unit.
          pClassifyForCond(v_oRootElm, lstInit, oCond, lstStep)
          '----------------------------------------------------------------------------------
          '       初期化処理
          '----------------------------------------------------------------------------------
          For Each InitElm As CBase In lstInit
            ' Init sentences go into the caller's list before this loop is added at the end, so
            ' they come ahead of it in the enclosing block.
            v_lstElm.Add(InitElm)
          Next
          '----------------------------------------------------------------------------------
          '       条件式
          '----------------------------------------------------------------------------------
          If oCond IsNot Nothing Then
            Me.CondProc.CondElm = CType(oCond, CUnit)
          End If
          '----------------------------------------------------------------------------------
          '       後処理
          '----------------------------------------------------------------------------------
          For Each StepElm As CBase In lstStep
            ' Step sentences are appended after the body, so they run at the end of each pass.
            Me.CondProc.Proc.AddConts(StepElm)
          Next
          v_lstElm.Add(Me)
          ' pParseWhile switches Kind to WHILE_LOOP, so GetCode then writes "while (middle
          ' clause)".
          Return pParseWhile(v_oRootElm)
        End If
      End If
      '----------------------------------------------------------------------------------
      '   パターン3
      '----------------------------------------------------------------------------------
      Dim Elm As CCodeFragment = v_oRootElm.ElmChild.ElmChild
      ' Reached when pChkFor accepts the three parts. It counts fragments whose Code plus SubCode
      ' contain ';'. Example "i = 0 ; i < n ; i ++" gives ForVarStart "0", ForVarLimit "n", ForVar
      ' "i", and ForStp 1 when the "++" appears as the next code or as an operator before or after
      ' "i".
      Dim ForVarCnt As Integer = 0
      While (Elm IsNot Nothing)
        If (Elm.Code + Elm.SubCode).Contains(";") Then ForVarCnt += 1
        If ForVarCnt = 1 AndAlso (Elm.Code + Elm.SubCode).Contains(";") AndAlso Elm.ElmPre IsNot Nothing Then
          Me.ForVarStart = Elm.ElmPre.Code
        End If
        If ForVarCnt = 2 AndAlso Elm.ElmPre IsNot Nothing AndAlso Elm.ElmPre.Code <> ";" Then
          Me.ForVarLimit = Elm.ElmPre.Code
        End If
        Elm = Elm.ElmNext
        If ForVarCnt = 2 Then
          Me.ForVar = Elm.Code
          If Elm.NextCode.StartsWith("+") Then
            Me.ForStp = 1
            Exit While
          End If
          If Elm.SubOperatorBef.StartsWith("+") Then
            Me.ForStp = 1
            Exit While
          End If
          If Elm.SubOperatorAft.StartsWith("+") Then
            Me.ForStp = 1
            Exit While
          End If
          Me.ForStp = -1
          Exit While
        End If
      End While
      ' Returns with Kind still FOR_LOOP and CondCode still holding the whole header.
      Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    '   条件式を分析して、初期化要素、条件本体、繰り返し要素に分割
    '     v_oRootElm:  前提条件CCodeFragment
    '     v_lstInit:   (戻り)初期化要素 <- CList(Of CBase)
    '     r_oCond:     (戻り)条件
    '     v_lstStep:   (戻り)繰り返し処理要素 <- CList（Of CBase)
    '----------------------------------------------------------------------------------
    Private Sub pClassifyForCond(v_oRootElm As CCodeFragment, v_lstInit As CList, ByRef r_oCond As CBase, v_lstStep As CList)
      ' The first ';' ends init on the fragment before it and starts the condition at the next
      ' fragment, unless that fragment is another ';'. The second ';' ends the condition and
      ' starts the step, and the last fragment ends the step. An empty clause leaves its start
      ' Nothing and produces nothing.
      Dim Elm As CCodeFragment = v_oRootElm.ElmChild.ElmChild
      Dim oStartInit As CCodeFragment = Nothing
      If Elm.Code <> ";" Then oStartInit = Elm
      Dim oStartCond As CCodeFragment = Nothing
      Dim oStartStep As CCodeFragment = Nothing
      Dim oStopInit As CCodeFragment = Nothing
      Dim oStopCond As CCodeFragment = Nothing
      Dim oStopStep As CCodeFragment = Nothing
      Dim SentenceCnt As Integer = 0

      Dim ov_lstElem As CCodeFragment
      While (Elm IsNot Nothing)
        ov_lstElem = Elm.ElmNext
        If (Elm.Code = ";") Then
          Select Case SentenceCnt
            Case 0
              '----------------------------------------------------------------------
              '   初期化要素
              '----------------------------------------------------------------------
              If (ov_lstElem.Code <> ";") Then
                oStartCond = ov_lstElem
              End If
              If oStartInit IsNot Nothing Then
                oStopInit = Elm.ElmPre
              End If
            Case 1
              '----------------------------------------------------------------------
              '   繰り返し要素
              '----------------------------------------------------------------------
              If ov_lstElem IsNot Nothing Then
                oStartStep = ov_lstElem
              End If
              If oStartCond IsNot Nothing Then
                oStopCond = Elm.ElmPre
              End If
          End Select
          SentenceCnt += 1
        End If
        If (ov_lstElem Is Nothing) Then
          If oStartStep IsNot Nothing Then
            oStopStep = Elm
          End If
        End If

        Elm = ov_lstElem
      End While
      '----------------------------------------------------------------------
      '   初期化
      '----------------------------------------------------------------------
      If oStartInit IsNot Nothing Then
        Dim lstInitUnit As New Util.CList
        ' Init and step may each yield several sentences, while the condition below becomes a
        ' single unit.
        CSentence.MakeSentence(oStartInit, oStopInit, lstInitUnit)
        For Each InitSentence As CSentence In lstInitUnit
          v_lstInit.Add(InitSentence)
        Next
      End If
      '----------------------------------------------------------------------
      '   条件
      '----------------------------------------------------------------------
      If oStartCond IsNot Nothing Then
        r_oCond = CUnit.MakeUnit(oStartCond, oStopCond)
      End If
      '----------------------------------------------------------------------
      '   繰り返し
      '----------------------------------------------------------------------
      If oStartStep IsNot Nothing Then
        Dim lstStepUnit As New Util.CList
        CSentence.MakeSentence(oStartStep, oStopStep, lstStepUnit)
        For Each StepSentence As CSentence In lstStepUnit
          v_lstStep.Add(StepSentence)
        Next
      End If
    End Sub
    '----------------------------------------------------------------------------------
    '   for条件チェック
    '----------------------------------------------------------------------------------
    Private Function pChkFor(ByVal v_saCond() As String) As Boolean

      ' Any empty part makes the length product 0. Example: "i=0", "i<n", "i++" passes; "", "i<n",
      ' "i++" fails. Because the tests use IndexOf > 0, an operator in the first position does not
      ' count, so "-i" fails the step test.
      If v_saCond(0).Length * v_saCond(1).Length * v_saCond(2).Length = 0 Then Return False
      If v_saCond(0).Contains("=") = False Then Return False
      If (v_saCond(1).IndexOf("<") > 0 Or v_saCond(1).IndexOf(">") > 0) = False Then Return False
      If (v_saCond(2).IndexOf("+") > 0 Or v_saCond(2).IndexOf("-") > 0) = False Then Return False

      Return True
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:while
    '    while (cond)
    '----------------------------------------------------------------------------------
    Private Function pParseWhile(v_oRootElm As CCodeFragment) As CCodeFragment
      ' Only sets Kind and Code; the condition itself was parsed by the caller before this call.
      Me.Kind = EKind.WHILE_LOOP
      Me.Code = "while"

      Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:do-while
    '    do (){} while (cond)
    '----------------------------------------------------------------------------------
    Private Function pParseDo(v_oRootElm As CCodeFragment) As CCodeFragment
      Me.Kind = EKind.DO_LOOP
      Me.Code = "do"

      Return Nothing
    End Function
  End Class
End Namespace
