' Represents an assignment statement as a destination unit, an assignment operator and a value
' unit. Callers can test a fragment range with the shared IsSubs and IsSubsOperator before calling
' ParseIn. ParseIn finds the first assignment operator, builds Dest from the fragments before it
' and Val from those after it through the range end. The other overrides forward to both units, so
' ParseIn must run first; GetCode rebuilds "dest op value;".
Option Explicit On
Option Strict On

Imports Util

Namespace CodeElm

  '-------------------------------------------------------------------------------
  '     代入文のクラス(a=1;)  <- 関数呼び出し(aFunc();), 宣言&代入(int a = 1)は別
  '-------------------------------------------------------------------------------
  Public Class CLogicSubs
    Inherits CSentence

    '----------------------------------------------------------------------------------
    '   代入があるか？
    '     v_oElmFr: チェック開始位置
    '     v_oElmTo: チェック終了位置
    '----------------------------------------------------------------------------------
    Public Shared Function IsSubs(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment) As Boolean

      ' Walks the "=" fragments that FindNodeByStr finds up to v_oElmTo and returns True at the
      ' first one IsSubsOperator accepts, so a range holding only "==" gives False.
      Dim LastFindElm As CCodeFragment = v_oElmFr.FindNodeByStr("=", v_oElmTo)
      Do While (LastFindElm IsNot Nothing)
        If (IsSubsOperator(LastFindElm)) Then Return True

        LastFindElm = LastFindElm.ElmNext
        If LastFindElm Is Nothing Then Exit Do

        LastFindElm = LastFindElm.FindNodeByStr("=", v_oElmTo)
      Loop

      Return False
    End Function
    '----------------------------------------------------------------------------------
    '   代入を表す演算子か？
    '----------------------------------------------------------------------------------
    Public Shared Function IsSubsOperator(ByVal v_oElm As CCodeFragment) As Boolean
      Dim Code As String = v_oElm.Code
      ' Examples: "=" and "+=" give True, "==" gives False because it starts with '=', and ">>="
      ' gives False because it is longer than two characters.
      If Code.Chars(Code.Length - 1) <> "="c Then Return False
      If Code.Length = 1 Then Return True
      If Code.Length > 2 Then Return False
      If Code.Chars(0) = "="c Then Return False
      Return True
    End Function

    Public Dest As CUnit  'CUnit_Dest    ' 代入先式
    Public Val As CUnit   ' CUnit_Calc      ' 値
    ''' <summary>
    ''' Keeping the operator text lets compound assignments such as "+=" come back unchanged from
    ''' GetCode.
    ''' </summary>
    Public SubsOperator As String = ""    ' 代入記号("="だけではない)
    '----------------------------------------------------------------------------------
    '   関数一覧を取得する
    '----------------------------------------------------------------------------------
    Public Overrides Sub GetFuncCallElm(v_lstElms As CList)
      Me.Dest.GetFuncCallElm(v_lstElms)
      Me.Val.GetFuncCallElm(v_lstElms)
    End Sub
    '----------------------------------------------------------------------------------
    '   クラス検索
    '----------------------------------------------------------------------------------
    Public Overrides Sub SetClassNmToMethodCall(v_lstListOfVars As CList)

      Me.Dest.SetClassNmToMethodCall(v_lstListOfVars)
      Me.Val.SetClassNmToMethodCall(v_lstListOfVars)

    End Sub

    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)
      Me.Dest.SetFuncLink(v_oGrobal)
      Me.Val.SetFuncLink(v_oGrobal)
    End Sub

    '----------------------------------------------------------------------------------
    '   親ブロックを設定する
    '----------------------------------------------------------------------------------
    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
      ' Sets its own parents directly instead of calling the base method, then hands itself to
      ' both units as their parent element.
      Me.ParentElm = v_oParentElm
      Me.ParentBlock = v_oParentBlock
      Me.Dest.SetParentBlock(Me, v_oParentBlock)
      Me.Val.SetParentBlock(Me, v_oParentBlock)
    End Sub

    Public Overrides Function HasVar() As Boolean
      ' True only when Dest was built as a declaration. GetVar casts Dest without checking, so it
      ' throws InvalidCastException unless HasVar is True.
      If Me.Dest.UnitKind = CUnit.EUnitKind.VAR_DCLR Then
        Return True
      End If

      Return False
    End Function

    Public Overrides Function GetVar() As CUnitVarDeclr
      Return CType(Me.Dest, CUnitVarDeclr)
    End Function

    Public Overrides Sub ChangeToVar(v_oVar As CUnitVarDeclr)
      ' Dest is replaced by the object CreateCopy returns, after SetUnit has been given the
      ' previous Dest.
      Dim oVar As CUnitVarDeclr = v_oVar.CreateCopy()
      oVar.SetUnit(Me.Dest)
      Me.Dest = oVar
    End Sub

    Public Overrides Function GetCode() As String
      Return Me.Dest.GetCode & " " & Me.SubsOperator & " " & Me.Val.GetCode & ";"
    End Function
    '----------------------------------------------------------------------------------
    '   名前によって処理単位を取得
    '----------------------------------------------------------------------------------
    Public Overrides Function GetElmByName(v_sElmName As String) As CBlockFunc

      ' Only the value side is searched; the destination never is.
      Dim Rt = Me.Val.GetElmByName(v_sElmName)
      If Rt IsNot Nothing Then
        Return Rt
      End If

      Return Nothing
    End Function

    Public Overrides Sub ParseIn(ByVal v_oElmFr As CCodeFragment, ByVal v_oElmTo As CCodeFragment)
      '-------------------------------------------------------
      '   代入記号を示す要素を取得する
      '-------------------------------------------------------
      Dim ElmSubsOper As CCodeFragment = v_oElmFr
      ' This scan does not stop at v_oElmTo, so the range must contain an assignment operator,
      ' which IsSubs checks.
      Do While (IsSubsOperator(ElmSubsOper) = False)
        ElmSubsOper = ElmSubsOper.ElmNext
      Loop

      Me.SubsOperator = ElmSubsOper.Code

      '-------------------------------------------------------
      '   代入先の配列などの宣言が無い場合でも代入をゆるすために
      '-------------------------------------------------------
      If CUnitVarDeclr.IsDclr(v_oElmFr, ElmSubsOper.ElmPre) Then
        Me.Dest = New CUnitVarDeclr
        Me.Dest.ParseIn(v_oElmFr, ElmSubsOper.ElmPre)
      Else
        Me.Dest = CUnitCalcExp.MakeLogic(v_oElmFr, ElmSubsOper.ElmPre)
      End If
      '-------------------------------------------------------
      '   値を作成する
      '-------------------------------------------------------
      Dim ElmValFr As CCodeFragment = ElmSubsOper.ElmNext
      ' The value runs from the fragment after the operator through v_oElmTo.
      Me.Val = CUnitCalcExp.MakeLogic(ElmValFr, v_oElmTo, True)

    End Sub

    Public Sub New()
      Me.SentenceKind = CSentence.ESentenceKind.SUBSTITUTE
    End Sub
  End Class
End Namespace
