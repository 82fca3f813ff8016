' Represents a try statement: a body plus an ordered list of trailing catch and finally clauses.
' Parse reads the body from the try fragment's grandchild. It then consumes following siblings
' while they are "catch" or "finally", builds one CCatch for each, and returns the first sibling
' that is neither. GetCode writes the try body, then each clause header and body in that order.
Option Explicit On
Option Strict On

Imports Util

Namespace CodeElm

  '------------------------------------------------------------------------------------
  '     定義：try
  '------------------------------------------------------------------------------------
  Public Class CLogicTry
    Inherits CLogic
    '----------------------------------------------------------------------------------
    '   解釈チェック
    '----------------------------------------------------------------------------------
    Public Shared Function ChkKeyward(ByVal v_sCode As String) As Boolean

      ' Compares exactly, without trimming, unlike the keyword checks of the loop and branch
      ' classes.
      If v_sCode = "try" Then
        Return True
      Else
        Return False
      End If

    End Function

    Public Proc As CBlock 'CSentenceLines

    ''' <summary>
    ''' One CCatch models both catch and finally; an empty ExceptionStr marks finally unless IsBareCatch is set.
    ''' </summary>
    Public Class CCatch
      Public ExceptionStr As String = ""
      Public IsBareCatch As Boolean = False
      Public Proc As New CBlock  'CSentenceLines
    End Class


    Public ExceptionList As New CList  ' CCatch
    '----------------------------------------------------------------------------------
    '   初期化
    '----------------------------------------------------------------------------------
    Public Sub New()
      ' Proc is created here so Parse can fill it directly; the try fragment must have a nested
      ' child.
      Me.Proc = New CBlock
    End Sub
    '----------------------------------------------------------------------------------
    '   解釈
    '----------------------------------------------------------------------------------
    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment
      Me.Proc.Parse(v_oRootElm.ElmChild.ElmChild)
      Dim Elm As CCodeFragment = v_oRootElm.ElmNext
      While Elm IsNot Nothing
        If Elm.Code <> "catch" And Elm.Code <> "finally" Then Exit While
        Dim oCatch As New CCatch
        If Elm.HasChild Then
          Dim ChildElm As CCodeFragment = Elm.ElmChild
          ' A parenthesised clause takes its exception text from the parenthesis contents and its
          ' body from the fragment after the parenthesis.
          If ChildElm.Code = "(" Then  ' catch
            oCatch.ExceptionStr = ChildElm.ElmChild.GetCodeToEnd
            oCatch.Proc.Parse(ChildElm.ElmNext.ElmChild)
          Else ' finally, or catch without an exception
            oCatch.ExceptionStr = ""
            oCatch.IsBareCatch = (Elm.Code = "catch")
            oCatch.Proc.Parse(ChildElm.ElmChild)
          End If
        Else
          ' A clause with no child fragment still adds a CCatch, with an empty body code.
          oCatch.ExceptionStr = ""
          oCatch.IsBareCatch = (Elm.Code = "catch")
          oCatch.Proc.Code = ""
        End If
        Me.ExceptionList.Add(oCatch)
        Elm = Elm.ElmNext
      End While
      Return Elm
    End Function

    Public Overrides Function GetCode() As String
      Dim sb As New System.Text.StringBuilder
      sb.AppendLine("try")
      sb.AppendLine(Me.Proc.GetCode)
      For Each oCatch As CCatch In ExceptionList
        ' A non-empty ExceptionStr or IsBareCatch is written as catch; any other empty one is
        ' written as finally.
        If oCatch.ExceptionStr.Length > 0 Then
          sb.Append("catch")
          sb.AppendLine("(" & oCatch.ExceptionStr & ")")
        ElseIf oCatch.IsBareCatch Then
          sb.AppendLine("catch")
        Else
          sb.Append("finally")
        End If
        ' Each clause header is followed by that clause's body, in the order the clauses were
        ' parsed.
        sb.AppendLine(oCatch.Proc.GetCode)
      Next

      Return sb.ToString
    End Function
  End Class
End Namespace
