<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FComParamReplacerHelp
    Inherits FBaseHelp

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
        Me.SuspendLayout()
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(148, 5)
        Me.txtTitle.Size = New System.Drawing.Size(152, 26)
        Me.txtTitle.Text ="How to create parameter"
        Me.txtTitle.Val ="How to create parameter"
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(4, 31)
        Me.txtData.Size = New System.Drawing.Size(434, 493)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(382, 0)
        '
        'FPfRegParamMacroHelp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(442, 526)
        Me.Name = "FPfRegParamMacroHelp"
        Me.Text ="How to create parameter"
        Me.ResumeLayout(false)

    End Sub
End Class
