<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComChkDef
    Inherits Models.TComCtrlDef

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkBase = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkBase
        '
        Me.chkBase.Location = New System.Drawing.Point(0, 0)
        Me.chkBase.Name = "chkBase"
        Me.chkBase.Size = New System.Drawing.Size(120, 19)
        Me.chkBase.TabIndex = 0
        Me.chkBase.UseVisualStyleBackColor = True
        '
        'TComChkDef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.chkBase)
        Me.Name = "TComChkDef"
        Me.Size = New System.Drawing.Size(120, 19)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkBase As System.Windows.Forms.CheckBox

End Class
