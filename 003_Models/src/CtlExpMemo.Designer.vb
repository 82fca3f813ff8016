<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlExpMemo
    Inherits TComCtrlDef

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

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

    'メモ: 以下のプロシージャはコンポーネント デザイナーで必要です。
    'コンポーネント デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtMemo = New Models.TComTxtMlt()
        Me.SuspendLayout()
        '
        'txtMemo
        '
        Me.txtMemo.EnterToLeave = False
        Me.txtMemo.Location = New System.Drawing.Point(14, 28)
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.NoDefMenu = False
        Me.txtMemo.Size = New System.Drawing.Size(120, 106)
        Me.txtMemo.TabAccept = False
        Me.txtMemo.TabIndex = 0
        Me.txtMemo.Text = "TComTxtMlt1"
        Me.txtMemo.TextBackColor = System.Drawing.SystemColors.Control
        Me.txtMemo.TextKind = Models.TComTxtMlt.ETextKind.CODE_M
        Me.txtMemo.Val = "TComTxtMlt1"
        '
        'CtlLogicExpMemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtMemo)
        Me.Name = "CtlLogicExpMemo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtMemo As Models.TComTxtMlt

End Class
