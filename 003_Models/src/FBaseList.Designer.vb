<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseList
    Inherits FBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.grdRecList = New Models.TComGrdRecList
        Me.pnlSearch = New Models.TComSearch
        Me.SuspendLayout()
        '
        'grdRecList
        '
        Me.grdRecList.ClmCnt = 0
        Me.grdRecList.Location = New System.Drawing.Point(12, 42)
        Me.grdRecList.Name = "grdRecList"
        Me.grdRecList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdRecList.RowCnt = 0
        Me.grdRecList.Size = New System.Drawing.Size(504, 132)
        Me.grdRecList.TabIndex = 6
        '
        'pnlSearch
        '
        Me.pnlSearch.Location = New System.Drawing.Point(234, 6)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(336, 24)
        Me.pnlSearch.TabIndex = 7
        '
        'FBaseList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(588, 193)
        Me.Controls.Add(Me.pnlSearch)
        Me.Controls.Add(Me.grdRecList)
        Me.Name = "FBaseList"
        Me.Text = "FBaseList"
        Me.Controls.SetChildIndex(Me.grdRecList, 0)
        Me.Controls.SetChildIndex(Me.pnlSearch, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents grdRecList As TComGrdRecList
    Protected WithEvents pnlSearch As TComSearch
End Class
