' Adds a Title property that reads and writes the control's Text, so both names refer to the same
' string.
Imports Util
Partial Public Class TComLblTitle

    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Lbl.Title")

    Public Property Title As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
        End Set
    End Property


    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

End Class
