''' <summary>
''' Shows an image in a picture box (pbxImage) that is stretched to fill this control's client area
''' whenever the control resizes, while Image reads and writes the picture box directly.
''' </summary>
Public Class TComImage
    Inherits TComCtrlDef

    Public Sub New()

        InitializeComponent()
    End Sub

    '画像
    Public Property Image() As System.Drawing.Image
        Get
            Return pbxImage.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            pbxImage.Image = value
        End Set
    End Property

    Private Sub TComImage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        pbxImage.Width = Me.ClientRectangle.Width
        pbxImage.Height = Me.ClientRectangle.Height
    End Sub

End Class
