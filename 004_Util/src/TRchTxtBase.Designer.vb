<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TRchTxtBase
    Inherits Util.TCtrlBase

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtData = New Util.TRchTxt0Base()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(103, 78)
        Me.txtData.TabIndex = 0
        Me.txtData.Text = ""
        '
        'TBaseRchTxt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtData)
        Me.Name = "TBaseRchTxt"
        Me.Size = New System.Drawing.Size(197, 127)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents txtData As Util.TRchTxt0Base

End Class
