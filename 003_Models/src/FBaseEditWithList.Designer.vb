<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseEditWithList
    Inherits FBaseEditRec

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bpnlDetailEdit = New Models.TComBtnpnl01()
        Me.grdRecList = New Models.TComGrdRecList2()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(398, 0)
        '
        'bpnlDetailEdit
        '
        Me.bpnlDetailEdit.Location = New System.Drawing.Point(270, 72)
        Me.bpnlDetailEdit.Name = "bpnlDetailEdit"
        Me.bpnlDetailEdit.Size = New System.Drawing.Size(240, 23)
        Me.bpnlDetailEdit.TabIndex = 20
        '
        'grdRecList
        '
        Me.grdRecList.Location = New System.Drawing.Point(6, 102)
        Me.grdRecList.Name = "grdRecList"
        Me.grdRecList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdRecList.RowCnt = 0
        Me.grdRecList.Size = New System.Drawing.Size(504, 132)
        Me.grdRecList.TabIndex = 6
        '
        'FBaseEditWithList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(518, 242)
        Me.Controls.Add(Me.grdRecList)
        Me.Controls.Add(Me.bpnlDetailEdit)
        Me.Name = "FBaseEditWithList"
        Me.Text = "FrmBaseEditWithList"
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.Controls.SetChildIndex(Me.bpnlDetailEdit, 0)
        Me.Controls.SetChildIndex(Me.grdRecList, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents bpnlDetailEdit As Models.TComBtnpnl01
    Protected WithEvents grdRecList As Models.TComGrdRecList2
End Class
