''' <summary>
''' Case branch editor. The constructor fixes it to one condition whose name cannot be changed;
''' each column's target value is entered as a plain label.
''' </summary>
Public Class TActionCaseProc
  Inherits TActionMultiCondProcBase

#Region "Variables"

#End Region

#Region "Public"

  '**********************************************************
  'Outline: Check the input condition.
  '**********************************************************
  Public Overrides Function ChkValid() As Boolean
    'Call the base view
    If Not MyBase.ChkValid() Then Return False

    'A semicolon is not input to Label.
    With DirectCast(DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
      Dim v_iTotalTargetCnt As Integer = _
          .CondTblBase.TargetCnt + .SettingTbl.TargetCnt + 1

      Dim v_sCode As String
      '[CONDITION]
      For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
        v_sCode = pTargetLabel(iClm).Val
        ' Whitespace-only targets count as blank. This is checked before the semicolon test, so
        ' an empty target gets the "not input" warning.
        If v_sCode.Trim.Length = 0 Then
          pViewAndHighlightLabel(pTargetLabel(iClm))
          Util.CMsgMgr.ViewWarn(CComMsgRes.NOT_INPUT, CComWordRes.Inst.TARGET_DATA)
          Return False
        End If

        ' Semicolons are rejected in the target value itself, not only in the process cells
        ' below it.
        If v_sCode.IndexOf(";") >= 0 Then
          pViewAndHighlightLabel(pTargetLabel(iClm))
          Util.CMsgMgr.ViewWarn(CMsgResLogics.NO_SEMICOLON)
          Return False
        End If
      Next

      '[PROCESS]
      For iRow As Integer = 0 To .ProcList.Count - 1
        ' Every process row is checked against every target column, and checking stops at the
        ' first semicolon.
        For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
          '----------------------
          'Semicolon is used when expression
          '----------------------
          If pValLabel(iRow, iClm). _
             Val.IndexOf(";") >= 0 Then
            'Select Cell
            pViewAndHighlightLabel(pValLabel(iRow, iClm))

            'Warning: Semicolon is incapable in character string
            Util.CMsgMgr.ViewWarn(CMsgResLogics.NO_SEMICOLON)
            Return False
          End If
        Next
      Next
    End With
    Return True
  End Function

#End Region

#Region "Protected"

  '**********************************************************
  'Outline: Return True if the cell in the specified column in the truth table is a label.
  'Argument: v_iClm - Column of the truth table.
  'Return; True if the cell is a label.
  '**********************************************************
  Protected Overrides Function pCondCellIsLabel(ByVal v_iClm As Integer) As Boolean
    'Target (The process to be performed for TRUE||) is expected to be a label
    '(= Target does not use Panel)
    Return True
  End Function

  '******************************************************
  'Outline: Set the data for confirming the input data.
  'Argument: v_iClm - Column to set the data in the condition table.
  '          v_oVal - Input value.
  '          v_bWithExchange - Do you want to execute the proper removal processing?
  '******************************************************
  Protected Overrides Sub pSetCondTarget(ByVal v_iClm As Integer, ByVal v_oVal As Object, ByVal v_bWithExchange As Boolean)
    ' pSetTarget always receives False here, whatever v_bWithExchange holds.
    pSetTarget(v_iClm, CStr(v_oVal), False)
  End Sub

#End Region

#Region "Constructor"

  '******************************************************
  'Outline: Constructor
  '******************************************************
  Public Sub New()
    '----------------------
    'Condition name cannot be changed
    '----------------------
    m_bCondLabelFixed = True

    '----------------------
    'Only one condition
    '----------------------
    m_bCondIsSingle = True
  End Sub

#End Region

End Class
