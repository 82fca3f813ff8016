' Defines a sub-chart memo, a rectangle record that also carries free text, plus the list type
' that creates such records. The memo is saved under a MEMO child node and is compared and copied
' alongside the base rectangle data. It is displayed by pushing it into the display item's Txt.
Imports Models.Mdl.Pos

Namespace Mdl
'-------------------------------------------------------------------------------
'	サブチャートメモアクセスクラス
'-------------------------------------------------------------------------------
Public Class CSubChrtMemoAcs
	Inherits CRectList

'-------------------------------------------------------------------------------
'	機能：新規レコードの取得
'	戻値：新規レコード
'	備考：
'-------------------------------------------------------------------------------
	Protected Overrides Function pGetNewRec() As CBaseElm
		' Makes the rectangle list create memo records instead of plain rectangles.
		Return CSubChrtMemoInf.GetNewRec
	End Function

End Class

Public Class CSubChrtMemoInf
	Inherits CRect
	Private m_sMemo		As String

	Public Property Memo() As String
		Get
			Return m_sMemo
		End Get
		Set(ByVal Value As String)
			m_sMemo = Value
		End Set
	End Property

	Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
		MyBase.SetInfoToNode(v_ndGroup)
		Dim Group As Util.CXml.NodeTree = v_ndGroup

		Group.AddData("MEMO", m_sMemo)
		Group = Nothing
	End Sub

	Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
		Dim root As Util.CXml.NodeTree = v_ndGroup

		MyBase.GetInfoByNode(v_ndGroup)
		' The base rectangle fields are read before the MEMO child.
		m_sMemo = root.GetChildVal("MEMO")
		root = Nothing
	End Sub

	Public Overrides Sub SetMdlLink()
	End Sub
 
'-------------------------------------------------------------------------------
'	機能：コピー
'	引数：v_mdlData	:[IN ]コピー元項目
'	戻値：
'	備考：
'-------------------------------------------------------------------------------
	Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
		Dim MemoData As CSubChrtMemoInf = v_mdlData

		'基本情報のコピー
		MyBase.Copy(v_mdlData)
		' Writes this record's memo into the given record after the base data is handled; the
		' argument must be a CSubChrtMemoInf.
		MemoData.m_sMemo = m_sMemo
	End Sub

	Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
		Dim MemoData As CSubChrtMemoInf = v_mdlData

		' Base rectangle differences are checked first, then the memo text is compared.
		If MyBase.HasDiff(v_mdlData) = True Then
			Return True
		End If
		If MemoData.m_sMemo <> m_sMemo Then
			Return True
		End If
		Return False
	End Function

	Public Overrides Sub ReflectToDispObj()
		MyBase.ReflectToDispObj()
		' Requires the display item to be a memo box item, whose text then mirrors the memo.
		Dim sample As CComBoxviewItemMemo = DispItem
		sample.Txt = Memo
	End Sub

	Public Overrides Function CreateEditForm() As FBaseEdit
		Return Nothing
	End Function

	Friend Shared Function GetNewRec() As CBaseElm
		Return New CSubChrtMemoInf
	End Function

''' <summary>
''' A clone starts as a blank record from GetNewRec.
''' </summary>
Protected Overrides Function pCreateClone() As CBaseElm
	Return GetNewRec()
End Function

	''' <summary>
	''' Private, so records are only made through GetNewRec; the memo starts as an empty string
	''' rather than Nothing.
	''' </summary>
	Private Sub New()
		m_sMemo = ""
	End Sub

End Class

End Namespace
