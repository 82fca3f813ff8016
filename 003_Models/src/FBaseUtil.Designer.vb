<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseUtil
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
        Me.bpnlUpCl = New Models.TComBtnpnl02()
        Me.SuspendLayout()
        '
        'bpnlUpCl
        '
        Me.bpnlUpCl.Location = New System.Drawing.Point(172, 0)
        Me.bpnlUpCl.Name = "bpnlUpCl"
        Me.bpnlUpCl.Size = New System.Drawing.Size(120, 24)
        Me.bpnlUpCl.TabIndex = 109
        Me.bpnlUpCl.Val = ""
        '
        'FBaseUtil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.bpnlUpCl)
        Me.Name = "FBaseUtil"
        Me.Text = "FrmBaseUtil"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents bpnlUpCl As TComBtnpnl02

End Class
