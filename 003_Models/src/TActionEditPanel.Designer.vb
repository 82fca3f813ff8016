<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionEditPanel
    Inherits Models.TComCtrlDef

    'UserControl은 구성 요소 목록을 정리하는 Dispose를 재정의합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMark = New Models.TComLblDef()
        Me.btnClose = New Models.TComBtnSS()
        Me.btnSize = New Models.TComBtnSS()
        Me.lblTitle = New Models.TComLblDef()
        Me.pnlIdNmEdit = New Models.TPnlComIdNm()
        Me.SuspendLayout()
        '
        'lblMark
        '
        Me.lblMark.AutoSize = True
        Me.lblMark.Location = New System.Drawing.Point(2, 2)
        Me.lblMark.Name = "lblMark"
        Me.lblMark.Size = New System.Drawing.Size(30, 18)
        Me.lblMark.TabIndex = 0
        Me.lblMark.TabStop = False
        Me.lblMark.Text = "Mark"
        Me.lblMark.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblMark.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblMark.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblMark.Val = "Mark"
        '
        'btnClose
        '
        Me.btnClose.BtnKind = Models.TComBtnS.EBtnKind.BTN_CLOSE
        Me.btnClose.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_SS
        Me.btnClose.Location = New System.Drawing.Point(260, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(28, 20)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "X"
        Me.btnClose.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Val = "X"
        '
        'btnSize
        '
        Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MAX
        Me.btnSize.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_SS
        Me.btnSize.Location = New System.Drawing.Point(232, 0)
        Me.btnSize.Name = "btnSize"
        Me.btnSize.Size = New System.Drawing.Size(28, 20)
        Me.btnSize.TabIndex = 2
        Me.btnSize.Text = "="
        Me.btnSize.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnSize.Val = "="
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Location = New System.Drawing.Point(96, 2)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(28, 18)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblTitle.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblTitle.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Val = "Title"
        '
        'pnlIdNmEdit
        '
        Me.pnlIdNmEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlIdNmEdit.Location = New System.Drawing.Point(76, 46)
        Me.pnlIdNmEdit.Name = "pnlIdNmEdit"
        Me.pnlIdNmEdit.Size = New System.Drawing.Size(224, 44)
        Me.pnlIdNmEdit.TabIndex = 4
        Me.pnlIdNmEdit.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlIdNmEdit.Val = ""
        Me.pnlIdNmEdit.Visible = False
        '
        'TLogicExpEditPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.pnlIdNmEdit)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSize)
        Me.Controls.Add(Me.lblMark)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "TLogicExpEditPanel"
        Me.Size = New System.Drawing.Size(304, 147)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblMark As Models.TComLblDef
    Private WithEvents btnClose As Models.TComBtnSS
    Private WithEvents btnSize As Models.TComBtnSS
    Friend WithEvents lblTitle As Models.TComLblDef
    Private WithEvents pnlIdNmEdit As Models.TPnlComIdNm

End Class
