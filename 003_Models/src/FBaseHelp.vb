' Simple help window that shows a title and a message text and closes on its OK button. Each
' property keeps its own copy of the text and pushes it into its display control when set, so
' reading the property returns the stored string rather than reading the control. The constructor
' applies the application's default font to the message area.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class FBaseHelp
    Inherits FBase


    ''' <summary>
    ''' 題目
    ''' </summary>
    Private m_sTitle As String = ""
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(v_sTitle As String)
            m_sTitle = v_sTitle
            ' The setter keeps the value and also shows it in txtTitle.
            txtTitle.SetTagText( v_sTitle )
        End Set
    End Property

    ''' <summary>
    ''' メッセージ
    ''' </summary>
    Private m_sMsg As String = ""
    Public Property Msg() As String
        Get
            Return m_sMsg
        End Get
        Set(v_sMsg As String)
            m_sMsg = v_sMsg
            ' The setter keeps the value and also shows it in txtData.
            txtData.SetTagText( v_sMsg )
        End Set
    End Property

    '********************************************************************************
    '*  NAME    : New
    '*  MEMO    : コンストラクタ
    '********************************************************************************
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' フォント設定
        txtData.Font = CMainCtrl.AppConfInfo.DefFont

    End Sub
    '*********  End of New  *********

    '********************************************************************************
    '*  NAME    : dlgClose_Click
    '*  MEMO    : クローズボタンクリック処理
    '********************************************************************************
    Private Sub btnOk_BtnClick( v_oSender As Object ) Handles btnOk.BtnClick
        ' The OK button only closes the window.
        Me.Close()
    End Sub
    '*********  End of dlgClose_Click  *********


End Class
