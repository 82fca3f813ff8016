''' <summary>
''' A combo whose Text reads and writes the inner list's text directly.
''' </summary>
Public Class TComCmbEditable
    Inherits TComCmbDef

    'オーバーライド
    Public Overrides Property Text() As String
        Get
            Return cmbList.Text
        End Get
        Set(ByVal value As String)
            cmbList.Text = value
        End Set
    End Property

End Class
