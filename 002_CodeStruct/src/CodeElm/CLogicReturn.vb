Imports Util

Namespace CodeElm
''' <summary>
''' Represents a parsed return statement with an optional value expression. ParseIn builds the value
''' from the fragments after the keyword, and HasReturnVal records whether a value exists.
''' GetFuncCallElm, SetClassNmToMethodCall, SetFuncLink, SetParentBlock and GetElmByName each pass
''' the call on to that value only when the flag is set. GetCode writes the statement back as text
''' ending in a semicolon. ParseIn has to run before these calls for a value to take part in them.
''' </summary>
Public Class CLogicReturn
  Inherits CSentence

  ''' <summary>
  ''' Trimmed and case-insensitive, so "Return" and "RETURN" also match.
  ''' </summary>
  Public Shared Function IsReturn(v_oElmFr As CCodeFragment) As Boolean
    If v_oElmFr.Code.Trim.ToUpper = "RETURN" Then
      Return True
    End If
      Return False
  End Function

  ''' <summary>
  ''' Holds the parsed value expression. It stays Nothing for a bare return.
  ''' </summary>
  Public ReturnVal As CUnit = Nothing
  ''' <summary>
  ''' Every use of ReturnVal is guarded by this flag, so ReturnVal is only read when it is set.
  ''' </summary>
  Public HasReturnVal As Boolean = False
  '----------------------------------------------------------------------------------
  '   関数一覧を取得する
  '----------------------------------------------------------------------------------
  Public Overrides Sub GetFuncCallElm(v_lstElms As CList)
    If (Me.HasReturnVal) Then
      ' The value adds its own function-call elements to the shared list. A bare return adds
      ' nothing.
      Me.ReturnVal.GetFuncCallElm(v_lstElms)
    End If
  End Sub
  '----------------------------------------------------------------------------------
  '   クラス検索
  '----------------------------------------------------------------------------------
  Public Overrides Sub SetClassNmToMethodCall(v_lstListOfVars As CList)
    If (Me.HasReturnVal) Then
      Me.ReturnVal.SetClassNmToMethodCall(v_lstListOfVars)
    End If
  End Sub

  Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)
    If (Me.HasReturnVal) Then
      Me.ReturnVal.SetFuncLink(v_oGrobal)
    End If
  End Sub

  '----------------------------------------------------------------------------------
  '   親ブロックを設定する
  '----------------------------------------------------------------------------------
  Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
    Me.ParentElm = v_oParentElm
    Me.ParentBlock = v_oParentBlock
    If (Me.HasReturnVal) Then
      ' Me is passed as the parent element, so the value's parent is this statement, while the
      ' block stays the enclosing one.
      Me.ReturnVal.SetParentBlock(Me, v_oParentBlock)
    End If
  End Sub
  '----------------------------------------------------------------------------------
  '　　コードを取得する
  '----------------------------------------------------------------------------------
  Public Overrides Function GetCode() As String

    Dim RtS As String = ""
    If Me.HasReturnVal Then
      ' A value whose code is "a + b" gives "return a + b;".
      RtS = "return " & Me.ReturnVal.GetCode & ";"
    Else
      ' Without a value this writes "return;".
      RtS = "return;"
    End If
    Return RtS

  End Function
  '----------------------------------------------------------------------------------
  '   名前によって処理単位を取得
  '----------------------------------------------------------------------------------
  Public Overrides Function GetElmByName(v_sElmName As String) As CBlockFunc
    If (Me.HasReturnVal) Then
      ' The value's match is returned. When there is no value or no match, the result is Nothing.
      Dim Rt = Me.ReturnVal.GetElmByName(v_sElmName)
      If Rt IsNot Nothing Then Return Rt
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' v_oElmFr is the return keyword fragment, and the value expression spans from the fragment
  ''' after it up to v_oElmTo.
  ''' </summary>
  Public Overrides Sub ParseIn(v_oElmFr As CCodeFragment, v_oElmTo As CCodeFragment)
    '------------------------------------------
    '       return
    '------------------------------------------
    If v_oElmFr.ElmNext.Code = ";" Then
      ' The next fragment is the semicolon, so there is no value. Exiting leaves HasReturnVal at
      ' its False default.
      Me.ReturnVal = Nothing
      Exit Sub
    End If
    '------------------------------------------
    '       return 値
    '------------------------------------------
    Me.ReturnVal = CUnitCalcExp.MakeLogic(v_oElmFr.ElmNext, v_oElmTo, True)
    ' If MakeLogic returns Nothing, HasReturnVal stays False and the statement is written back as
    ' "return;".
    If Me.ReturnVal IsNot Nothing Then
      Me.HasReturnVal = True
    End If

  End Sub

  Public Sub New()
    ' Every instance gets the RETURN_VAL kind, whether or not a value is parsed later.
    Me.SentenceKind = CSentence.ESentenceKind.RETURN_VAL
  End Sub
End Class
End Namespace
