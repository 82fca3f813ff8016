<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnpnl01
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
        Me.btnDelete = New TComBtnM()
        Me.btnNew = New TComBtnM()
        Me.btnEdit = New TComBtnM()
        Me.btnCopy = New TComBtnM()
        Me.SuspendLayout()
        '
        'btnDelete
        '
        Me.btnDelete.BtnKind = TComBtnM.EBtnKind.BTN_DELETE
        Me.btnDelete.Location = New System.Drawing.Point(180, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(60, 30)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Delete"
        '
        'btnNew
        '
        Me.btnNew.BtnKind = TComBtnM.EBtnKind.BTN_NEW
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(60, 30)
        Me.btnNew.TabIndex = 0
        Me.btnNew.Text = "New"
        '
        'btnEdit
        '
        Me.btnEdit.BtnKind = TComBtnM.EBtnKind.BTN_EDIT
        Me.btnEdit.Location = New System.Drawing.Point(60, 0)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(60, 30)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "Edit"
        '
        'btnCopy
        '
        Me.btnCopy.BtnKind = TComBtnM.EBtnKind.BTN_COPY
        Me.btnCopy.Location = New System.Drawing.Point(120, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(60, 30)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "Copy"
        '
        'TComBtnpnl01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnEdit)
        Me.Name = "TComBtnpnl01"
        Me.Size = New System.Drawing.Size(243, 29)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnDelete As TComBtnM
    Private WithEvents btnNew As TComBtnM
    Private WithEvents btnEdit As TComBtnM
    Private WithEvents btnCopy As TComBtnM

End Class
