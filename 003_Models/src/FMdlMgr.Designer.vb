<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMdlMgr
    Inherits FBase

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
        Me.trvMdl = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'trvMdl
        '
        Me.trvMdl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvMdl.HideSelection = False
        Me.trvMdl.Location = New System.Drawing.Point(0, 0)
        Me.trvMdl.Name = "trvMdl"
        Me.trvMdl.Size = New System.Drawing.Size(260, 400)
        Me.trvMdl.TabIndex = 0
        '
        'FMdlMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(260, 400)
        Me.Controls.Add(Me.trvMdl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "FMdlMgr"
        Me.Text = "FMdlMgr"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents trvMdl As System.Windows.Forms.TreeView
End Class
