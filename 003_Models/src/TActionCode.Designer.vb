Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionCode
    Inherits TActionBase

    'Windows フォーム デザイナーのために必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーのために必要です。  
    'Windows フォーム デザイナーを使用して変更できます。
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCode = New Models.TComMdlCodeEdit
        Me.SuspendLayout()
        '
        'txtCode
        '
        Me.txtCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCode.DscnView = False
        Me.txtCode.Location = New System.Drawing.Point(0, 0)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.NoDefMenu = True
        Me.txtCode.NoRightClick = False
        Me.txtCode.Size = New System.Drawing.Size(150, 150)
        Me.txtCode.TabIndex = 0
        Me.txtCode.TextBackColor = System.Drawing.SystemColors.Control
        Me.txtCode.TextKind = Models.TComTxtMlt.ETextKind.CODE_L
        Me.txtCode.Val = ""
        '
        'TLogicExpCodeElm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtCode)
        Me.Name = "TLogicExpCodeElm"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents txtCode As Models.TComMdlCodeEdit
End Class
