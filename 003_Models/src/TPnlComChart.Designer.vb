<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TPnlComChart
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlBoxView = New BoxView.TField()
        Me.SuspendLayout()
        '
        'pnlBoxView
        '
        Me.pnlBoxView.AllowDrop = True
        Me.pnlBoxView.AutoScroll = True
        Me.pnlBoxView.BackColor = System.Drawing.Color.Transparent
        Me.pnlBoxView.BaseArwFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.pnlBoxView.BaseBlkFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.pnlBoxView.BaseFont = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.pnlBoxView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pnlBoxView.CanGrouping = True
        Me.pnlBoxView.EditMode = BoxView.TField.EEditMode.Fix
        Me.pnlBoxView.FontColor = System.Drawing.Color.Gray
        Me.pnlBoxView.HighlightText = ""
        Me.pnlBoxView.ItemResizeMode = BoxView.TField.EItemResizeMode.ANY
        Me.pnlBoxView.Location = New System.Drawing.Point(0, 0)
        Me.pnlBoxView.Name = "pnlBoxView"
        Me.pnlBoxView.OverlapChkMode = BoxView.TField.EOverlapChkMode.LINK_AND_CONTAIN
        Me.pnlBoxView.Resizable = True
        Me.pnlBoxView.Size = New System.Drawing.Size(144, 120)
        Me.pnlBoxView.TabIndex = 61
        Me.pnlBoxView.Txt = ""
        '
        'TPnlComChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBoxView)
        Me.Name = "TPnlComChart"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents pnlBoxView As BoxView.TField
End Class
