<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTmpTest
    Inherits Models.FBase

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。'
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TTmpTest1 = New TTmpTest()
        Me.TListWithScroll1 = New Models.Misc.CtlPanel.List.TPanelList()
        Me.SuspendLayout()
        '
        'TTmpTest1
        '
        Me.TTmpTest1.Location = New System.Drawing.Point(2, 8)
        Me.TTmpTest1.Name = "TTmpTest1"
        Me.TTmpTest1.Size = New System.Drawing.Size(130, 66)
        Me.TTmpTest1.TabIndex = 0
        Me.TTmpTest1.TextBackColor = System.Drawing.SystemColors.Control
        Me.TTmpTest1.Val = ""
        '
        'TListWithScroll1
        '
        Me.TListWithScroll1.AutoScroll = True
        Me.TListWithScroll1.Location = New System.Drawing.Point(12, 92)
        Me.TListWithScroll1.Name = "TListWithScroll1"
        Me.TListWithScroll1.Size = New System.Drawing.Size(250, 152)
        Me.TListWithScroll1.TabIndex = 1
        '
        'FTmpTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.TListWithScroll1)
        Me.Controls.Add(Me.TTmpTest1)
        Me.Name = "FTmpTest"
        Me.Text = "FrmTmpTest"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TTmpTest1 As TTmpTest
    Friend WithEvents TListWithScroll1 As Models.Misc.CtlPanel.List.TPanelList
End Class
