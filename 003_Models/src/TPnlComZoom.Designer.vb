<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TPnlComZoom
    Inherits Models.TComCtrlDef

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblZoom = New System.Windows.Forms.Label
        Me.cmbScale = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lblZoom
        '
        Me.lblZoom.Location = New System.Drawing.Point(0, 4)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(48, 14)
        Me.lblZoom.TabIndex = 0
        Me.lblZoom.Text = "Zoom"
        '
        'cmbScale
        '
        Me.cmbScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScale.FormatString = "0'%'"
        Me.cmbScale.FormattingEnabled = True
        Me.cmbScale.Location = New System.Drawing.Point(50, 0)
        Me.cmbScale.Name = "cmbScale"
        Me.cmbScale.Size = New System.Drawing.Size(60, 20)
        Me.cmbScale.TabIndex = 1
        '
        'TPnlComZoom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.cmbScale)
        Me.Controls.Add(Me.lblZoom)
        Me.Name = "TPnlComZoom"
        Me.Size = New System.Drawing.Size(112, 22)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblZoom As System.Windows.Forms.Label
    Private WithEvents cmbScale As System.Windows.Forms.ComboBox

End Class
