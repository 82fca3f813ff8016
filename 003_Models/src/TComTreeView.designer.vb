<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTreeView
    Inherits Models.TComCtrlDef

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
        Me.trvTreeView = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'trvTreeView
        '
        Me.trvTreeView.Location = New System.Drawing.Point(0, 0)
        Me.trvTreeView.Name = "trvTreeView"
        Me.trvTreeView.Size = New System.Drawing.Size(74, 78)
        Me.trvTreeView.TabIndex = 0
        '
        'TComTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.trvTreeView)
        Me.Name = "TComTreeView"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents trvTreeView As System.Windows.Forms.TreeView

End Class
