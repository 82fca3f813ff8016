<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseListSearch
    Inherits FBaseList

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
        Me.bpnlBtnPanel = New Models.TComBtnpnl03()
        Me.SuspendLayout()
        '
        'grdRecList
        '
        Me.grdRecList.Size = New System.Drawing.Size(703, 255)
        '
        'pnlSearch
        '
        Me.pnlSearch.Size = New System.Drawing.Size(331, 24)
        '
        'bpnlBtnPanel
        '
        Me.bpnlBtnPanel.Location = New System.Drawing.Point(654, 6)
        Me.bpnlBtnPanel.Name = "bpnlBtnPanel"
        Me.bpnlBtnPanel.Size = New System.Drawing.Size(60, 24)
        Me.bpnlBtnPanel.TabIndex = 6
        Me.bpnlBtnPanel.Val = ""
        '
        'FBaseListSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(723, 304)
        Me.Controls.Add(Me.bpnlBtnPanel)
        Me.Name = "FBaseListSearch"
        Me.Text = "FBaseListSearch"
        Me.Controls.SetChildIndex(Me.grdRecList, 0)
        Me.Controls.SetChildIndex(Me.pnlSearch, 0)
        Me.Controls.SetChildIndex(Me.bpnlBtnPanel, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents bpnlBtnPanel As TComBtnpnl03
End Class
