''' <summary>
''' Title label: wraps one inner Label (lblTitle) that fills the control and shows Text.
''' </summary>
Public Class TLblTitleBase

    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Makes the designer show and save Text, which is stored in the inner label.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property

End Class
