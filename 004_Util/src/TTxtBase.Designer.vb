<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TTxtBase
    Inherits TCtrlBase

    'コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはコンポーネント デザイナーで必要です。
    'コンポーネント デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtData = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(138, 19)
        Me.txtData.TabIndex = 11
        '
        'TTxtBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.txtData)
        Me.Name = "TBaseTxt"
        Me.Size = New System.Drawing.Size(162, 33)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents txtData As System.Windows.Forms.TextBox

End Class
