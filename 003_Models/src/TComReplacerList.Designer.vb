<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComReplacerList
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdList = New Models.TComGrdDef()
        Me.SuspendLayout()
        '
        'grdList
        '
        Me.grdList.ClmCnt = 0
        Me.grdList.ClmHeaderSelect = False
        Me.grdList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdList.Location = New System.Drawing.Point(0, 0)
        Me.grdList.Name = "grdList"
        Me.grdList.RowCnt = 0
        Me.grdList.Size = New System.Drawing.Size(206, 88)
        Me.grdList.TabIndex = 0
        Me.grdList.Val = ""
        '
        'TComGrdMacroList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdList)
        Me.Name = "TComGrdMacroList"
        Me.Size = New System.Drawing.Size(237, 111)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents grdList As Models.TComGrdDef
End Class
