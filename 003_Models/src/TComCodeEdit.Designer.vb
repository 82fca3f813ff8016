<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComCodeEdit
    Inherits Models.TComTxtMlt

    'コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'Form がコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.MaxLength = 2147483647
        Me.txtData.ScrlBarKind = Util.TRchTxtBase.EScrlBar.Both
        Me.txtData.SelectKeep = True
        Me.txtData.StrKind = Util.TRchTxtBase.EStrKind.KIND_CODE
        Me.txtData.TabAccept = True
        '
        'TComCodeEdit
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Name = "TComCodeEdit"
        Me.TabAccept = True
        Me.TextKind = Models.TComTxtMlt.ETextKind.CODE_L
        Me.ResumeLayout(False)

    End Sub

End Class
