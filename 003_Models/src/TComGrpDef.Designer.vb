Partial Class TComGrpDef
    Inherits Util.TGrpBase

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows フォーム デザイナーのサポートに必要です
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'このコールは、Windows フォーム デザイナーのために必要です。
        InitializeComponent()

    End Sub

    'コンポーネントのクリーンアップに使用されているオーバーライドされた Dispose メソッド。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    '注意: 以下のプロシージャは、Windows フォーム デザイナーで必要です。
    '変更するには、 Windows フォーム デザイナーを使用してください。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
