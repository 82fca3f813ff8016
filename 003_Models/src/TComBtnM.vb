''' <summary>
''' The middle-size button; only its default size differs from TComBtnDef.
''' </summary>
Public Class TComBtnM

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.BtnSize = EBtnSize.SIZE_M
    End Sub

End Class
