Public Class FPrjConfCmdHelp

#Region " Constructor "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region "リソース読み込み"
    ''' <summary>
    ''' Base resources load first. InitRes must then run before HELP_TITLE and HELP_MSG, because
    ''' those do not create the instance.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        '静的クラスの初期化
        CMainCmdHelpMsgRes.InitRes()

        ' フォームのタイトル設定
        pSetFormTitle(CMainCmdHelpMsgRes.HELP_TITLE)

        txtTitle.Text = CMainCmdHelpMsgRes.HELP_TITLE
        Msg = CMainCmdHelpMsgRes.HELP_MSG

    End Sub
#End Region

End Class
