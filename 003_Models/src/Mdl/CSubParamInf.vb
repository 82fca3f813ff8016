Imports Utility = Util
Imports Output = Models.CodeGen

Namespace Mdl
	''' <summary>
	''' Register information class
	''' </summary>
	''' <remarks></remarks>
	Public Class CSubParamInf : Inherits CSubElm

#Region "CONSTANTS"
		Private m_oLogger As Utility.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Pf.RegItem.Inf")
		''' <summary>
		''' Pattern table columns: 0 is the title shown in selection lists, 1 is the parameter
		''' value, and from 2 on there is one formula per variable. The last column holds the macro
		''' name.
		''' </summary>
		Private Const TBL_IDX_TITLE As Integer = 0
		Private Const TBL_IDX_VAL As Integer = 1
		Private Const TBL_IDX_REG_START As Integer = 2

		'Pattern setting delimiter
		Public Const DELIMITER As String = "#/"
#End Region 'CONSTANTS

#Region "PROPERTIES"
		'---------------------------------------------------------
		'action when input
		Private m_eInputMode As CComEnumValue.InputMode = CComEnumValue.InputMode.TXT
		Public Property InputMode() As CComEnumValue.InputMode
			Get
				Return m_eInputMode
			End Get
			Set(ByVal Value As CComEnumValue.InputMode)
				' Switching to TXT discards every pattern row. Switching to any selection mode
				' empties the per-variable text values. Setting the same mode again still clears.
				m_eInputMode = Value
				If m_eInputMode = CComEnumValue.InputMode.TXT Then
					m_tblPttrn.Clear()
				Else
					m_saVariableValAry = New String() {}
				End If
			End Set
		End Property

		'Default value
		Private m_sDefVal As String = ""
		Public Property DefVal() As String
			Get
				Return m_sDefVal
			End Get
			Set(Value As String)
				m_sDefVal = Value
			End Set
		End Property

		Private m_sBefDefVal As String = ""
		Public Property BefDefVal() As String
			Get
				Return m_sBefDefVal
			End Get
			Set(Value As String)
				m_sBefDefVal = Value
			End Set
		End Property

		Private m_sMinVal As String = ""
		Public Property MinVal() As String
			Get
				Return m_sMinVal
			End Get
			Set(Value As String)
				m_sMinVal = Value
			End Set
		End Property
		Private m_sMaxVal As String = ""
		Public Property MaxVal() As String
			Get
				Return m_sMaxVal
			End Get
			Set(Value As String)
				m_sMaxVal = Value
			End Set
		End Property
		Private m_lstFormulaList As New Utility.CListStr()
		Public ReadOnly Property FormulaList As Utility.CListStr
			Get
				Return m_lstFormulaList
			End Get
		End Property

		Public Class Pttrn
			Private m_sNm As String = ""
			Private m_sKey As String = ""
			Public Property Nm() As String
				Get
					Return m_sNm
				End Get
				Set(Value As String)
					m_sNm = Value
				End Set
			End Property
			Public Property Key() As String
				Get
					Return m_sKey
				End Get
				Set(Value As String)
					m_sKey = Value
				End Set
			End Property
			''' <summary>
			''' The array needs at least two entries: 0 is taken as the name and 1 as the key.
			''' </summary>
			Public Sub New(ByVal v_saPttrn As String())
				m_sNm = v_saPttrn(0)
				m_sKey = v_saPttrn(1)
			End Sub
		End Class

		'Whether code output or not
		Private m_sReplaceTarget As String = ""
		Private m_sReplaceAddChar As String = ""
		Private m_bCodeGenerate As Boolean = False
		Public Property CodeGenerate() As Boolean
			Get
				Return m_bCodeGenerate
			End Get
			Set(Value As Boolean)
				m_bCodeGenerate = Value
			End Set
		End Property

		'When read only
		Private m_bReadonly As Boolean = False
		Public Property ReplaceTarget() As String
			Get
				Return m_sReplaceTarget
			End Get
			Set(Value As String)
				m_sReplaceTarget = Value
			End Set
		End Property
		Public Property ReplaceAddChar() As String
			Get
				Return m_sReplaceAddChar
			End Get
			Set(Value As String)
				m_sReplaceAddChar = Value
			End Set
		End Property
		Public Property IsReadonly() As Boolean
			Get
				Return m_bReadonly
			End Get
			Set(Value As Boolean)
				m_bReadonly = Value
			End Set
		End Property

		'Doesn't output if default value is selected
		Private m_bNoOutputIfDefValIsSelected As Boolean = False
		Public Property NoOutputIfDefValIsSelected() As Boolean
			Get
				Return m_bNoOutputIfDefValIsSelected
			End Get
			Set(Value As Boolean)
				m_bNoOutputIfDefValIsSelected = Value
			End Set
		End Property

		'Register name array
		Private m_saVariableNmAry() As String = New String() {}
		Public ReadOnly Property VariableNmAry() As String()
			Get
				Return m_saVariableNmAry
			End Get
		End Property
		Private m_saVariableValAry() As String = New String() {}
		Public ReadOnly Property VariableValAry() As String()
			Get
				Return m_saVariableValAry
			End Get
		End Property
		Public Property RegNmAryCnt() As Integer
			Get
				Return m_saVariableNmAry.Length
			End Get
			Set(Value As Integer)
				' Every entry is reset to "", so existing names are lost even when the count is
				' unchanged. A count of 0 gives empty arrays. In selection modes the value array
				' is always left empty.
				ReDim m_saVariableNmAry(Value - 1)
				Dim x As Integer
				For x = 0 To m_saVariableNmAry.Length - 1
					m_saVariableNmAry(x) = ""
				Next x
				If Me.InputMode = CComEnumValue.InputMode.TXT Then
					ReDim m_saVariableValAry(Value - 1)
					For x = 0 To m_saVariableValAry.Length - 1
						m_saVariableValAry(x) = ""
					Next x
				Else
					m_saVariableValAry = New String() {}
				End If
			End Set
		End Property

		'The set of register assign setting
		'Because I tried with excel, a main line is 'row' 
		'Row 0 is title, so the actual data line starts from row1
		Private m_tblPttrn As Utility.CStrTbl = New Utility.CStrTbl()
		Public ReadOnly Property PttrnTbl() As Utility.CStrTbl
			Get
				Return m_tblPttrn
			End Get
		End Property
		'Number of register assignment pattern
		Public ReadOnly Property RegPttrnCnt() As Integer
			Get
				Return m_tblPttrn.RowCnt
			End Get
		End Property
		Public ReadOnly Property IsSelectable() As Boolean
			Get
				' Every mode other than TXT picks its value from the pattern table.
				If m_eInputMode = CComEnumValue.InputMode.TXT Then
					Return False
				End If
				Return True
			End Get
		End Property
		Default Public ReadOnly Property RegPttrn(ByVal v_iIdx As Integer) As Pttrn
			Get
				' Returns a new object built from row v_iIdx. Changing its Nm or Key does not
				' change the table.
				Return New Pttrn(m_tblPttrn.GetRow(v_iIdx))
			End Get
		End Property

		Public ReadOnly Property InputModeDscn() As String
			Get
				Dim sDscn As String = ""
				Select Case Me.InputMode
					Case CComEnumValue.InputMode.TXT
						sDscn = "Text"
						' Either limit alone adds the range text, e.g. min "0" and max "255" give
						' "Text(0 -> 255)", and only max "10" gives "Text( -> 10)".
						If Me.MinVal.Length + Me.MaxVal.Length > 0 Then
							sDscn &= "(" & Me.MinVal & " -> " & Me.MaxVal & ")"
						End If
					Case CComEnumValue.InputMode.SLCT : sDscn = "Pulldown list"
					Case CComEnumValue.InputMode.RDO : sDscn = "Radio button"
					Case CComEnumValue.InputMode.CHK : sDscn = "Check box"
				End Select
				Return sDscn
			End Get
		End Property
#End Region 'PROPERTIES

#Region "METHODS"
		'---------------------------------------------------------
		''' <summary>
		''' Make search information list 
		''' </summary>
		''' <param name="v_sSearch">Search string</param>
		''' <param name="v_lstInfoList">Model view data list for search result</param>
		''' <param name="v_mdlViewData">Model view data for search result</param>
		''' <returns>Match number</returns>
		''' <remarks>All String value in the record should be checked</remarks>
		Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String _
				  , ByVal v_lstInfoList As CComMdlViewInfoList _
				  , ByVal v_mdlViewData As CBaseElm) As Integer
			Dim iMatchCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

			iMatchCnt += pSearchStrAndAddToList(m_sReplaceTarget, v_sSearch, v_lstInfoList, v_mdlViewData)
			iMatchCnt += pSearchStrAndAddToList(m_saVariableNmAry, v_sSearch, v_lstInfoList, v_mdlViewData)
			iMatchCnt += pSearchStrAndAddToList(m_saVariableValAry, v_sSearch, v_lstInfoList, v_mdlViewData)
			With m_tblPttrn
				Dim x As Integer
				Dim y As Integer
				For x = 0 To .RowCnt - 1
					For y = 0 To .ClmCnt - 1
						iMatchCnt += pSearchStrAndAddToList(.Val(x, y), v_sSearch, v_lstInfoList, v_mdlViewData)
					Next y
				Next x
			End With
			Return iMatchCnt
		End Function
		'---------------------------------------------------------
		''' <summary>
		''' Replace string for model information
		''' </summary>
		''' <param name="v_sSearch">Search string</param>
		''' <param name="v_sReplace">Replace string</param>
		''' <returns>Replacement count</returns>
		''' <remarks></remarks>
		Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
			Dim iRepCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

			iRepCnt += pSearchStrRep(m_saVariableNmAry, v_sSearch, v_sReplace)
			iRepCnt += pSearchStrRep(m_saVariableValAry, v_sSearch, v_sReplace)
			With m_tblPttrn
				Dim x As Integer
				Dim y As Integer
				For x = 0 To .RowCnt - 1
					For y = 0 To .ClmCnt - 1
						Dim sVal As String = ""
						' A cell is written back only when at least one replacement was made in
						' it.
						Dim iCnt As Integer = pSearchStrRep(.Val(x, y), v_sSearch, v_sReplace, sVal)
						If iCnt > 0 Then
							.Val(x, y) = sVal
							iRepCnt += iCnt
						End If
					Next y
				Next x
			End With
			Return iRepCnt
		End Function

		Public Overrides Sub InitOprt()
			MyBase.InitOprt()
			' A new parameter starts with default "0".
			m_sDefVal = "0"

			' The default entry has a blank condition and the formula "Input", so GetFormulaVal
			' returns the parameter's own value unless earlier entries match.
			m_lstFormulaList.Add("", "Input")
		End Sub
#End Region

#Region "VALID VALUE CHECK METHODS"

		'---------------------------------------------------------
		''' <summary>
		''' Chek whether the value is valid or not
		''' </summary>
		''' <param name="v_sVal">Value to be checked</param>
		''' <returns>Whether valid or not</returns>
		''' <remarks></remarks>
		Public Function ChkInvalidVal(ByVal v_sVal As String) As Boolean
			' Returns True when the value is acceptable. In selection modes it must equal column 1
			' of some pattern row.
			If m_eInputMode = CComEnumValue.InputMode.TXT Then
				If Me.ChkMinMax(v_sVal) <> "" Then
					Return False
				End If
			Else
				'Pulldown
				Dim x As Integer
				For x = 0 To RegPttrnCnt - 1
					If Me.PttrnTbl.Val(x, 1) = v_sVal Then
						Return True
					End If
				Next x
				Return False
			End If
			Return True
		End Function
		'---------------------------------------------------------
		''' <summary>
		''' チェックオーバーチェック
		''' </summary>
		''' <param name="v_sVal">通常の整数値文字列、16進数の文字列</param>
		''' <returns>エラーメッセージ</returns>
		''' <remarks></remarks>
		Public Function ChkMinMax(ByVal v_sVal As String) As String
			' An empty value is accepted. The value and any non-empty limit must parse as Double,
			' or Double.Parse throws. The minimum is checked before the maximum.
			If v_sVal.Length = 0 Then
				Return ""
			ElseIf m_sMinVal.Length > 0 AndAlso Double.Parse(v_sVal) < Double.Parse(m_sMinVal) Then
				Return Utility.CMsgMgr.MakeMsg(CComMsgRes.PARAM_LIMIT_OVER, Me.Title, CComWordRes.Inst.MIN_VAL(), "")
			ElseIf m_sMaxVal.Length > 0 AndAlso Double.Parse(v_sVal) > Double.Parse(m_sMaxVal) Then
				Return Utility.CMsgMgr.MakeMsg(CComMsgRes.PARAM_LIMIT_OVER, Me.Title, CComWordRes.Inst.MAX_VAL(), "")
			End If
			Return ""
		End Function

		'---------------------------------------------------------
		''' <summary>
		''' Make description selection
		''' </summary>
		''' <returns>Make selection item list</returns>
		''' <remarks>Style radio, dropdown, checkbox</remarks>
		Public Function MakeDscnSelection() As Utility.CValSelection
			Dim lstRet As New Utility.CValSelection()
			With m_tblPttrn
				Dim x As Integer
				For x = 0 To .RowCnt - 1
					Dim sVal As String = .Val(x, 1)
					Dim sDscn As String = .Val(x, 0)
					lstRet.AddItem(sVal, sDscn)
				Next x
			End With
			Return lstRet
		End Function
		'---------------------------------------------------------
		''' <summary>
		''' Get description
		''' </summary>
		''' <param name="v_sVal">Parameter 値</param>
		''' <returns>Parameter description</returns>
		Public Function GetDscn(ByVal v_sVal As String) As String
			With m_tblPttrn
				Dim x As Integer
				' Returns the title of the first row whose value column matches, or "" when there
				' is none.
				For x = 0 To .RowCnt - 1
					Dim sVal As String = .Val(x, 1)
					Dim sDscn As String = .Val(x, 0)
					If sVal = v_sVal Then
						Return .Val(x, 0)
					End If
				Next x
			End With
			Return ""
		End Function

		'---------------------------------------------------------
		''' <summary>
		''' Make title array which is used pull down.
		''' </summary>
		''' <returns>Title array</returns>
		''' <remarks></remarks>
		Public Function MakeSelectionTitleAry() As String()
			Return m_tblPttrn.MakeClmStrAry(0)
		End Function

		'---------------------------------------------------------
		''' <summary>
		''' The check whether the parameter is used which is specified formula
		''' </summary>
		''' <param name="v_sParamNm">変数名</param>
		''' <returns>True:同じ機能を持つ</returns>
		''' <remarks></remarks>
		Public Function ChkParamUsedInFormula(ByVal v_sParamNm As String) As Boolean
			With Me.m_lstFormulaList
				Dim x As Integer
				For x = 0 To .Count - 1
					Dim sCond As String = .Item(x).Key
					Dim sVal As String = .Item(x).Val
					' This is a case-sensitive substring test on both condition and formula, so a
					' name also matches any longer name that contains it.
					If sCond.IndexOf(v_sParamNm) >= 0 Then
						Return True
					End If
					If sVal.IndexOf(v_sParamNm) >= 0 Then
						Return True
					End If
				Next x
			End With
			Return False
		End Function
		'---------------------------------------------------------
		''' <summary>
		''' Validity check for formula
		''' </summary>
		''' <param name="v_sFormula">Formula of calculation basis</param>
		''' <returns>Whether legal value or not</returns>
		''' <remarks></remarks>
		Public Function ChkFormulaVal(ByVal v_sFormula As String) As Boolean
			' An empty formula is treated as valid.
			If v_sFormula.Length = 0 Then
				Return True
			ElseIf Not (Utility.CEval.ParseSimple(v_sFormula)) Then
				Return False
			End If

			'Do calculation
			Dim oLocCtrlInf As CSubParamInf.IEffector = CType(Me.ParentRec, CSubParamInf.IEffector)
			Dim oEval As Utility.CEval = Utility.CEval.GetEvalObj(v_sFormula)
			If Not (oEval.ErrChk()) Then
				Return False
			End If
			Return True
		End Function
		'-----------------------------------------------------------------------
		''' <summary>
		''' Get not existed item in the formula
		''' </summary>
		''' <param name="v_sFormula">Formula</param>
		''' <returns>Not existed item on the formula</returns>
		''' <remarks></remarks>
		Public Function ChkItemExtsts(ByVal v_sFormula As String) As String
			' ParentRec must implement IEffector, or the cast throws InvalidCastException.
			Dim oLocCtrlInf As CSubParamInf.IEffector = CType(Me.ParentRec, CSubParamInf.IEffector)
			Dim oEval As Utility.CEval = Utility.CEval.GetEvalObj(v_sFormula)
			' Returns "" both for an invalid formula and when every item exists, so callers must
			' check validity with ChkFormulaVal separately.
			If Not (oEval.ErrChk()) Then
				'Illegal formula
				Return ""
			End If

			Dim lstKey As Utility.CList = oEval.GetReplaceList()
			Dim x As Integer
			For x = 0 To lstKey.Count - 1
				Dim sKey As String = Nothing
				sKey = CStr(lstKey.Item(x))
				' "Input" always counts as existing because it refers to this parameter.
				If sKey <> "Input" And Not (oLocCtrlInf.ChkParamVal(sKey)) Then
					Return sKey
				End If
			Next x
			Return ""
		End Function
		'---------------------------------------------------------
		''' <summary>
		''' Get Formula value
		''' </summary>
		''' <param name="v_oParamValInfo">Parameter interface Information related 
		''' (Assume this parameter in case information value of parameters is rerated</param>
		''' <returns>Parameter value</returns>
		''' <remarks></remarks>
		Public Function GetFormulaVal(ByVal v_oParamValInfo As CSubParamInf.IEffector) As String
			'Search supported formula from top of the list
			With m_lstFormulaList
				Dim x As Integer
				' Entries are tried in list order and the first whose condition evaluates to
				' exactly "1" wins, so reordering the list changes results. A blank condition
				' always matches. Returns "" when nothing matches.
				For x = 0 To .Count - 1
					Dim sCond As String = .Item(x).Key
					Dim sVal As String = .Item(x).Val
					Dim sCondVal As String = "1"
					If sCond.Trim.Length > 0 Then
						'If the condition is not blank, check the condition
						sCondVal = pGetFormulaVal(sCond, v_oParamValInfo)
					End If

					If sCondVal = "1" Then
						'If the condition is match, get actual value
						Return pGetFormulaVal(sVal, v_oParamValInfo)
					End If
				Next x
			End With
			Return ""
		End Function
		'-----------------------------
		''' <summary>
		''' Get calculated value by the formula
		''' </summary>
		''' <param name="v_sFormula">Formula</param>
		''' <param name="v_oEffector">Environment information</param>
		''' <returns>Calculation result value</returns>
		''' <remarks></remarks>
		Private Function pGetFormulaVal(ByVal v_sFormula As String, _
						  ByVal v_oEffector As CSubParamInf.IEffector) As String
			Dim oEval As Utility.CEval = Utility.CEval.GetEvalObj(v_sFormula)
			Dim lstKey As Utility.CList = oEval.GetReplaceList()
			Dim x As Integer
			For x = 0 To lstKey.Count - 1
				Dim sKey As String = Nothing
				sKey = CStr(lstKey.Item(x))

				Dim sReplace As String = sKey
				' "Input" stands for this parameter itself and is looked up under its own name.
				' For example, "Input*2" reads this parameter's current value through the
				' effector.
				If sReplace = "Input" Then
					sReplace = Me.Nm
				End If
				Dim sVal As String = v_oEffector.GetParamVal(sReplace)
				oEval.SetReplaceVal(sKey, sVal)
			Next x
			' A numeric result is rounded with Math.Round's default to-even rule, so "2.5" gives
			' "2" and "3.5" gives "4". Non-numeric results are returned unchanged.
			Dim sRet As String = oEval.Eval()
			If Utility.CCommon.IsNum(sRet) Then
				Return CStr(System.Math.Round(Double.Parse(sRet)))
			Else
				Return sRet
			End If
		End Function

		'
		'Register assignment pattern related
		'
		'---------------------------------------------------------
		''' <summary>
		''' Get Title by Register pattern
		''' </summary>
		''' <param name="v_sParamVal">Parameter value</param>
		''' <returns>Description value</returns>
		''' <remarks></remarks>
		Public Function GetPttrnTitle(ByVal v_sParamVal As String) As String
			' An empty table, or no row whose column 1 equals the value, gives "".
			If m_tblPttrn.RowCnt > 0 Then
				Dim aryClm As String()
				aryClm = m_tblPttrn.SearchRow(1, v_sParamVal)
				If Not (IsNothing(aryClm)) Then
					Return aryClm(0)
				End If
			End If
			Return ""
		End Function

		'-----------------------------------------------------------
		''' <summary>
		''' Judge whether the param has to be output or not
		''' </summary>
		''' <param name="v_sParamVal">Parameter value</param>
		''' <returns>True:Valid param</returns>
		''' <remarks></remarks>
		Public Function IsGenParam(ByVal v_sParamVal As String) As Boolean
			If Not (m_bCodeGenerate) Then
				'When code isn't output
				Return False
			ElseIf Me.NoOutputIfDefValIsSelected And v_sParamVal = Me.DefVal Then
				'When default value is selected, it doesn't output
				Return False
			Else
				'Condition is satisfied
				Return True
			End If
		End Function

		'
		'About Register assign information for ECU code
		'
		'-----------------------------------------------------------
		''' <summary>
		''' Register infomation is to be added for ECU code
		''' </summary>
		''' <param name="v_sParamVal">Setting value</param>
		''' <param name="v_oRepInfo">Register infomation for ECU code</param>
		''' <returns>Whether successful or not</returns>
		''' <remarks></remarks>
		Public Function AddRepInfo(ByVal v_sParamVal As String, ByVal v_oRepInfo As CMdlEffector.RepInfo) As Boolean
			If ReplaceTarget.Length > 0 Then
				' When the parameter is not generated, the target still receives an empty code,
				' unless an add character is set, in which case nothing is added.
				If IsGenParam(v_sParamVal) Then
					pSetMacroRepData(v_oRepInfo, Me.ReplaceTarget, MakeParamCode(v_sParamVal))
				Else
					pSetMacroRepData(v_oRepInfo, Me.ReplaceTarget, "")
				End If
			End If

			'Register setting if it's needed
			If Me.InputMode <> CComEnumValue.InputMode.TXT Then
				If Not (Me.m_bCodeGenerate) Then
					Return True
				End If
				With Me.m_tblPttrn
					Dim x As Integer
					' Every pattern row is visited, not only the selected one. Variable y takes
					' its formula from column 2 + y, and the macro name is always the last column.
					' Each row therefore needs more than 2 + variable count columns.
					For x = 0 To .RowCnt - 1
						Dim aryClm As String() = .GetRowRef(x)
						Dim y As Integer
						For y = 0 To VariableNmAry.Length - 1
							Dim sTitle As String = VariableNmAry(y)
							Dim sFormula As String = aryClm(2 + y)
							Dim sMacro As String = aryClm(aryClm.Length - 1)
							If sMacro.Trim.Length > 0 Then
								Dim sVal As String = pMakeFormula(sTitle, sFormula, v_sParamVal)
								pSetMacroRepData(v_oRepInfo, sMacro, sVal)
							End If
						Next y
					Next x
				End With
			End If
			Return True
		End Function
		'-----------------------------------------
		''' <summary>
		''' When code for the parameter makes, which are formula or tag name, 数値? 
		''' </summary>
		''' <param name="v_sParamVal">Parameter value</param>
		''' <returns>Code for parameter</returns>
		''' <remarks></remarks>
		Public Function MakeParamCode(ByVal v_sParamVal As String) As String
			Dim sRet As String = ""
			' With no variable names, the code is the raw parameter value. Otherwise each variable
			' produces one line, and the lines are joined with vbNewLine.
			If Me.m_saVariableNmAry.Length = 0 Then
				sRet = v_sParamVal
			Else
				Dim aryClm As String() = Nothing
				If Me.InputMode <> CComEnumValue.InputMode.TXT Then
					'In case, the parameter select value
					aryClm = Me.m_tblPttrn.SearchRow(1, v_sParamVal)
				End If

				Dim z As Integer
				For z = 0 To Me.VariableNmAry.Length - 1
					Dim sVal As String = ""
					' In TXT mode, VariableValAry must have at least as many entries as
					' VariableNmAry. In selection modes an unmatched value falls back to the value
					' itself as the formula.
					If Me.InputMode = CComEnumValue.InputMode.TXT Then
						sVal = VariableValAry(z)
					ElseIf Not (IsNothing(aryClm)) Then
						sVal = aryClm(2 + z)
					Else
						sVal = v_sParamVal
					End If
					If sRet.Length > 0 Then
						sRet &= vbNewLine
					End If
					sRet &= pMakeFormula(VariableNmAry(z), sVal, v_sParamVal)
				Next z
			End If
			Return sRet
		End Function
#End Region 'METHODS

#Region "子クラスオーバーライドメソッド"


		'===================================================
		'オーバーライドメソッド
		'===================================================

		'-----------------------------------------------------------
		''' <summary>
		''' 子クラス用、編集用フォームを生成する
		''' </summary>
		''' <returns>編集フォーム</returns>
		''' <remarks></remarks>
		Public Overrides Function CreateEditForm() As FBaseEdit
			Return New FComModifier()
		End Function

		'-----------------------------------------------------------
		''' <summary>
		'''     Synchronous target data with me sub-class
		''' </summary>
		''' <param name="v_recTargetData">Copy  destination data</param>
		''' <remarks></remarks>
		Public Overrides Sub SynchronusModel(ByVal v_recTargetData As CBaseElm)
			MyBase.SynchronusModel(v_recTargetData)
			Dim recCpTarget As CSubParamInf = CType(v_recTargetData, CSubParamInf)

			' Copies the scalar settings and the formula list only. The variable arrays, the
			' pattern table and the previous default stay as they are in the target.
			recCpTarget.m_bCodeGenerate = m_bCodeGenerate
			recCpTarget.m_bNoOutputIfDefValIsSelected = Me.m_bNoOutputIfDefValIsSelected
			recCpTarget.m_bReadonly = m_bReadonly
			recCpTarget.m_eInputMode = m_eInputMode
			recCpTarget.m_sDefVal = m_sDefVal
			m_lstFormulaList.CopyTo(recCpTarget.m_lstFormulaList)
			recCpTarget.m_sReplaceTarget = m_sReplaceTarget
			recCpTarget.m_sReplaceAddChar = m_sReplaceAddChar
			recCpTarget.m_sMaxVal = m_sMaxVal
			recCpTarget.m_sMinVal = m_sMinVal
		End Sub


		'-----------------------------------------------------------
		''' <summary>
		''' Set specific information to Node
		''' </summary>
		''' <param name="v_ndGroup">Node Information which data is set</param>
		''' <remarks></remarks>
		Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Utility.CXml.NodeGroup)
			m_oLogger.DmpTrace(Utility.CLogMgr.ETraceIO.TRACE_IN, Me)
			MyBase.SetInfoToNode(v_ndGroup)
			With v_ndGroup
				.AddData("INPUT_MODE", m_eInputMode)
				.AddData("DEF_VAL", m_sDefVal)
				.AddData("MINMAX", m_sMinVal & "," & m_sMaxVal)
				With m_lstFormulaList
					Dim ndFormulaList As Utility.CXml.NodeArray = v_ndGroup.AddGrpArray("FORMULA_LIST")
					Dim ndFormula As Utility.CXml.NodeGroup
					Dim x As Integer
					For x = 0 To .Count - 1
						' Entries are written only when the formula is non-empty. An entry with a
						' blank condition, such as the one InitOprt adds, is saved as well.
						If .Val(x).Length > 0 Then
							ndFormula = ndFormulaList.AddGroup()
							ndFormula.AddData("COND", .Key(x))
							ndFormula.AddData("FORMULA", .Val(x))
						End If
					Next x
				End With

				.AddData("CODE_GENERATE", m_bCodeGenerate)
				If m_sReplaceTarget.Length > 0 Then
					.AddData("REPLACE_TARGET", m_sReplaceTarget)
				End If
				If m_sReplaceAddChar.Length > 0 Then
					.AddData("REPLACE_ADD_CHAR", m_sReplaceAddChar)
				End If
				.AddData("READONLY", m_bReadonly)
				If m_bNoOutputIfDefValIsSelected Then
					.AddData("NO_OUTPUT_BY_DEF", m_bNoOutputIfDefValIsSelected)
				End If

				.AddStrAryAsCommaAry(m_saVariableNmAry, "VAR_NM", DELIMITER)
				.AddStrAryAsCommaAry(m_saVariableValAry, "VAR_VAL", DELIMITER)
				Dim aryAllPttrn As String() = m_tblPttrn.MakeStrAry(DELIMITER)
				.AddStrAryAsNodeAry(aryAllPttrn, "VAR_SETTINGS")
			End With
			m_oLogger.DmpTrace(Utility.CLogMgr.ETraceIO.TRACE_OUT, Me)
		End Sub
		'-----------------------------------------------------------
		''' <summary>
		''' Get important Information from node in ini file
		''' </summary>
		''' <param name="v_ndGroup">Node group</param>
		''' <remarks></remarks>
		Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Utility.CXml.NodeTree)
			m_oLogger.DmpTrace(Utility.CLogMgr.ETraceIO.TRACE_IN, Me)
			MyBase.GetInfoByNode(v_ndGroup)
			With v_ndGroup
				' When the current element name is absent, the fallback name is read instead.
				' Removing a fallback makes files that only use it load with empty values.
				If .ChildExists("INPUT_MODE") Then
					' These loads assign the input mode field directly, so the setter's clearing
					' of the pattern table or value array does not run here.
					m_eInputMode = CType(pChgInt(.GetChildVal("INPUT_MODE")), CComEnumValue.InputMode)
				Else
					m_eInputMode = CType(pChgInt(.GetChildVal("CONF_MODE")), CComEnumValue.InputMode)
				End If
				m_sDefVal = .GetChildVal("DEF_VAL")

				' MINMAX is stored as "min,max", so neither limit may contain a comma, and both
				' fields must be present.
				If .ChildExists("MINMAX") Then
					Dim arySetting As String() = .GetStrAryFromCommaAry("MINMAX", ",")
					m_sMinVal = arySetting(0)
					m_sMaxVal = arySetting(1)
				Else
					m_sMinVal = .GetChildVal("MIN_VAL")
					m_sMaxVal = .GetChildVal("MAX_VAL")
				End If

				Dim ndPairCmd As Utility.CXml.NodeTree = .GetChild("FORMULA_LIST")
				If Not (IsNothing(ndPairCmd)) Then
					Dim ndOneCmd As Utility.CXml.NodeTree
					For Each ndOneCmd In ndPairCmd.ChildNodes
						Dim sCond As String = ndOneCmd.GetChildVal("COND")
						Dim sFormula As String = ndOneCmd.GetChildVal("FORMULA")
						m_lstFormulaList.Add(sCond, sFormula)
					Next ndOneCmd
				Else
					Dim sFormula As String = v_ndGroup.GetChildVal("FORMULA")
					If sFormula.Length > 0 Then
						'In case in previous setting
						m_lstFormulaList.Add("", sFormula)
					End If
				End If
				If .ChildExists("CODE_GENERATE") Then
					m_bCodeGenerate = pChgBool(.GetChildVal("CODE_GENERATE"))
				Else
					m_bCodeGenerate = pChgBool(.GetChildVal("CONFIGURABLE"))
				End If
				If .ChildExists("REPLACE_TARGET") Then
					m_sReplaceTarget = .GetChildVal("REPLACE_TARGET")
				Else
					m_sReplaceTarget = .GetChildVal("MACRO")
				End If
				If .ChildExists("REPLACE_ADD_CHAR") Then
					m_sReplaceAddChar = .GetChildVal("REPLACE_ADD_CHAR")
				Else
					m_sReplaceAddChar = .GetChildVal("MACRO_ADD_CHAR")
				End If
				m_bReadonly = pChgBool(.GetChildVal("READONLY"))
				' This flag is written only when True. When the element is absent, the current
				' field value is kept.
				If .ChildExists("NO_OUTPUT_BY_DEF") Then
					m_bNoOutputIfDefValIsSelected = CBool(.GetChildVal("NO_OUTPUT_BY_DEF"))
				Else
					'In case, no configration
				End If
				If .ChildExists("VAR_NM") Then
					m_saVariableNmAry = .GetStrAryFromCommaAry("VAR_NM", DELIMITER)
					m_saVariableValAry = .GetStrAryFromCommaAry("VAR_VAL", DELIMITER)
				Else
					m_saVariableNmAry = .GetStrAryFromCommaAry("REG_NM", DELIMITER)
					m_saVariableValAry = .GetStrAryFromCommaAry("REG_VAL", DELIMITER)
				End If
				' A missing value array is padded with "" to match the names, so MakeParamCode can
				' index it by variable position in TXT mode.
				If Me.InputMode = CComEnumValue.InputMode.TXT Then
					If m_saVariableValAry.Length = 0 Then
						ReDim m_saVariableValAry(m_saVariableNmAry.Length - 1)
						Dim x As Integer
						For x = 0 To m_saVariableValAry.Length - 1
							m_saVariableValAry(x) = ""
						Next x
					End If
				End If

				Dim aryAllPttrn As String() = Nothing
				If .ChildExists("VAR_SETTINGS") Then
					aryAllPttrn = .GetStrAryFromNodeAry("VAR_SETTINGS")
				Else
					aryAllPttrn = .GetStrAryFromNodeAry("REG_SET_PTTRN")
				End If
				' The table is only filled when the file holds rows, so an empty list leaves the
				' current rows as they are.
				If aryAllPttrn.Length > 0 Then
					m_tblPttrn.SetFromStrAry(aryAllPttrn, DELIMITER)
				End If
				' After loading, the previous default equals the loaded default.
				m_sBefDefVal = m_sDefVal
			End With
			m_oLogger.DmpTrace(Utility.CLogMgr.ETraceIO.TRACE_OUT, Me)
		End Sub

		'-----------------------------------------------------------
		''' <summary>
		'''     Copy me sub-class data to destination
		''' </summary>
		''' <param name="v_mdlData">Destination data</param>
		''' <remarks>Target sub-class should be the same class as me</remarks>
		Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
			MyBase.Copy(v_mdlData)
			Dim mdlCopy As CSubParamInf = CType(v_mdlData, CSubParamInf)

			mdlCopy.m_sBefDefVal = mdlCopy.m_sDefVal
			mdlCopy.m_eInputMode = m_eInputMode
			mdlCopy.m_sDefVal = m_sDefVal
			mdlCopy.m_sMinVal = m_sMinVal
			mdlCopy.m_sMaxVal = m_sMaxVal
			m_lstFormulaList.CopyTo(mdlCopy.m_lstFormulaList)

			mdlCopy.m_bCodeGenerate = m_bCodeGenerate
			mdlCopy.m_sReplaceTarget = m_sReplaceTarget
			mdlCopy.m_sReplaceAddChar = m_sReplaceAddChar
			mdlCopy.m_bReadonly = m_bReadonly
			mdlCopy.m_bNoOutputIfDefValIsSelected = m_bNoOutputIfDefValIsSelected
			' This must stay after the input mode is copied at 849: the RegNmAryCnt setter sizes
			' the value array only in TXT mode and empties it otherwise, and the two CopyStrAry
			' calls below need destination arrays of the right length.
			mdlCopy.RegNmAryCnt = RegNmAryCnt
			Utility.CCommon.CopyStrAry(m_saVariableNmAry, mdlCopy.m_saVariableNmAry)
			Utility.CCommon.CopyStrAry(m_saVariableValAry, mdlCopy.m_saVariableValAry)
			m_tblPttrn.Copy(mdlCopy.m_tblPttrn)
		End Sub

		'-----------------------------------------------------------
		''' <summary>
		'''     Whether has difference between me and target data or not
		''' </summary>
		''' <param name="v_mdlData">Destination data</param>
		''' <returns>True: has difference</returns>
		''' <remarks></remarks>
		Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
			If MyBase.HasDiff(v_mdlData) Then Return True
			Dim recOther As CSubParamInf = DirectCast(v_mdlData, CSubParamInf)
			If recOther.m_eInputMode <> m_eInputMode Then Return True

			If recOther.m_sDefVal <> m_sDefVal Then Return True
			If recOther.m_sMinVal <> m_sMinVal Then Return True
			If recOther.m_sMaxVal <> m_sMaxVal Then Return True
			If recOther.m_lstFormulaList.HasDiff(m_lstFormulaList) Then Return True

			If recOther.m_bCodeGenerate <> m_bCodeGenerate Then Return True
			If recOther.m_sReplaceTarget <> m_sReplaceTarget Then Return True
			If recOther.m_sReplaceAddChar <> m_sReplaceAddChar Then Return True
			If recOther.m_bReadonly <> Me.m_bReadonly Then Return True
			If recOther.m_bNoOutputIfDefValIsSelected <> Me.m_bNoOutputIfDefValIsSelected Then Return True
			If Not Utility.CCommon.ChkStrAryEqual(recOther.m_saVariableNmAry, Me.m_saVariableNmAry) Then Return True
			If Not Utility.CCommon.ChkStrAryEqual(recOther.m_saVariableValAry, Me.m_saVariableValAry) Then Return True
			' When MultiLangDiffChk is set, the table comparison is made with the extra argument
			' 1.
			If CMainCtrl.MultiLangDiffChk Then
				If recOther.m_tblPttrn.ChkEqual(m_tblPttrn, 1) Then
				Else
					Return True
				End If
			Else
				If recOther.m_tblPttrn.ChkEqual(m_tblPttrn) Then
				Else
					Return True
				End If
			End If

			Return False
		End Function
		'-----------------------------------------------------------
		''' <summary>
		'''     Set link in me
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub SetMdlLink()
		End Sub
		'-----------------------------------------------------------
		''' <summary>
		'''     Whether possible to delete me
		''' </summary>
		''' <returns>Whether possible to delete me or not</returns>
		''' <remarks></remarks>
		Public Overrides Function CanDelete() As Boolean
			If Not (MyBase.CanDelete()) Then Return False
			Return True
		End Function

		'-----------------------------------------------------------
		''' <summary>
		''' Make formula
		''' </summary>
		''' <param name="v_sTargetNm">Replace target name ( Ex: variable name )</param>
		''' <param name="v_sFormula">Formula</param>
		''' <param name="v_sVal">Parameter value( Variable value )</param>
		''' <returns>Code setting value</returns>
		''' <remarks></remarks>
		Private Function pMakeFormula(ByVal v_sTargetNm As String, _
						  ByVal v_sFormula As String, _
						  ByVal v_sVal As String) As String
			Dim sFormula As String = v_sFormula
			If sFormula.Trim().Length > 0 Then
				' Every case-sensitive occurrence of "value" in the formula is replaced. A blank
				' formula yields the raw value.
				If sFormula.IndexOf("value") >= 0 Then
					sFormula = sFormula.Replace("value", v_sVal)
				End If
			Else
				'When formula is nothing ( Ex:Parameter )
				sFormula = v_sVal
			End If


			Dim sCode As String = ""
			' A target containing "(" is used as a template. For example, target "SET(value)",
			' formula "value*2" and value "3" give "SET(3*2);". Without "(" the assignment text
			' comes from SetOprt. Both forms end with ";".
			If v_sTargetNm.IndexOf("(") < 0 Then
				sCode = Output.CComFmt.Com2.SetOprt(v_sTargetNm, sFormula) & ";"
			Else
				sCode = v_sTargetNm.Replace("value", sFormula) & ";"
			End If

			Return sCode
		End Function
		'-----------------------------------------------------------
		''' <summary>
		''' Set macro replace data
		''' </summary>
		''' <param name="v_oRepInfo">Replace data infomation</param>
		''' <param name="v_sMacro">Macro name which is conversion destination</param>
		''' <param name="v_sCode">Cording result</param>
		''' <remarks></remarks>
		Private Sub pSetMacroRepData(ByVal v_oRepInfo As CMdlEffector.RepInfo _
						  , ByVal v_sMacro As String _
						  , ByVal v_sCode As String)
			' With an add character set, an empty code adds nothing, and a non-empty code is
			' passed with the add character between spaces as a separator, e.g. "|" becomes " | ".
			' Without one, even an empty code is added.
			If Me.m_sReplaceAddChar.Length > 0 Then
				If v_sCode.Length > 0 Then
					v_oRepInfo.AddInfoByAdding(v_sMacro, v_sCode, " " & Me.m_sReplaceAddChar & " ")
					Return
				End If
			Else
				v_oRepInfo.AddInfoByAdding(v_sMacro, v_sCode)
			End If
		End Sub

		'-----------------------------------------------------------
		''' <summary>
		''' The check whether parameter setting has void value
		''' </summary>
		''' <returns>Whether it has void val</returns>
		''' <remarks></remarks>
		Private Function pHasVoidVal() As Boolean
			With m_tblPttrn
				Dim x As Integer
				For x = 0 To .RowCnt - 1
					' True when any row has an empty value in column 1.
					If .Val(x, 1).Length = 0 Then
						Return True
					End If
				Next x
			End With
			Return False
		End Function

#End Region '子クラスオーバーライドメソッド

#Region "NEW INSTANCE"
		Friend Shared Function GetNewRec() As CBaseElm
			Dim oNewObj As CSubParamInf = Nothing
			oNewObj = New CSubParamInf()
			Return oNewObj
		End Function

		Protected Overrides Function pCreateClone() As CBaseElm
			Return GetNewRec()
		End Function

		'-----------------------------------------------------------
		''' <summary>
		'''     Constructor
		''' </summary>
		''' <remarks></remarks>
		Private Sub New()
			' Each instance gets the next value of the shared counter, starting at 1.
			ms_iNewCnt += 1
			m_iDbgSeq = ms_iNewCnt
			Me.m_sMdlDscn = CComWordRes.Inst.PARAMETER()
		End Sub

		Dim m_iDbgSeq As Integer = 0
		Private Shared ms_iNewCnt As Integer = 0

#End Region
		Public Interface IEffector
			''' <summary>
			''' パラメータリスト情報
			''' </summary>
			''' <returns></returns>
			''' <remarks></remarks>
			ReadOnly Property ParamList() As CSubParamAcs
			'-------------------------------------------------------
			''' <summary>
			''' Get specified register information value
			''' </summary>
			''' <param name="v_sKeyword">Keyword about obtaining information</param>
			''' <returns>Setting value</returns>
			''' <remarks></remarks>
			Function GetParamVal(ByVal v_sKeyword As String) As String
			'-------------------------------------------------------
			''' <summary>
			''' Check whether specified parameter value into parameters
			''' </summary>
			''' <param name="v_sKeyword">Key name</param>
			''' <returns>Whether save it</returns>
			''' <remarks></remarks>
			Function ChkParamVal(ByVal v_sKeyword As String) As Boolean
		End Interface

	End Class
End Namespace
