<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTxtNmFixed
    Inherits Models.TComCtrlDef


    'UserControl は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtData = New Models.TComTxtSngl()
        Me.lblFixed = New Models.TComLblDef2()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.BackColor = System.Drawing.Color.Transparent
        Me.txtData.Location = New System.Drawing.Point(16, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(164, 20)
        Me.txtData.TabIndex = 1
        Me.txtData.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtData.TextKind = Models.TComTxtSngl.ETextKind.NM_L
        Me.txtData.Val = ""
        '
        'lblFixed
        '
        Me.lblFixed.AutoSize = True
        Me.lblFixed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFixed.Location = New System.Drawing.Point(0, 0)
        Me.lblFixed.Name = "lblFixed"
        Me.lblFixed.Size = New System.Drawing.Size(12, 18)
        Me.lblFixed.TabIndex = 2
        Me.lblFixed.TabStop = False
        Me.lblFixed.Text = "   "
        Me.lblFixed.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblFixed.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblFixed.Val = "   "
        '
        'TComTxtNmFixed
        '
        Me.Controls.Add(Me.lblFixed)
        Me.Controls.Add(Me.txtData)
        Me.Name = "TComTxtNmFixed"
        Me.Size = New System.Drawing.Size(176, 24)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents txtData As Models.TComTxtSngl
    Friend WithEvents lblFixed As Models.TComLblDef2

End Class
