<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComRchTxtDef
    Inherits TComCtrlDef

    'Control は元の環境を上書きするため、Dispose をオーバーライドします。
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
        Me.txtData = New Util.TRchTxtBase()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.IsReadonly = False
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.MaxLength = 32767
        Me.txtData.MultiLine = False
        Me.txtData.Name = "txtData"
        Me.txtData.ScrlBarKind = CType(0, Util.TRchTxtBase.EScrlBar)
        Me.txtData.SelectKeep = False
        Me.txtData.Size = New System.Drawing.Size(200, 112)
        Me.txtData.StrKind = CType(8, Util.TRchTxtBase.EStrKind)
        Me.txtData.TabAccept = False
        Me.txtData.TabIndex = 1
        '
        'CtlComRchTxtDef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtData)
        Me.Name = "CtlComRchTxtDef"
        Me.Size = New System.Drawing.Size(220, 132)
        Me.ResumeLayout(False)

    End Sub

    '本体
    Protected WithEvents txtData As Util.TRchTxtBase

End Class
