''' <summary>
''' Rich text box subclass whose constructor runs the designer-generated initialization.
''' </summary>
Public Class TRchTxt0Base
    Inherits RichTextBox

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
End Class
