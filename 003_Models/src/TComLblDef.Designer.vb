<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComLblDef
    Inherits TComCtrlDef

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'コンポーネントのクリーンアップに使用されているオーバーライドされた Dispose メソッド。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    '注意: 以下のプロシージャは、Windows フォーム デザイナーで必要です。
    '変更するには、Windows フォーム デザイナーを使用してください。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLabel.Location = New System.Drawing.Point(0, 2)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(17, 12)
        Me.lblLabel.TabIndex = 6
        Me.lblLabel.Text = "   "
        '
        'TComLblDef
        '
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "TComLblDef"
        Me.Size = New System.Drawing.Size(119, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lblLabel As System.Windows.Forms.Label

End Class
