<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionLoop
    Inherits Models.TActionCondProc

    'Control は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.spltBase = New System.Windows.Forms.SplitContainer
        Me.spltBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltBase
        '
        Me.spltBase.Location = New System.Drawing.Point(5, 5)
        Me.spltBase.Name = "spltBase"
        Me.spltBase.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.spltBase.Size = New System.Drawing.Size(133, 135)
        Me.spltBase.SplitterDistance = 31
        Me.spltBase.TabIndex = 0
        '
        'TLogicExpGeneralElmLoop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltBase)
        Me.Name = "TLogicExpGeneralElmLoop"
        Me.spltBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents spltBase As System.Windows.Forms.SplitContainer

End Class
