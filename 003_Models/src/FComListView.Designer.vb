<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FComListView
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
        Me.lvwInfo = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lvwInfo
        '
        Me.lvwInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwInfo.FullRowSelect = True
        Me.lvwInfo.HideSelection = False
        Me.lvwInfo.Location = New System.Drawing.Point(0, 0)
        Me.lvwInfo.MultiSelect = False
        Me.lvwInfo.Name = "lvwInfo"
        Me.lvwInfo.Size = New System.Drawing.Size(600, 150)
        Me.lvwInfo.TabIndex = 0
        Me.lvwInfo.UseCompatibleStateImageBehavior = False
        Me.lvwInfo.View = System.Windows.Forms.View.Details
        '
        'FComListView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(600, 150)
        Me.Controls.Add(Me.lvwInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "FComListView"
        Me.Text = "Message"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lvwInfo As System.Windows.Forms.ListView

End Class
