''' <summary>
''' Dialog that reads one local ID from a text box; LocalId and Canceled keep their constructor
''' defaults, empty and True, until pUpdateOprt runs.
''' </summary>
Public Class FLocalIdInput
	Inherits FBaseEdit

	Private m_sLocalId As String
	Private m_bCanceled As Boolean
	Public Sub New()
		MyBase.New
		Me.m_sLocalId = ""
		' Stays True until pUpdateOprt clears it, so dismissing the dialog any other way reads as
		' canceled.
		Me.m_bCanceled = True

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	Public Function LocalId() As String
		Return Me.m_sLocalId
	End Function
	
	Public Function Canceled() As Boolean
		Return Me.m_bCanceled
	End Function

	'***********************************************************
	'	名前	：pLoadRes
	'	機能	：メッセージリソースの読み込み
	'	戻り値	：なし
	'	備考	：ベースクラスのメソッドをオーバーライド
	'***********************************************************
	Protected Overrides Sub pLoadRes()
		MyBase.pLoadRes()
		Me.Text = CMainMsgRes.LOCAL_ID_FORM_TITLE
		Me.lblDescription.Text = CMainMsgRes.LOCAL_ID_INPUT_MSG
	End Sub

	'***********************************************************
	'	名前	：pUpdateOprt
	'	機能	：OKボタン処理
	'	戻り値	：True:成功、False:失敗
	'	備考	：ベースクラスのメソッドをオーバーライド
	'***********************************************************
	Protected Overrides Function pUpdateOprt(ByVal v_bAsNew As Boolean) As Boolean
		' Copied as typed, with no trimming or check, so an empty box still counts as not
		' canceled.
		Me.m_sLocalId = Me.txtLocalId.Text
		Me.m_bCanceled = False
		Return True
	End Function
End Class
