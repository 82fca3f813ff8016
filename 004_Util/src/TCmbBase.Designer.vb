<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TCmbBase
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
        Me.cmbData = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cmbData
        '
        Me.cmbData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbData.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbData.FormattingEnabled = True
        Me.cmbData.Location = New System.Drawing.Point(0, 0)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Size = New System.Drawing.Size(98, 20)
        Me.cmbData.TabIndex = 0
        '
        'TCmbBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.cmbData)
        Me.Name = "TCmbBase"
        Me.Size = New System.Drawing.Size(98, 20)
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents cmbData As System.Windows.Forms.ComboBox

End Class
