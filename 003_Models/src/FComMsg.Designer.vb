Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FComMsg
    Inherits Models.FBase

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。'
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FComMsg))
        Me.lblTitle = New TComLblDef()
        Me.btnOk = New TComBtnM()
        Me.chkView = New TComChkDef()
        Me.chkKeep = New TComChkDef()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.FontBold = False
        Me.lblTitle.Location = New System.Drawing.Point(18, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(238, 20)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.TabStop = False
        Me.lblTitle.Text = "Output operation done."
        Me.lblTitle.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblTitle.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblTitle.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Val = "Output operation done."
        '
        'btnOk
        '
        Me.btnOk.BtnKind = TComBtnM.EBtnKind.BTN_OK
        Me.btnOk.BtnSize = TComBtnDef.EBtnSize.SIZE_M
        Me.btnOk.Location = New System.Drawing.Point(192, 56)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(66, 22)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Val = "Ok"
        '
        'chkView
        '
        Me.chkView.Checked = False
        Me.chkView.Location = New System.Drawing.Point(18, 42)
        Me.chkView.Name = "chkView"
        Me.chkView.Size = New System.Drawing.Size(164, 16)
        Me.chkView.TabIndex = 3
        Me.chkView.Text = "Display output folder"
        Me.chkView.TextBackColor = System.Drawing.SystemColors.Control
        Me.chkView.Val = "0"
        '
        'chkKeep
        '
        Me.chkKeep.Checked = False
        Me.chkKeep.Location = New System.Drawing.Point(18, 63)
        Me.chkKeep.Name = "chkKeep"
        Me.chkKeep.Size = New System.Drawing.Size(164, 16)
        Me.chkKeep.TabIndex = 4
        Me.chkKeep.Text = "Keep the check state"
        Me.chkKeep.TextBackColor = System.Drawing.SystemColors.Control
        Me.chkKeep.Val = "0"
        '
        'FComMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(271, 86)
        Me.Controls.Add(Me.chkKeep)
        Me.Controls.Add(Me.chkView)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblTitle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FComMsg"
        Me.Text = "FrmComMsg"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents lblTitle As TComLblDef
    Private WithEvents btnOk As TComBtnM
    Private WithEvents chkView As TComChkDef
    Private WithEvents chkKeep As TComChkDef
End Class
