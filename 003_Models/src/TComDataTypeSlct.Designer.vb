<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComDataTypeSlct
    Inherits Models.TComCtrlDef

    'コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'Form がコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbDataType = New Models.TComCmbEnum()
        Me.txtDataType = New Models.TComTxtSngl()
        Me.SuspendLayout()
        '
        'cmbDataType
        '
        Me.cmbDataType.Location = New System.Drawing.Point(0, 0)
        Me.cmbDataType.Name = "cmbDataType"
        Me.cmbDataType.SelectedData = Nothing
        Me.cmbDataType.SelectedIndex = -1
        Me.cmbDataType.SelectedKey = ""
        Me.cmbDataType.Size = New System.Drawing.Size(75, 25)
        Me.cmbDataType.TabIndex = 116
        '
        'txtDataType
        '
        Me.txtDataType.Location = New System.Drawing.Point(84, 0)
        Me.txtDataType.Name = "txtDataType"
        Me.txtDataType.Size = New System.Drawing.Size(180, 24)
        Me.txtDataType.TabIndex = 117
        Me.txtDataType.TextKind = Models.TComTxtSngl.ETextKind.CODE_NM
        '
        'TComDataTypeSlct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtDataType)
        Me.Controls.Add(Me.cmbDataType)
        Me.Name = "CtlComDataTypeSlct"
        Me.Size = New System.Drawing.Size(270, 34)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents cmbDataType As Models.TComCmbEnum
    Protected WithEvents txtDataType As Models.TComTxtSngl

End Class
