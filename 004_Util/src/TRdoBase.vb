Public Class TRdoBase

    ''' <summary>
    ''' Inherits RadioButton through its designer part, which sets font, margin and size.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
End Class
