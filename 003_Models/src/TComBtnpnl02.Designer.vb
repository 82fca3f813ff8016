<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnpnl02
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnUpdate = New TComBtnM()
        Me.btnAddAs = New TComBtnM()
        Me.SuspendLayout()
        '
        'btnUpdate
        '
        Me.btnUpdate.BtnKind = TComBtnM.EBtnKind.BTN_UPDATE
        Me.btnUpdate.Location = New System.Drawing.Point(0, 0)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(60, 26)
        Me.btnUpdate.TabIndex = 0
        Me.btnUpdate.Text = "Update"
        '
        'btnAddAs
        '
        Me.btnAddAs.BtnKind = TComBtnM.EBtnKind.BTN_ADD_AS
        Me.btnAddAs.Location = New System.Drawing.Point(60, 0)
        Me.btnAddAs.Name = "btnAddAs"
        Me.btnAddAs.Size = New System.Drawing.Size(60, 26)
        Me.btnAddAs.TabIndex = 1
        Me.btnAddAs.Text = "Add as"
        '
        'TComBtnpnl02
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnAddAs)
        Me.Controls.Add(Me.btnUpdate)
        Me.Name = "TComBtnpnl02"
        Me.Size = New System.Drawing.Size(122, 28)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnUpdate As TComBtnM
    Private WithEvents btnAddAs As TComBtnM

End Class
