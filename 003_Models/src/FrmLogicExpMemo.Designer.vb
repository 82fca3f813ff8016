<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogicExpMemo
    Inherits FBaseEdit

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMemo = New Models.CtlExpMemo()
        Me.SuspendLayout()
        '
        'pnlMemo
        '
        Me.pnlMemo.Name = "pnlMemo"
        Me.pnlMemo.Size = New System.Drawing.Size(252, 210)
        Me.pnlMemo.TabIndex = 0
        Me.pnlMemo.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlMemo.Val = ""
        '
        'FrmLogicExpMemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.pnlMemo)
        Me.Name = "FrmLogicExpMemo"
        Me.Text = "FrmLogicExpMemo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMemo As Models.CtlExpMemo
End Class
