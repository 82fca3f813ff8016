' Models an if/else-if/else chain or a switch statement as a list of condition-and-body units,
' built from a tree of code fragments and written back out as C-style source. Parse dispatches on
' the root fragment's keyword. pParseIf walks sibling fragments and collects one unit per if,
' else-if or else. pParseCase reads the switch target and hands the brace contents to
' pParseCaseSub, which moves comments onto labels and splits the body at case and default labels.
' The tree-walking overrides forward to each unit in CondPrcList and never visit SwitchTargetElm;
' GetCode picks the if or switch layout from Kind.
Option Explicit On
Option Strict On

Imports Util

Namespace CodeElm

  '-------------------------------------------------------------------------------
  '     条件分岐条件クラス(if, case)
  '-------------------------------------------------------------------------------
  Public Class CLogicBranch
    Inherits CLogic

    ''' <summary>
    ''' Trims the text, then returns True only for "if" or "switch"; any other text, including an
    ''' empty string, gives False.
    ''' </summary>
    Public Shared Function ChkKeyword(ByVal v_sCode As String) As Boolean
      Dim RtV As Boolean = False

      Dim sCode As String = v_sCode.Trim
      Select Case sCode
        Case "if"
          RtV = True
        Case "switch"
          RtV = True
        Case Else
      End Select

      Return RtV
    End Function

    Public Enum EKind
      IF_BRANCH
      SWITCH_BRANCH
    End Enum
    ''' <summary>
    ''' Set by pParseIf or pParseCase. Until one of them runs it holds IF_BRANCH, the enum's first
    ''' value.
    ''' </summary>
    Public Kind As EKind

    ''' <summary>
    ''' Filled only by pParseCase and read only by the switch layout of GetCode.
    ''' </summary>
    Public SwitchTargetElm As CUnit

    ''' <summary>
    ''' Units are kept in source order. For an if chain, the first holds the if condition, later
    ''' ones hold else-if conditions, and a final else has an empty condition. For a switch there is
    ''' one unit per case or default label.
    ''' </summary>
    Public CondPrcList As New CList  'CUnitCondProc
    '----------------------------------------------------------------------------------
    '   初期化
    '----------------------------------------------------------------------------------
    Public Sub New()
      ' LogicKind stays IF_LOGIC even when Parse later turns this object into a switch.
      Me.LogicKind = ELogicKind.IF_LOGIC
    End Sub
    '----------------------------------------------------------------------------------
    '   変数リストを作成する
    '----------------------------------------------------------------------------------
    Public Overrides Sub MakeVarList()

      For Each Unit As CUnitCondProc In Me.CondPrcList
        Unit.MakeVarList()
      Next

    End Sub
    '----------------------------------------------------------------------------------
    '   関数定義への参照を設定する
    '----------------------------------------------------------------------------------
    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)

      For Each Prc As CBase In Me.CondPrcList
        Prc.SetFuncLink(v_oGrobal)
      Next

    End Sub
    '----------------------------------------------------------------------------------
    '   親ブロックを設定する
    '----------------------------------------------------------------------------------
    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
      ' Each unit gets this branch as its parent element but shares the enclosing block, so names
      ' inside a unit resolve in the enclosing scope.
      MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

      For Each Prc As CBase In Me.CondPrcList
        Prc.SetParentBlock(Me, v_oParentBlock)
      Next
    End Sub
    '----------------------------------------------------------------------------------
    '   関数一覧を取得する
    '----------------------------------------------------------------------------------
    Public Overrides Sub GetFuncCallElm(v_lstElms As CList)

      For Each Prc As CUnitCondProc In Me.CondPrcList
        Prc.GetFuncCallElm(v_lstElms)
      Next

    End Sub
    '----------------------------------------------------------------------------------
    '  変数一覧からクラス無しのメソッドを探し、クラス名を補う
    '   v_lstListOfVars:    CList(Of CUnit_VarDeclr)
    '----------------------------------------------------------------------------------
    Public Overrides Sub SetClassNmToMethodCall(v_lstListOfVars As CList)

      For Each Prc As CUnitCondProc In Me.CondPrcList
        Prc.SetClassNmToMethodCall(v_lstListOfVars)
      Next

    End Sub
    '----------------------------------------------------------------------------------
    '　　コードを取得する
    '----------------------------------------------------------------------------------
    Public Overrides Function GetCode() As String
      ' In the if layout, the first unit opens with "if", later units with a non-blank condition
      ' become "else if", and blank ones become "else"; each is followed by its body on a new
      ' line. Example: conditions "a", "b", "" give "if (a) ", "else if (b) ", "else", each with
      ' its body.
      Dim RtS As String = ""
      Dim sCode As String = ""
      Dim sCond As String = ""
      Select Case Me.Kind
        Case EKind.IF_BRANCH
          For Each Prc As CUnitCondProc In Me.CondPrcList
            sCond = Prc.GetCondCode()
            sCode = Prc.GetProcCode
            ' An empty RtS marks the first unit, so that unit is always written as "if" whatever
            ' its condition holds.
            If RtS.Length = 0 Then
              RtS &= "if (" & sCond & ") "
            Else
              If sCond.Trim.Length > 0 Then
                RtS &= vbCrLf & "else if (" & sCond & ") "
              Else
                RtS &= vbCrLf & "else"
              End If
            End If
            RtS &= vbCrLf & sCode
          Next
        Case EKind.SWITCH_BRANCH
          ' Each label's body comes from GetProcContentsCode and is indented once, then the whole
          ' label list is indented again inside the braces, so statements sit two levels in.
          RtS &= "switch (" & Me.SwitchTargetElm.GetCode & ") "
          Dim sSub As String = ""
          For Each Prc As CUnitCondProc In Me.CondPrcList
            sCond = Prc.GetCondCode()
            sCode = Prc.GetProcContentsCode
            sCode = AddIndent(sCode)
            If sSub.Length > 0 Then sSub &= vbCrLf
            ' Here an empty, untrimmed condition means default, whereas the if layout trims the
            ' condition before testing it.
            If sCond.Length > 0 Then
              sSub &= "case " & sCond & ":"
            Else
              sSub &= "default:"
            End If
            If sCode.Trim.Length > 0 Then
              sSub &= vbCrLf & sCode
            End If
          Next

          sSub = AddIndent(sSub)
          RtS &= (vbCrLf & "{" & vbCrLf & sSub & vbCrLf & "}")
      End Select
      Return RtS
    End Function
    '----------------------------------------------------------------------------------
    '   名前によって処理単位を取得
    '----------------------------------------------------------------------------------
    Public Overrides Function GetElmByName(v_sElmName As String) As CBlockFunc

      ' Searches each unit's body in order and returns the first match; the conditions are not
      ' searched.
      For Each Sentence As CUnitCondProc In Me.CondPrcList
        Dim RtValue = Sentence.Proc.GetElmByName(v_sElmName)
        If RtValue IsNot Nothing Then
          Return RtValue
        End If
      Next

      Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    '   解釈
    '----------------------------------------------------------------------------------
    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment
      ' An unknown keyword leaves this object untouched and simply returns the next sibling.
      Dim RtNext As CCodeFragment = v_oRootElm.ElmNext
      Select Case v_oRootElm.Code.Trim
        Case "if"
          RtNext = pParseIf(v_oRootElm)
        Case "switch"
          RtNext = pParseCase(v_oRootElm)
        Case Else

      End Select
      Return RtNext
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:IF
    '----------------------------------------------------------------------------------
    Private Function pParseIf(v_oRootElm As CCodeFragment) As CCodeFragment
      ' After the first unit, a fragment must start with "else" or the walk stops. A childless
      ' "else" counts only when pChkElseIf finds an "if" after it; the walk then moves on to that
      ' "if". Example: if(a){} else if(b){} else{} x gives units a, b and else, and returns x.
      Me.Kind = EKind.IF_BRANCH
      Me.Code = "if"
      Dim Elm As CCodeFragment = v_oRootElm
      While Elm IsNot Nothing
        If Me.CondPrcList.Count > 0 Then
          If (Elm.Code.StartsWith("else") = False) Then
            Exit While
          End If
          If (Elm.HasChild = False) Then
            If pChkElseIf(Elm) = False Then
              Exit While
            Else
              ' Skipping the bare "else" lets the following "if" fragment's child supply the
              ' condition and body, and keeps the chain going because that fragment does not start
              ' with "else".
              Elm = Elm.ElmNext
            End If
          End If
        End If

        Dim oUnit As New CUnitCondProc
        oUnit.Parse(Elm.ElmChild)
        oUnit.ParentElm = Me
        oUnit.ParentBlock = Me.ParentBlock
        Me.CondPrcList.Add(oUnit)

        ' An "else" that carries its own child is the last unit of the chain, so the walk ends
        ' after it.
        If Elm.Code.StartsWith("else") Then
          Elm = Elm.ElmNext
          Exit While
        End If

        Elm = Elm.ElmNext
      End While
      Return Elm
    End Function
    '----------------------------------------------------------------------------------
    '   解釈：ifのelseに続くelse ifであることを確認する
    '----------------------------------------------------------------------------------
    Private Function pChkElseIf(v_oRootElm As CCodeFragment) As Boolean
      ' Returns True only when this fragment starts with "else" and its next sibling starts with
      ' "if".
      Dim RtV As Boolean
      Dim Elm As CCodeFragment = v_oRootElm
      If (Elm.Code.StartsWith("else") = False) Then
        RtV = False
        GoTo Finish
      End If
      If (Elm.HasNext = False) Then
        RtV = False
        GoTo Finish
      End If
      ' if が続く
      Elm = Elm.ElmNext
      If Elm.Code.StartsWith("if") Then
        RtV = True
      Else
        RtV = False
      End If

Finish:

      Return RtV
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:switch
    '----------------------------------------------------------------------------------
    Private Function pParseCase(v_oRootElm As CCodeFragment) As CCodeFragment
      ' Needs the root's first child to hold the target expression as its own child, with the next
      ' sibling of that child holding the brace contents. If any of these is missing it returns
      ' the root itself, with no units added.
      Me.Kind = EKind.SWITCH_BRANCH
      Me.Code = "case"

      If (v_oRootElm.ElmChild Is Nothing) Then Return v_oRootElm
      Dim IdtElm As CCodeFragment = v_oRootElm.ElmChild.ElmChild
      If (IdtElm Is Nothing) Then Return v_oRootElm

      ' The target expression runs from the first inner fragment to the end that GetNextEnd
      ' reports.
      Me.SwitchTargetElm = CUnitCalcExp.MakeLogic(IdtElm, IdtElm.GetNextEnd)

      Dim CntElm As CCodeFragment = v_oRootElm.ElmChild.ElmNext
      If (CntElm Is Nothing) Then Return v_oRootElm

      Dim SubElm As CCodeFragment = CntElm.ElmChild
      ' pParseCaseSub returns Nothing on every path, so this loop body runs exactly once over the
      ' whole brace contents.
      While SubElm IsNot Nothing
        SubElm = pParseCaseSub(SubElm)
      End While

      Return v_oRootElm.ElmNext
    End Function
    '----------------------------------------------------------------------------------
    '   解釈:switch内
    '----------------------------------------------------------------------------------
    Private Function pParseCaseSub(v_oCaseElm As CCodeFragment) As CCodeFragment
      Dim Elm As CCodeFragment
      '-------------------------------------
      '   命令の先頭までのコメントをcaseに追加
      '-------------------------------------
      Elm = v_oCaseElm
      Dim sComment As String = ""
      Dim ElmSub As CCodeFragment = Elm
      Dim FirstFlag = True
      ' First pass over the whole sibling chain. COMMENT fragments are gathered into sComment and
      ' deleted. The gathered text is attached to a case or default label, or otherwise to the
      ' fragment before.
      While (ElmSub IsNot Nothing)
        If (ElmSub.Mode = CCodeFragment.EMode.COMMENT) Then
          sComment &= ElmSub.Code
          Dim ElmTmp As CCodeFragment = ElmSub
          ElmSub = ElmSub.ElmNext
          ElmTmp.Delete()

          ' While still in a leading run of comments, Elm moves past each deleted comment, so the
          ' label pass starts on the first fragment that is not a comment.
          If (FirstFlag) Then
            Elm = ElmSub
          End If
        Else
          If (sComment.Length > 0) Then
            If (ElmSub.Code = "case") Or (ElmSub.Code = "default") Then
              ElmSub.SubComment = sComment
            Else
              If (ElmSub.ElmPre IsNot Nothing) Then
                ElmSub.ElmPre.SubComment = sComment
              End If
            End If
            sComment = ""
          End If
          ElmSub = ElmSub.ElmNext
          FirstFlag = False
        End If
      End While
      '-------------------------------------
      '   CaseとDefaultで区切って登録
      '-------------------------------------
      While Elm IsNot Nothing
        ' A SWITCH-mode fragment is entered through its first switching content, or skipped when
        ' its list is empty.
        If (Elm.Mode = CCodeFragment.EMode.SWITCH) Then
          Dim ElmS As CCodeFragmentSwitch = CType(Elm, CCodeFragmentSwitch)
          If (ElmS.SwitchingList.Count > 0) Then
            Elm = ElmS.GetSwitchingConts(0)
          Else
            Elm = ElmS.ElmNext
            If (Elm Is Nothing) Then Exit While
          End If
        End If
        Dim sCond As String = ""
        Dim Start As CCodeFragment = Nothing
        '-------------------------------------
        '   条件式の始まりを取得する
        '-------------------------------------
        If (Elm.Code = "case") Then
          Start = Elm.ElmNext
        Else
          Start = Elm
        End If
        '-------------------------------------
        '   ":"を見つけるまで連結
        '-------------------------------------
        Dim Stp As CCodeFragment = Nothing
        Dim WkElm As CCodeFragment = Start
        ' Fragment codes are joined with no separator. Example: "case", "1", "+", "2", ":" gives
        ' sCond "1+2" and Stp on "2". A default label's word is not joined: its condition is empty.
        While WkElm IsNot Nothing
          If (WkElm.Code = ":") Then
            Stp = WkElm.ElmPre
            WkElm = WkElm.ElmNext
            Exit While
          ElseIf (WkElm.Code <> "default") Then
            sCond &= WkElm.Code
          End If
          WkElm = WkElm.ElmNext
        End While
        ' A label with no ":" after it ends parsing; units already added for earlier labels
        ' remain.
        If (WkElm Is Nothing) Then
          Return Nothing
        End If

        Dim UnitCondPrc As New CUnitCondProc
        Dim BlkCondPrc As New CBlock

        UnitCondPrc.CondCode = sCond
        ' For default, Start and Stp are both the "default" fragment, while CondCode stays empty,
        ' which is what GetCode writes as "default:".
        UnitCondPrc.CondElm = CUnitCalcExp.MakeLogic(Start, Stp)
        UnitCondPrc.Proc = BlkCondPrc
        UnitCondPrc.ParentElm = Me
        UnitCondPrc.ParentBlock = Me.ParentBlock
        Me.CondPrcList.Add(UnitCondPrc)
        ' When another "case" follows the ":" directly, the labels are stacked and this unit keeps
        ' an empty body. Otherwise the statements up to the next case or default, or to the end,
        ' become its body.
        If WkElm.Code <> "case" Then
          Dim StartBlk As CCodeFragment = WkElm
          Dim StpBlk As CCodeFragment = Nothing
          ' case, default以外の終了コードを検索する
          While WkElm IsNot Nothing
            If (WkElm.Code = "case") Or (WkElm.Code = "default") Then
              StpBlk = WkElm
              Exit While
            End If
            WkElm = WkElm.ElmNext
          End While

          BlkCondPrc.ParseIn(StartBlk, StpBlk)
        End If
        ' Moves on to the next label fragment, or to Nothing, which ends the loop.
        Elm = WkElm
      End While

      Return Nothing
    End Function
  End Class
End Namespace
