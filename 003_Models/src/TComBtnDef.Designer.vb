<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnDef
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
        Me.btnBase = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnBase
        '
        Me.btnBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBase.Location = New System.Drawing.Point(0, 0)
        Me.btnBase.Name = "btnBase"
        ' Lets the caption of a 20 px button fit: Mono leaves out a caption higher than the inner area.
        Me.btnBase.Padding = New System.Windows.Forms.Padding(0, -3, 0, -3)
        Me.btnBase.Size = New System.Drawing.Size(60, 24)
        Me.btnBase.TabIndex = 0
        Me.btnBase.UseVisualStyleBackColor = True
        '
        'TComBtnDef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnBase)
        Me.Name = "TComBtnDef"
        Me.Size = New System.Drawing.Size(60, 24)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnBase As System.Windows.Forms.Button

End Class
