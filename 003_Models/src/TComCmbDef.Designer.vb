<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComCmbDef
    Inherits Models.TComCtrlDef


    'UserControl は、コンポーネント一覧をクリーンアップするために Dispose をオーバーライドします。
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

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbList = New Util.TCmbBase
        Me.SuspendLayout()
        '
        'cmbList
        '
        Me.cmbList.HasBlankItem = False
        Me.cmbList.Location = New System.Drawing.Point(0, 0)
        Me.cmbList.Name = "cmbList"
        Me.cmbList.SelectedData = Nothing
        Me.cmbList.SelectedIndex = -1
        Me.cmbList.SelectedKey = ""
        Me.cmbList.Size = New System.Drawing.Size(98, 20)
        Me.cmbList.TabIndex = 0
        '
        'TComCmbDef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.cmbList)
        Me.Name = "TComCmbDef"
        Me.Size = New System.Drawing.Size(111, 29)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents cmbList As Util.TCmbBase
End Class
