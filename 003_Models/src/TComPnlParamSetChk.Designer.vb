<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlParamSetChk
    Inherits TComPnlParamSetBase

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

    ' メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    ' Windows フォーム デザイナーを使用して変更できます。  
    ' コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkVal = New Models.TComChkDef
        Me.SuspendLayout()
        '
        'chkVal
        '
        Me.chkVal.Checked = False
        Me.chkVal.Location = New System.Drawing.Point(110, 2)
        Me.chkVal.Name = "chkVal"
        Me.chkVal.Size = New System.Drawing.Size(96, 14)
        Me.chkVal.TabIndex = 9
        Me.chkVal.Val = "False"
        '
        'TPfPnlConfParamChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.chkVal)
        Me.Name = "TPfPnlConfParamChk"
        Me.Controls.SetChildIndex(Me.chkVal, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkVal As Models.TComChkDef

End Class
