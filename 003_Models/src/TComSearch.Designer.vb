<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComSearch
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.btnSearch = New Models.TComBtnM
        Me.SuspendLayout()
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(0, 2)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(274, 19)
        Me.txtKey.TabIndex = 0
        '
        'btnSearch
        '
        Me.btnSearch.BtnKind = Models.TComBtnM.EBtnKind.BTN_SEARCH
        Me.btnSearch.Location = New System.Drawing.Point(276, 0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(60, 24)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Search"
        '
        'TComSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtKey)
        Me.Name = "TComSearch"
        Me.Size = New System.Drawing.Size(336, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtKey As System.Windows.Forms.TextBox
    Private WithEvents btnSearch As Models.TComBtnM

End Class
