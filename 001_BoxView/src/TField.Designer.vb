<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TField
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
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
        Me.pnlChrt = New BoxView.TFieldSub()
        Me.SuspendLayout()
        '
        'pnlChrt
        '
        Me.pnlChrt.AutoScroll = True
        Me.pnlChrt.BackColor = System.Drawing.Color.Transparent
        Me.pnlChrt.EditMode = BoxView.TField.EEditMode.Fix
        Me.pnlChrt.BaseFont = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.pnlChrt.FontColor = System.Drawing.Color.Gray
        Me.pnlChrt.Location = New System.Drawing.Point(0, 0)
        Me.pnlChrt.Name = "pnlChrt"
        Me.pnlChrt.Resizable = True
        Me.pnlChrt.Size = New System.Drawing.Size(129, 138)
        Me.pnlChrt.TabIndex = 0
        Me.pnlChrt.Txt = "BlockChart"
        '
        'TMainPanel
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Red
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Controls.Add(Me.pnlChrt)
        Me.Name = "TMainPanel"
        Me.Size = New System.Drawing.Size(148, 148)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents pnlChrt As TFieldSub
End Class
