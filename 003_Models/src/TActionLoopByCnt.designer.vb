<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionLoopByCnt
  Inherits TActionBase

  'UserControl は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.pnlLogicExp = New Models.TLogicElementFrame()
    Me.txtCnt = New Models.TComTxtSngl()
    Me.lblCnt = New Models.TComLblDef()
    Me.txtVar = New Models.TComTxtSngl()
    Me.lblVar = New Models.TComLblDef()
    Me.SuspendLayout()
    '
    'pnlLogicExp
    '
    Me.pnlLogicExp.Editable = True
    Me.pnlLogicExp.IsRootExp = False
    Me.pnlLogicExp.Location = New System.Drawing.Point(2, 22)
    Me.pnlLogicExp.Name = "pnlLogicExp"
    Me.pnlLogicExp.Size = New System.Drawing.Size(306, 136)
    Me.pnlLogicExp.TabIndex = 4
    Me.pnlLogicExp.TextBackColor = System.Drawing.SystemColors.Control
    Me.pnlLogicExp.Val = ""
    '
    'txtCnt
    '
    Me.txtCnt.BackColor = System.Drawing.Color.Transparent
    Me.txtCnt.Location = New System.Drawing.Point(184, 0)
    Me.txtCnt.Name = "txtCnt"
    Me.txtCnt.Size = New System.Drawing.Size(48, 20)
    Me.txtCnt.TabIndex = 1
    Me.txtCnt.TextBackColor = System.Drawing.SystemColors.Window
    Me.txtCnt.TextKind = Models.TComTxtSngl.ETextKind.CODE_NM
    Me.txtCnt.Val = ""
    '
    'lblCnt
    '
    Me.lblCnt.FontBold = False
    Me.lblCnt.Location = New System.Drawing.Point(120, 2)
    Me.lblCnt.Name = "lblCnt"
    Me.lblCnt.Size = New System.Drawing.Size(60, 18)
    Me.lblCnt.TabIndex = 0
    Me.lblCnt.TabStop = False
    Me.lblCnt.Text = "Count"
    Me.lblCnt.TextAlign = Models.TComLblDef.ETextAlign.LEFT
    Me.lblCnt.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
    Me.lblCnt.TextBackColor = System.Drawing.SystemColors.Control
    Me.lblCnt.Val = "Count"
    '
    'txtVar
    '
    Me.txtVar.BackColor = System.Drawing.Color.Transparent
    Me.txtVar.Location = New System.Drawing.Point(66, 0)
    Me.txtVar.Name = "txtVar"
    Me.txtVar.Size = New System.Drawing.Size(50, 20)
    Me.txtVar.TabIndex = 3
    Me.txtVar.TextBackColor = System.Drawing.SystemColors.Window
    Me.txtVar.TextKind = Models.TComTxtSngl.ETextKind.CODE_NM
    Me.txtVar.Val = ""
    '
    'lblVar
    '
    Me.lblVar.FontBold = False
    Me.lblVar.Location = New System.Drawing.Point(2, 2)
    Me.lblVar.Name = "lblVar"
    Me.lblVar.Size = New System.Drawing.Size(60, 18)
    Me.lblVar.TabIndex = 2
    Me.lblVar.TabStop = False
    Me.lblVar.Text = "Variable"
    Me.lblVar.TextAlign = Models.TComLblDef.ETextAlign.LEFT
    Me.lblVar.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
    Me.lblVar.TextBackColor = System.Drawing.SystemColors.Control
    Me.lblVar.Val = "Variable"
    '
    'TActionLoopByCnt
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.txtVar)
    Me.Controls.Add(Me.lblVar)
    Me.Controls.Add(Me.txtCnt)
    Me.Controls.Add(Me.lblCnt)
    Me.Controls.Add(Me.pnlLogicExp)
    Me.Name = "TActionLoopByCnt"
    Me.Size = New System.Drawing.Size(314, 164)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pnlLogicExp As Models.TLogicElementFrame

#Region "Private Control"

  '----Private Control----

#Region "Val Control"

  ' Count
  Private WithEvents txtCnt As Models.TComTxtSngl
  Private WithEvents lblCnt As Models.TComLblDef
  ' Variable
  Private WithEvents txtVar As Models.TComTxtSngl
  Private WithEvents lblVar As Models.TComLblDef

#End Region

#End Region

End Class
