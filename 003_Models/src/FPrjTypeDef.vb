Public Class FPrjTypeDef
    Inherits FBaseHelp
    
	''' <summary>
	''' Opens a new instance modally and returns only after the user closes it.
	''' </summary>
	Public Shared Sub ViewInfo(ByVal v_sText As String)
		Dim frmMsg As New FPrjTypeDef  ' フォーム クラスのインスタンス
		frmMsg.Msg = v_sText
		frmMsg.ShowDialog()
		frmMsg.Dispose()
	End Sub

	'***********************************************************
	'	名前	：pLoadRes
	'	機能	：メッセージリソースの読み込み
	'	戻り値	：なし
	'	備考	：ベースクラスのメソッドをオーバーライド
	'***********************************************************
	Protected Overrides Sub pLoadRes()
		MyBase.pLoadRes()

		' フォームタイトル設定
		Call pSetFormTitle(CMainWordRes.Inst.DATA_TYPE)
		
	End Sub	'pLoadRes

	Public Sub New()
		' この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

		' InitializeComponent() 呼び出しの後で初期化を追加します。
		pLoadRes()
	End Sub
End Class
