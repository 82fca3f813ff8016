' Supplies the text for the parameter-making help form. The form's constructor loads its help
' message from a shared resource holder, and pLoadRes sets the window title and the title box. The
' resource holder keeps one shared instance, created by InitRes. Its constructor fills two-entry
' string arrays from the project resources, and each property returns the entry at the current
' language index.
Partial Public Class FComParamReplacerHelp

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes
        Me.pSetFormTitle(CComMsgRes.HOW_TO_MAKE_PARAM)
        Me.txtTitle.Text =CComMsgRes.HOW_TO_MAKE_PARAM
    End Sub

    Private Sub pSetMsg()
        Dim sMsg As String
        sMsg = CComParamHelpMsgRes.HELP_MSG

        ' This goes through CComParamHelpMsgRes.HELP_MSG, so InitRes must have run before this
        ' form is constructed; until then m_oRes is Nothing.
        Msg = sMsg
    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの下で初期化を追加します。
        pSetMsg()
    End Sub
End Class

Partial Public Class CComParamHelpMsgRes
	Inherits CComResBase
	
#Region " メンバ "
'*****************************************************************************
'  メンバ
'*****************************************************************************
	Private Shared m_oRes As CComParamHelpMsgRes
	Private m_saHelpFormula_Msg() As String
	Private m_saHelpMsg() As String
	
#End Region
	
#Region " 公開プロパティ "
'*****************************************************************************
'  公開プロパティ
'*****************************************************************************
	
	Public Shared ReadOnly Property HELP_FORMULA_MSG As String
		Get
			' CInt(pLang) picks the element: index 0 holds the _JP resource and index 1 the _EN
			' resource, in the order the constructor fills them.
			Return m_oRes.m_saHelpFormula_Msg(CInt(m_oRes.pLang))
		End Get
	End Property
	Public Shared ReadOnly Property HELP_MSG As String
		Get
			Return m_oRes.m_saHelpMsg(CInt(m_oRes.pLang))
		End Get
	End Property
	
#End Region
	
#Region " 公開メソッド "
'*****************************************************************************
'  初期化終了処理
'*****************************************************************************
	Public Shared Sub InitRes()
		' Only the first call creates and initialises the instance; later calls keep it.
		If IsNothing(m_oRes)  Then
			m_oRes = New CComParamHelpMsgRes
			m_oRes.Init
		End If
	End Sub
	
#End Region

#Region " 非公開メソッド "
'*****************************************************************************
'  コンストラクタ
'*****************************************************************************
	Private Sub New()
		m_saHelpFormula_Msg = New String(){My.Resources.ResHelpTmpl.HELP_FORMULA_JP, _
		 My.Resources.ResHelpTmpl.HELP_FORMULA_EN}
		m_saHelpMsg = New String(){My.Resources.ResHelpTmpl.HELP_MAKE_PARAM_JP, _
		 My.Resources.ResHelpTmpl.HELP_MAKE_PARAM_EN}
	End Sub
	
#End Region
	
End Class
