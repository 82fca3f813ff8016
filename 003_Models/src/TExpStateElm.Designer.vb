<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TExpStateElm
    Inherits TActionBase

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
        Me.lblDscn = New Models.TComLblDef()
        Me.lblID = New Models.TComLblDef()
        Me.txtNm = New Models.TComTxtSngl()
        Me.txtDscn = New Models.TComTxtSngl()
        Me.pnlCodeEditor = New Models.TLogicElementFrame()
        Me.SuspendLayout()
        '
        'lblDscn
        '
        Me.lblDscn.Location = New System.Drawing.Point(0, 22)
        Me.lblDscn.Name = "lblDscn"
        Me.lblDscn.Size = New System.Drawing.Size(40, 18)
        Me.lblDscn.TabIndex = 2
        Me.lblDscn.TabStop = False
        Me.lblDscn.Text = "Name"
        Me.lblDscn.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblDscn.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblDscn.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblDscn.Val = "Name"
        '
        'lblID
        '
        Me.lblID.Location = New System.Drawing.Point(0, 2)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(40, 18)
        Me.lblID.TabIndex = 0
        Me.lblID.TabStop = False
        Me.lblID.Text = "ID"
        Me.lblID.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblID.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblID.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblID.Val = "ID"
        '
        'txtNm
        '
        Me.txtNm.BackColor = System.Drawing.Color.Transparent
        Me.txtNm.Location = New System.Drawing.Point(42, 0)
        Me.txtNm.Name = "txtNm"
        Me.txtNm.Size = New System.Drawing.Size(155, 20)
        Me.txtNm.TabIndex = 1
        Me.txtNm.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtNm.TextKind = Models.TComTxtSngl.ETextKind.NM_L
        Me.txtNm.Val = ""
        '
        'txtDscn
        '
        Me.txtDscn.BackColor = System.Drawing.Color.Transparent
        Me.txtDscn.Location = New System.Drawing.Point(42, 20)
        Me.txtDscn.Name = "txtDscn"
        Me.txtDscn.Size = New System.Drawing.Size(194, 20)
        Me.txtDscn.TabIndex = 3
        Me.txtDscn.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtDscn.TextKind = Models.TComTxtSngl.ETextKind.NOTE
        Me.txtDscn.Val = ""
        '
        'pnlCodeEditor
        '
        Me.pnlCodeEditor.Editable = True
        Me.pnlCodeEditor.Location = New System.Drawing.Point(0, 42)
        Me.pnlCodeEditor.Name = "pnlCodeEditor"
        Me.pnlCodeEditor.Size = New System.Drawing.Size(266, 96)
        Me.pnlCodeEditor.TabIndex = 4
        Me.pnlCodeEditor.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlCodeEditor.Val = ""
        '
        'TLogicExpStdState
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCodeEditor)
        Me.Controls.Add(Me.lblDscn)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.txtNm)
        Me.Controls.Add(Me.txtDscn)
        Me.Name = "TLogicExpStdState"
        Me.Size = New System.Drawing.Size(278, 150)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblDscn As Models.TComLblDef
    Private WithEvents lblID As Models.TComLblDef
    Private WithEvents txtNm As Models.TComTxtSngl
    Private WithEvents txtDscn As Models.TComTxtSngl
    Friend WithEvents pnlCodeEditor As TLogicElementFrame

End Class
