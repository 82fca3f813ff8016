''' <summary>
''' The small button; only its default size differs from TComBtnDef.
''' </summary>
Public Class TComBtnS

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.BtnSize = EBtnSize.SIZE_S
    End Sub

End Class
