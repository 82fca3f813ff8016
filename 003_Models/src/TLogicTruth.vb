'****************************************
'View value of the Condition portion.
'Used by Logic.
'****************************************
Public Class TLogicTruth
  Inherits Models.TActionMultiCondProcBase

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

      '[CONDITION]
      For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
        '----------------------
        'Check the input target info
        '----------------------
        If Not pTargetPanel(iClm).ChkValid Then
          ' Focus moves to the first target that fails its own check, and checking stops there,
          ' so later columns are not examined.
          pTargetPanel(iClm).Focus()
          Return False
        Else
          ' A target can pass its own check and still be blank. Text that is only whitespace
          ' counts as blank.
          If pTargetPanel(iClm).GetCode.Trim.Length = 0 Then
            pTargetPanel(iClm).Focus()
            Util.CMsgMgr.ViewWarn( _
                 CComMsgRes.NOT_INPUT, CComWordRes.Inst.CONDITION)
            Return False
          End If
        End If
      Next

      '[PROCESS]
      For iRow As Integer = 0 To .ProcList.Count - 1
        ' Every process row is checked against every condition column. The first cell containing
        ' a semicolon is shown and highlighted, and the check stops.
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
    ' Reached only when every target and every cell has passed.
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
    'Condition label cell is always a valid panel,
    'even for calculations without input data
    'so be sure to fix to the condition of the cell as the label
    Return True
  End Function

  '**********************************************************
  'Outline: Return True if the cell in the specified column of header table is label.
  'Argument: v_iClm - Column of the header table.
  'Return; True if the cell is label.
  '**********************************************************
  Protected Overrides Function pCondHeaderIsLabel(ByVal v_iClm As Integer) As Boolean
    'Condition label display in the title panel
    Return False
  End Function

  '**********************************************************
  'Outline: Retrieve the key information from the label of the specified cell in the truth table.
  '         Inherit and implement this procedure to retrieve the panel information of each classs.
  'Argument: v_iRow - Row of the target cell in the truth table.
  '          v_iClm - Column of the target cell in the truth table.
  '          v_recPanel - Class to hold the cell information.
  '**********************************************************
  Protected Overrides Sub pGetCellCondPanelInfo(ByVal v_iRow As Integer, ByVal v_iClm As Integer, _
                                                ByVal v_recPanel As Models.Logics.Exp.CCodeTblBase)
    '----------------------
    'Condition: Each truth table
    '----------------------
    v_recPanel.ImportCode( _
        pValLabelOfBoolean(v_iRow, v_iClm).Val, v_iRow, v_iClm)
  End Sub

  '**********************************************************
  'Outline: Create a label for the condition cell of the specified column in the header table.
  'Argument: v_iClm - Column of the header table.
  '**********************************************************
  Protected Overrides Sub pCreateCondHeaderLabel(ByVal v_iClm As Integer)
    ' The header panel for this column is built from that column's condition action in the
    ' condition table.
    With DirectCast(DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
      '----------------------
      'CONDITION actionname
      '----------------------
      Dim v_recCond As Models.Logics.Exp.CActionCond = _
          CType(.CondTblBase(v_iClm), Models.Logics.Exp.CActionCond)
      'If you want to use the VAR label, generate condition panel.
      pnlCtlTbl.ClmHeader(v_iClm) = pCreatePanel(v_recCond)
    End With
  End Sub

  '**********************************************************
  'Outline: Create the condition label of the specified cell in the table.
  'Argument: v_iRow - Row of the condition cell.
  '          v_iClm - Column of the condition cell.
  '          v_recCondTbl - Condition information.
  '**********************************************************
  Protected Overrides Sub pCreateCondPanel(ByVal v_iRow As Integer, ByVal v_iClm As Integer, _
                                           ByVal v_recCondTbl As Models.Logics.Exp.CCodeTblBase)
    '----------------------
    'Common condition
    '----------------------
    Dim v_recCond As Models.Logics.Exp.CCodeTblTargetCond = _
        CType(v_recCondTbl, Models.Logics.Exp.CCodeTblTargetCond)

    ' Order matters. The label must be placed in the table before pValLabelOfBoolean reads it
    ' back, and it must be initialised before IntVal sets its text and colour from the stored
    ' pattern value.
    pnlCtlTbl(v_iRow, v_iClm) = pCreateCondLabel()
    pInitLabel(v_iRow, v_iClm)
    pValLabelOfBoolean(v_iRow, v_iClm).IntVal = _
        v_recCond.PtrnVal(v_iRow, v_iClm)
  End Sub

  '**********************************************************
  'Outline: Retrieve condition label information from the condition cell of the specified column in the table.
  'Argument: v_iClm - Condition target column.
  '          v_recCondTbl - Condition information.
  '**********************************************************
  Protected Overrides Sub pGetTargetCondPanelInfo(ByVal v_iClm As Integer, _
                                                  ByVal v_recCondTbl As Logics.Exp.CCodeTblBase)
    ' Copies this column's target panel into the matching action of the condition table.
    pTargetPanel(v_iClm).GetInfo(CType(v_recCondTbl(v_iClm), Models.Logics.Exp.CActionBase))
  End Sub

  '**********************************************************
  'Outline: Update condition item of the header in the specified column of the table.
  'Argument: v_iClm - Condition target column.
  '**********************************************************
  Protected Overrides Sub pCondHeaderUpdate(ByVal v_iClm As Integer)
    ' Refreshes the header title after the target has changed.
    pTargetPanel(v_iClm).UpdateDscnTitle()
  End Sub

  '**********************************************************
  'Outline: Update condition cell item of the table in the specified column and row.
  'Argument: v_iRow - Condition target row.
  '          v_iClm - Condition target column.
  '**********************************************************
  Protected Overrides Sub pCondCellUpdate(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
    'Update only variable cell.
    'No process
  End Sub

  '******************************************************
  'Outline: Releasing resources of the condition in the specfied column in the header table.
  'Argument: v_iClm - Condition target column of the header table.
  '******************************************************
  Protected Overrides Sub pCondHeaderTerm(ByVal v_iClm As Integer)
    ' Releases the target panel held in this column's header.
    pTargetPanel(v_iClm).Term()
  End Sub

  '******************************************************
  'Outline: Releasing resources of the condition cell in the specified column in the table.
  'Argument: v_iClm - Condition target column of the control table.
  '          v_iRow - Condition target row of the control table.
  '******************************************************
  Protected Overrides Sub pCondCellTerm(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
    ' Releases the true/false label of this one cell.
    pLabelTerm(pValLabelOfBoolean(v_iRow, v_iClm))
  End Sub

  '******************************************************
  'Outline: Create a condition cell label.
  'Return: Condition cell label.
  '******************************************************
  Protected Overrides Function pCreateCondLabel() As TLblExt
    ' DataInfo is passed so the new label can take the view colours for true and false cells.
    Return New TLblBoolean(DataInfo)
  End Function

  '********************************************************************************
  'Outline: Set the data for confirming the input data.
  'Argument: v_iClm - Column to set the data in the condition table.
  '          v_oVal - Input value.
  '          v_bWithExchange - Do you want to execute the proper removal processing?
  '********************************************************************************
  Protected Overrides Sub pSetCondTarget(ByVal v_iClm As Integer, _
                                         ByVal v_oVal As Object, _
                                         ByVal v_bWithExchange As Boolean)
    'No process
  End Sub

  '#####MENU PROCESS START#####

  '**************************************************
  'Outline: Right-clicked label.
  'Argument: v_oSender - Label right-clicked.
  'Note: v_oSender's type is TComCtrlDef, but it sends "TLblExt"
  '**************************************************
  Protected Overrides Sub pLabelRightClick(ByVal v_oSender As TComCtrlDef, ByVal e As System.Windows.Forms.MouseEventArgs)
    ' This cast throws if the sender is not a TLblExt.
    Dim v_oLbl As TLblExt = CType(v_oSender, Models.TActionMultiCondProcBase.TLblExt)

    ' Condition columns get the header menu without target items; all other columns fall back to
    ' the base menu.
    If pIsCondCell(v_oLbl.CellPos.Clm) Then
      pMakeAndShowClmHeaderMenuWithoutTarget(v_oLbl.CellPos.Clm, v_oSender, e.Location)
    Else
      MyBase.pLabelRightClick(v_oSender, e)
    End If
  End Sub

  '#####MENU PROCESS END#####

  '**************************************************
  'Outline: Perform the double-click processing of the label.
  'Argument: v_oSender - Label click.
  '**************************************************
  Protected Overrides Sub pLabelDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Dim v_oLbl As TLblExt = CType(sender, TLblExt)

    ' Only condition cells cycle their value here; double-clicks on other cells are left to the
    ' base class.
    If pIsCondCell(v_oLbl.CellPos.Clm) Then
      With pValLabelOfBoolean(v_oLbl.CellPos.Row, v_oLbl.CellPos.Clm)
        ' Each double-click moves the cell one step around a three-state cycle: blank to true,
        ' true to false, false back to blank. Three double-clicks return it to where it started.
        ' A value outside the three cases matches nothing and is left unchanged.
        Select Case .IntVal
          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_NONE
            .IntVal = Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_T
          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_T
            .IntVal = Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_F
          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_F
            .IntVal = Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_NONE
        End Select
      End With
    Else
      MyBase.pLabelDoubleClick(sender, e)
    End If
  End Sub

#End Region

#Region "Private"

  '******************************************************
  'Outline: Retrieve the label to display in the specified cell of the condition truth table.
  'Argument: v_iRow - Row of the target cell.
  '          v_iClm - Column of the target cell.
  'Return: Label information.
  '******************************************************
  Private ReadOnly Property pValLabelOfBoolean( _
      ByVal v_iRow As Integer, ByVal v_iClm As Integer) As TLblBoolean
    Get
      ' This cast succeeds only for cells whose label came from pCreateCondLabel, which always
      ' builds a TLblBoolean. Any other cell in that position makes it throw.
      Return CType(pValLabel(v_iRow, v_iClm), TLblBoolean)
    End Get
  End Property

#End Region

#Region "Interior Class"

  '******************************************************************************
  'Class: The label class to display the value of the control table (Boolean).
  '******************************************************************************
  Private Class TLblBoolean
    Inherits TLblExt

    '******************************************************************************
    'Variable definition
    '******************************************************************************

    Private m_recLogicExp As Models.Logics.Exp.CActionBase

    '******************************************************
    'Property: Internal value = Display value
    '******************************************************
    Public Property IntVal() As Models.Logics.Exp.CCodeTblTargetCond.ETTblVal
      Get
        Return CType(Tag, Models.Logics.Exp.CCodeTblTargetCond.ETTblVal)
      End Get
      Set(ByVal value As Models.Logics.Exp.CCodeTblTargetCond.ETTblVal)
        ' Tag is the only store for the value; the getter reads it back from Tag. Text and
        ' BackColor are set from the same value, so the display always matches what is stored.
        Tag = value
        Text = Models.Logics.Exp.CCodeTblTargetCond.GetValDscn(value)

        ' Blank cells get a transparent background. True and false take their colours from
        ' m_recLogicExp, so that reference must be set before IntVal is given either value.
        Select Case value
          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_NONE
            BackColor = System.Drawing.Color.Transparent

          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_T
            BackColor = m_recLogicExp.GetViewBgColorExt( _
                CApConf.ELogicExpColor.COND_T)

          Case Models.Logics.Exp.CCodeTblTargetCond.ETTblVal.VAL_F
            BackColor = m_recLogicExp.GetViewBgColorExt( _
                    CApConf.ELogicExpColor.COND_F)
        End Select
      End Set
    End Property

    Public Overrides Property Val() As String
      Get
        ' CStr on an enum gives its underlying number as text, so Val holds the numeric form of
        ' the value rather than its name.
        Return CStr(IntVal)
      End Get
      Set(ByVal value As String)
        ' The text must be numeric, like the getter's output, for the conversion back to the
        ' enum to succeed; other text makes the conversion throw.
        IntVal = CType(value, Models.Logics.Exp.CCodeTblTargetCond.ETTblVal)
      End Set
    End Property

    '******************************************************
    'Outline: Constructor
    '******************************************************
    Public Sub New(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
      ' This is stored before anything else runs, because the IntVal setter uses it to pick the
      ' true and false colours.
      m_recLogicExp = v_recLogicExp

      '----------------------
      '(Anyway)Display feature of the control table
      '----------------------
      TextAlign = ETextAlign.CENTER
      TextAlignV = ETextAlignV.CENTER
      FontBold = True
      ChangeFontSize(2)
    End Sub
  End Class

#End Region

#Region "Constructor"

  'ActionMultiCondProcBaseのコンストラクタコール時に、
  '抽象メソッドの内部でメンバ変数を使用するため。
  '（コンストラクタ内でのメンバ変数すら未初期化状態になる）
  '呼び元でセットで、済む話なのだが呼び元が複数あるので。

  '********************************************************************************
  'Outline: Constructor
  '********************************************************************************
  Public Sub New()
    '----------------------
    'Condition name cannot be changed
    '----------------------
    m_bCondLabelFixed = True
  End Sub

#End Region

End Class
