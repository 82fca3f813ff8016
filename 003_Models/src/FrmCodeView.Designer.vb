<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCodeView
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCode = New Models.TComCodeEdit
        Me.SuspendLayout()
        '
        'pnlCode
        '
        Me.pnlCode.EnterToLeave = False
        Me.pnlCode.Location = New System.Drawing.Point(0, 0)
        Me.pnlCode.Name = "pnlCode"
        Me.pnlCode.NoDefMenu = False
        Me.pnlCode.NoRightClick = False
        Me.pnlCode.SelectedText = ""
        Me.pnlCode.Size = New System.Drawing.Size(520, 290)
        Me.pnlCode.TabAccept = True
        Me.pnlCode.TabIndex = 0
        Me.pnlCode.Text = "TComCodeEdit1"
        Me.pnlCode.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlCode.TextKind = Models.TComTxtMlt.ETextKind.CODE_M
        Me.pnlCode.Val = "TComCodeEdit1"
        '
        'FrmCodeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 319)
        Me.Controls.Add(Me.pnlCode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "FrmCodeView"
        Me.Text = "FrmCodeView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCode As Models.TComCodeEdit
End Class
