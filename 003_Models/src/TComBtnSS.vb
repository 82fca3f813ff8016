''' <summary>
''' The smallest button; only its default size differs from TComBtnDef.
''' </summary>
Public Class TComBtnSS

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.BtnSize = EBtnSize.SIZE_SS
    End Sub

End Class
