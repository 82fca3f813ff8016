<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTimeUnit
    Inherits TComCtrlDef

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
        Me.txtTime = New Models.TComTxtNum
        Me.cmbUnit = New Models.TComCmbEnum
        Me.SuspendLayout()
        '
        'txtTime
        '
        Me.txtTime.Location = New System.Drawing.Point(0, 0)
        Me.txtTime.Name = "txtTime"
        Me.txtTime.NumKind = Models.TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtTime.Size = New System.Drawing.Size(74, 20)
        Me.txtTime.TabIndex = 0
        Me.txtTime.Val = ""
        '
        'cmbUnit
        '
        Me.cmbUnit.HasBlankItem = False
        Me.cmbUnit.Location = New System.Drawing.Point(76, 0)
        Me.cmbUnit.Name = "cmbUnit"
        Me.cmbUnit.SelectedData = Nothing
        Me.cmbUnit.SelectedIndex = -1
        Me.cmbUnit.SelectedKey = ""
        Me.cmbUnit.Size = New System.Drawing.Size(62, 22)
        Me.cmbUnit.TabIndex = 1
        Me.cmbUnit.Val = ""
        '
        'TComTimeUnit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtTime)
        Me.Controls.Add(Me.cmbUnit)
        Me.Name = "TComTimeUnit"
        Me.Size = New System.Drawing.Size(148, 25)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents txtTime As Models.TComTxtNum
    Private WithEvents cmbUnit As Models.TComCmbEnum

End Class
