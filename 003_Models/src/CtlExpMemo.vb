''' <summary>
''' A memo panel: a text box that fills the control and is copied to and from the Memo of a
''' CSubChrtMemoInf through SetInfo and GetInfo. Val reads and writes the same text box directly,
''' and a resize handler keeps the box sized to the client area.
''' </summary>
Public Class CtlExpMemo

    '========================================
    'コンストラクタ
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    '########################################
    'プロパティ定義
    Public Overrides Property Val() As String
        Get
            Return txtMemo.Text
        End Get
        Set(ByVal value As String)
            txtMemo.Text = value
        End Set
    End Property

    '########################################
    'データセット

    '========================================
    ' 情報の設定を行う
    Public Sub SetInfo(ByVal v_oMemo As Mdl.CSubChrtMemoInf)

        With Me
            ' The text kind is set before the memo text is loaded into the box.
            txtMemo.TextKind = TComTxtMlt.ETextKind.DETAIL
            Me.txtMemo.Text = v_oMemo.Memo
        End With

    End Sub

    '========================================
    ' 情報の取得を行う
    Public Sub GetInfo(ByVal v_oMemo As Mdl.CSubChrtMemoInf)

        With Me

            ' Writes the edited text back into the caller's object; this is the only place the
            ' memo is updated.
            v_oMemo.Memo = Me.txtMemo.Text

        End With

    End Sub


    Private Sub CtlLogicExpMemo_Resize(
                        ByVal sender As Object,
                        ByVal e As System.EventArgs
                        ) _
                        Handles Me.Resize

        With txtMemo
            .Location = New Point(0, 0)
            ' Keeps the text box covering the whole client area after each resize.
            .Size = Me.ClientSize
        End With

    End Sub


End Class
