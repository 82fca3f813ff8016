<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTxtLbl
    Inherits Models.TComCtrlDef

    'Control は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.txtData = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.ReadOnly = True
        Me.txtData.Size = New System.Drawing.Size(126, 122)
        Me.txtData.TabIndex = 0
        Me.txtData.TabStop = False
        Me.txtData.Text = ""
        '
        'TComTxtLbl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtData)
        Me.Name = "TComTxtLbl"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents txtData As System.Windows.Forms.RichTextBox
End Class
