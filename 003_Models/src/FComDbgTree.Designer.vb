<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FComDbgTree
    Inherits System.Windows.Forms.Form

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
        Me.trvTreeView = New Models.TComTreeView()
        Me.SuspendLayout()
        '
        'trvTreeView
        '
        Me.trvTreeView.Location = New System.Drawing.Point(6, 8)
        Me.trvTreeView.Name = "trvTreeView"
        Me.trvTreeView.Size = New System.Drawing.Size(278, 254)
        Me.trvTreeView.TabIndex = 1
        Me.trvTreeView.Val = ""
        '
        'FComDbgTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.trvTreeView)
        Me.Name = "FComDbgTree"
        Me.Text = "FrmComDbgTree"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents trvTreeView As TComTreeView
End Class
