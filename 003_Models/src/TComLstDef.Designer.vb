<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComLstDef
    Inherits Models.TComCtrlDef

    'Control は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.lstData = New Util.TLstBase()
        Me.SuspendLayout()
        '
        'lstData
        '
        Me.lstData.FormattingEnabled = True
        Me.lstData.ItemHeight = 12
        Me.lstData.Location = New System.Drawing.Point(0, 0)
        Me.lstData.Name = "lstData"
        Me.lstData.Size = New System.Drawing.Size(160, 16)
        Me.lstData.TabIndex = 0
        '
        'TComLstDef
        '
        Me.Controls.Add(Me.lstData)
        Me.Name = "TComLstDef"
        Me.Size = New System.Drawing.Size(168, 19)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lstData As Util.TLstBase
End Class
