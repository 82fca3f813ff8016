''' <summary>
''' プログラムの開始。アプリケーションを初期化し、ライセンス確認を通った場合のみメイン画面を表示する。
''' </summary>
Module MMain

    ''' <summary>
    ''' Init and InitApp run before the licence check, so the check's messages carry the title; a
    ''' failed check ends the program without showing the main form.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()

        'プロジェクトファイルの拡張子、アプリケーションタイトル、ユーザ設定フォルダ名
        CPrjInfo.PRJ_FILE_EXT = "mprj"
        CMainCtrl.ApTitle = "Modeler"
        CMainCtrl.UsrDirNm = "Modeler"

        CMainCtrl.Init()

        Dim frmMain As New FMain()
        CMainCtrl.InitApp(frmMain)

        'ライセンス確認
        If Not CCertify.ChkCertification() Then
            Return
        End If

        Application.Run(frmMain)
    End Sub

End Module
