' Holds a model's parameter definitions, created as CSubParamInf records through pGetNewRec, and
' works out their effective values. Each parameter starts from its default and is overridden by a
' same-named entry in a caller's name/value list. AddRepInfo feeds these values into replacement
' info, GetParamSettings turns them into pattern-title selections, and UpdateFormulaVal writes
' formula results back into a settings list. UpdateFormulaVal leaves its failure text in
' m_sFormulaErrMsg for GetFormulaErr, so call GetFormulaErr after it.
Namespace Mdl
'-------------------------------------------------------------------------------
'	クラス：パラメータアクセス
'-------------------------------------------------------------------------------
Public Class CSubParamAcs
	Inherits CSubElmList		'基本クラス

'インスタンス変数
	Private m_sFormulaErrMsg	As String

'-------------------------------------------------------------------------------
'	機能：パラメータ置換情報の追加
'	引数：v_lstParamValList		:[IN ]パラメータ設定値リスト
'		：v_oRepInfo			:[I/O]置換情報
'	戻値：
'-------------------------------------------------------------------------------
	Public Sub AddRepInfo(ByVal v_lstParamValList As Util.CListStr, ByVal v_oRepInfo As CMdlEffector.RepInfo)
		Dim ParamNm As String
		Dim DefVal As String
		Dim lstParamVal As Util.CListStr
		Dim lp As Integer

		' Walks parameters in list order. For example, W with default 10 and a list holding W=20
		' adds (W,20), while H with default 5 and absent from the list adds (H,5).
		For lp = 0 To Count - 1
		'	ループコンテンツのデフォルト値の取得
			With CType(GetElm(lp), CSubParamInf)
				ParamNm = .Nm									'パラメータ
				DefVal = .DefVal								'デフォルト値
			End With

		'	値の設定
			lstParamVal = v_lstParamValList						'形態値
			If lstParamVal.Contains(ParamNm) = True Then
				DefVal = lstParamVal.Val(ParamNm)
			End If

		'	置換情報の追加
			v_oRepInfo.AddInfoByAdding(ParamNm, DefVal)
		Next
	End Sub

'-------------------------------------------------------------------------------
'	機能：パラメータ設定の取得
'	引数：v_lstParamValList	:[IN ]パラメータ設定値リスト
'		：v_lstParamList	:[I/O]パラメータリスト
'	戻値：
'	備考：
'-------------------------------------------------------------------------------
	Public Sub GetParamSettings(ByVal v_lstParamValList As Util.CListStr, ByVal v_lstParamList As Util.CValSelection)
		Dim ParamNm As String
		Dim DefVal As String
		Dim PttrnVal As String
		Dim lp As Integer

		For lp = 0 To Count - 1
		'	デフォルト値の取得
			With CType(GetElm(lp), CSubParamInf)
				ParamNm = .Nm									'パラメータ
				DefVal = .DefVal								'デフォルト値
			End With

		'	パターン値の取得
			If v_lstParamValList.Contains(ParamNm) = True Then
				DefVal = v_lstParamValList.Val(ParamNm)
			End If
			' The effective value, not the raw default, is mapped to its pattern title, and the
			' new item pairs that title with the parameter's display title.
			PttrnVal = CType(GetElm(lp), CSubParamInf).GetPttrnTitle(DefVal)

		'	選択リストに追加
			v_lstParamList.AddItem(New Util.CValSelection.ValItem(PttrnVal, CType(GetElm(lp), CSubParamInf).Title))
		Next
	End Sub

'-------------------------------------------------------------------------------
'	機能：演算式値の更新
'	引数：v_oParamValInfo	:[IN ]パラメータ変更情報インターフェイス
'		：v_lstParamSettings:[IN ]パラメータ設定値リスト
'	戻値：複数変更可能なデータあり
'		：True	：データあり
'		：False	：データなし
'-------------------------------------------------------------------------------
	Public Function UpdateFormulaVal(ByVal v_oParamValInfo As CSubParamInf.IEffector, ByVal v_lstParamSettings As Util.CListStr) As Boolean
		Dim FormulaVal As String
		Dim ParamVal As CSubParamInf
		Dim lstParamValList As Util.CListStr
		Dim lp As Integer

' Cleared first so GetFormulaErr reports only this call's outcome.
m_sFormulaErrMsg = ""
		For lp = 0 To Count - 1
		'	パラメータ値クラスの取得
			ParamVal = GetElm(lp)
			' Parameters with no formulas are left untouched in the settings list.
			With ParamVal
			'	演算式が設定されている場合
				If .FormulaList.Count > 0 Then
				'	演算処理
					FormulaVal = .GetFormulaVal(v_oParamValInfo)
					m_sFormulaErrMsg = .ChkMinMax(FormulaVal)
					' The first parameter that fails its min/max check ends the loop with False,
					' so later parameters are not evaluated and the message is kept for
					' GetFormulaErr.
					If m_sFormulaErrMsg.Length > 0 Then
						Return False
					End If

				'	パラメータ値の設定
					lstParamValList = v_lstParamSettings
					' Overwrites an existing entry or appends a new one, so the list holds the
					' formula result either way.
					If lstParamValList.Contains(ParamVal.Nm) = True Then
						lstParamValList.Val(ParamVal.Nm) = FormulaVal
					Else
						lstParamValList.Add(ParamVal.Nm, FormulaVal)
					End If
				End If
			End With
		Next

		Return True
	End Function

	''' <summary>
	''' Returns an empty string after a successful UpdateFormulaVal, and also before any call,
	''' because the constructor clears it too.
	''' </summary>
	Public Function GetFormulaErr() As String
		Return m_sFormulaErrMsg
	End Function

'-------------------------------------------------------------------------------
'	機能：指定パラメータの演算式使用の判定
'	引数：v_sParamNm	:[IN ]パラメータ名称
'	戻値：指定パラメータは演算式で使用されている
'		：True	：使用
'		：False	：未使用
'-------------------------------------------------------------------------------
	Public Function ChkParamUsedInFormula(ByVal v_sParamNm As String) As Boolean
		Dim lp As Integer

		' Stops at the first parameter whose formulas reference the name; an empty list yields
		' False.
		For lp = 0 To Count - 1
			If CType(GetElm(lp), CSubParamInf).ChkParamUsedInFormula(v_sParamNm) = True Then
				Return True
			End If
		Next

		Return False
	End Function

	''' <summary>
	''' Factory used by the base list so that its elements are CSubParamInf records, which the casts
	''' in this class rely on.
	''' </summary>
	Protected Overrides Function pGetNewRec() As CBaseElm
		Return CSubParamInf.GetNewRec
	End Function

'コンストラクタ
	Public Sub New()
		m_sFormulaErrMsg = ""
		m_sNmPrefix = "PARAM"
	End Sub
End Class
End Namespace
