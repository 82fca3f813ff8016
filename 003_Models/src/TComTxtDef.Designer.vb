<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTxtDef
    Inherits TComCtrlDef

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtData = New Util.TTxtBase
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.IsReadonly = False
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.MaxLength = 32767
        Me.txtData.MultiLine = False
        Me.txtData.Name = "txtData"
        Me.txtData.SelectAtFocus = False
        Me.txtData.SelectKeep = False
        Me.txtData.Size = New System.Drawing.Size(205, 20)
        Me.txtData.StrKind = Util.TTxtBase.EStrKind.KIND_ANY_J
        Me.txtData.TabAccept = False
        Me.txtData.TabIndex = 0
        Me.txtData.TextAlign = Util.TTxtBase.ETextAlign.A_LEFT
        '
        'TComTxtDef
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtData)
        Me.Name = "TComTxtDef"
        Me.Size = New System.Drawing.Size(227, 25)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents txtData As Util.TTxtBase
End Class
