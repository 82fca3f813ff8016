''' <summary>
''' Dialog that builds a key from four text boxes; callers read Canceled and GetKey after it closes,
''' and both keep their constructor defaults unless pUpdateOprt has run.
''' </summary>
Public Class FCertify
	Inherits FBaseEdit

	Private m_sKey As String
	Private m_bCanceled As Boolean
	Public Sub New()
		MyBase.New
		Me.m_sKey = ""

		' Starts as canceled, so closing the dialog without pUpdateOprt running reports Canceled
		' as True.
		Me.m_bCanceled = True
		
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	Public Function GetKey() As String
		Return Me.m_sKey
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
		Me.Text = CMainMsgRes.CERT_FORM_TITLE
		Me.lblDescription.Text = CMainMsgRes.CERT_KEY_INPUT_MSG
	End Sub

	'***********************************************************
	'	名前	：pUpdateOprt
	'	機能	：OKボタン処理
	'	戻り値	：True:成功、False:失敗
	'	備考	：ベースクラスのメソッドをオーバーライド
	'***********************************************************
	Protected Overrides Function pUpdateOprt(ByVal v_bAsNew As Boolean) As Boolean
		Me.m_sKey = Me.txtKey1.Text
		' Joins the four parts with hyphens, e.g. AB, CD, EF and GH give AB-CD-EF-GH; four empty
		' boxes still give three hyphens.
		Me.m_sKey &= "-" & Me.txtKey2.Text
		Me.m_sKey &= "-" & Me.txtKey3.Text
		Me.m_sKey &= "-" & Me.txtKey4.Text
		Me.m_bCanceled = False
		Return True
	End Function
End Class
