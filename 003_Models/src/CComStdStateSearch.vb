' Offers a completion menu of the normal states of one state group, chosen from the typed keyword.
' Either setter arms the search. ChkKeyWordAndMakeMenu finds the group and fills the menu. It
' keeps a cached group, or else takes the first listed state whose name occurs in the keyword.
' Each NORMAL state becomes an item tagged with its model-code name. GetInsertText returns that
' tag as the inserted text, and IsSelectionSwitch opens the menu after "= ".
Imports Util

Public Class CComStdStateSearch
  Inherits CComMnuGrpSelection.Search

  Private m_recStdElm As Logics.Exp.CLogicState.CStateGrp
  Private m_acsStdList As Mdl.CBaseList

  ''' <summary>
  ''' Set by either setter. Until then, both ChkKeyWordAndMakeMenu and IsSelectionSwitch return
  ''' False.
  ''' </summary>
  Private m_bReady As Boolean = False

  Public Sub SetStdElm(ByVal v_recStdElm As Logics.Exp.CLogicState.CStateGrp)
    m_recStdElm = v_recStdElm

    m_bReady = True
  End Sub

  Public Sub SetStdList(ByVal v_acsStdList As Mdl.CBaseList)
    m_acsStdList = v_acsStdList

    m_bReady = True
  End Sub

  Public Overrides Function ChkKeyWordAndMakeMenu( _
   ByVal v_sKeyWord As String, ByVal v_sFromKeyWord As String, ByVal v_mnuMenu As CMnu) As Boolean
    Dim recSt As Logics.Exp.CLogicState

    Dim elmState As Logics.Exp.CLogicState.CElmState

    Dim i As Integer

    If m_bReady = False Then
      Return False
    End If

    ' A cached group is kept only while the keyword still equals its state variable name;
    ' otherwise a new lookup runs, which finds nothing while no state list is set.
    If IsNothing(m_recStdElm) = False AndAlso v_sKeyWord <> m_recStdElm.StateVarNmForMdl Then
      m_recStdElm = Nothing
    End If

    If IsNothing(m_recStdElm) = True AndAlso IsNothing(m_acsStdList) = False Then
      With m_acsStdList
        For i = 0 To .Count - 1
          recSt = CType(.GetElm(i), Logics.Exp.CLogicState)
          ' Substring match in list order, and the loop stops at the first hit even if its lookup
          ' yields no group.
          If v_sKeyWord.IndexOf(recSt.Nm) >= 0 Then
            m_recStdElm = recSt.GetStdElmByStateVarNm(v_sKeyWord)
            Exit For
          End If
        Next
      End With
    End If

    If IsNothing(m_recStdElm) = True Then
      Return False
    End If

    With m_recStdElm.StatePosList
      For i = 0 To .Count - 1
        elmState = CType(.GetElm(i), Logics.Exp.CLogicState.CElmState)
        With elmState
          If .StateKind = Logics.Exp.CLogicState.CElmState.EStateKind.NORMAL Then
            ' The tag is the text that GetInsertText later returns for this item.
            v_mnuMenu.AddMenu("", .Title, .Key, elmState.StateNmForMdlCode)
          End If
        End With
      Next
    End With

    Return True
  End Function

  Public Overrides Function GetInsertText(ByVal v_sMenuKey As String, ByVal v_oMenuTag As Object) As String
    Return v_oMenuTag.ToString
  End Function

  Public Overrides Function IsSelectionSwitch( _
  ByVal v_cCurChar As Char, ByVal v_cPreChar As Char) As Boolean

    If m_bReady = False Then
      Return False
    End If

    ' Fires when a space follows "=", as in typing "x = ".
    If v_cCurChar = " " And v_cPreChar = "=" Then
      Return True
    End If

    Return False
  End Function

End Class
