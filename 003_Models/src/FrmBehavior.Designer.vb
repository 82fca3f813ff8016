<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBehavior
    Inherits Models.FBaseEditRec

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose( disposing as Boolean )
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
        Me.pnlName = New TComCtrlDef
        Me.pnlConts = New TComCtrlDef
        Me.txtComment = New TComTxtSngl
        Me.lblComment = New TComLblDef
        Me.lblArg = New TComLblDef
        Me.txtArg = New TComTxtMlt
        Me.txtPreAttr = New TComTxtSngl
        Me.lblPreAttr = New TComLblDef
        Me.chkStatic = New TComChkDef
        Me.txtPostAttr = New TComTxtSngl
        Me.lblPostAttr = New TComLblDef
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(538, 0)
        '
        'pnlName
        '
        Me.pnlName.Location = New System.Drawing.Point(6, 6)
        Me.pnlName.Name = "pnlName"
        Me.pnlName.Size = New System.Drawing.Size(588, 74)
        Me.pnlName.TabIndex = 108
        Me.pnlName.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlName.Val = ""
        '
        'pnlConts
        '
        Me.pnlConts.Location = New System.Drawing.Point(6, 84)
        Me.pnlConts.Name = "pnlConts"
        Me.pnlConts.Size = New System.Drawing.Size(588, 308)
        Me.pnlConts.TabIndex = 109
        Me.pnlConts.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlConts.Val = ""
        '
        'txtComment
        '
        Me.txtComment.BackColor = System.Drawing.SystemColors.Control
        Me.txtComment.Location = New System.Drawing.Point(72, 10)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(172, 22)
        Me.txtComment.TabIndex = 2
        Me.txtComment.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtComment.TextKind = TComTxtSngl.ETextKind.ANY_J
        Me.txtComment.Val = ""
        '
        'lblComment
        '
        Me.lblComment.FontBold = False
        Me.lblComment.Location = New System.Drawing.Point(10, 12)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(58, 18)
        Me.lblComment.TabIndex = 114
        Me.lblComment.TabStop = False
        Me.lblComment.Text = "Comment"
        Me.lblComment.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblComment.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblComment.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Val = "Comment"
        '
        'lblArg
        '
        Me.lblArg.FontBold = False
        Me.lblArg.Location = New System.Drawing.Point(256, 10)
        Me.lblArg.Name = "lblArg"
        Me.lblArg.Size = New System.Drawing.Size(36, 18)
        Me.lblArg.TabIndex = 116
        Me.lblArg.TabStop = False
        Me.lblArg.Text = "Arg"
        Me.lblArg.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblArg.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblArg.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblArg.Val = "Arg"
        '
        'txtArg
        '
        Me.txtArg.EnterToLeave = False
        Me.txtArg.Location = New System.Drawing.Point(296, 8)
        Me.txtArg.Name = "txtArg"
        Me.txtArg.NoDefMenu = False
        Me.txtArg.Size = New System.Drawing.Size(170, 70)
        Me.txtArg.TabAccept = True
        Me.txtArg.TabIndex = 4
        Me.txtArg.TextBackColor = System.Drawing.SystemColors.Control
        Me.txtArg.TextKind = TComTxtMlt.ETextKind.CODE_S
        Me.txtArg.Val = ""
        '
        'txtPreAttr
        '
        Me.txtPreAttr.BackColor = System.Drawing.SystemColors.Control
        Me.txtPreAttr.Location = New System.Drawing.Point(72, 34)
        Me.txtPreAttr.Name = "txtPreAttr"
        Me.txtPreAttr.Size = New System.Drawing.Size(172, 22)
        Me.txtPreAttr.TabIndex = 3
        Me.txtPreAttr.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPreAttr.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtPreAttr.Val = ""
        '
        'lblPreAttr
        '
        Me.lblPreAttr.FontBold = False
        Me.lblPreAttr.Location = New System.Drawing.Point(10, 36)
        Me.lblPreAttr.Name = "lblPreAttr"
        Me.lblPreAttr.Size = New System.Drawing.Size(58, 18)
        Me.lblPreAttr.TabIndex = 118
        Me.lblPreAttr.TabStop = False
        Me.lblPreAttr.Text = "Pre Attrib."
        Me.lblPreAttr.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPreAttr.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPreAttr.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPreAttr.Val = "Pre Attrib."
        '
        'chkStatic
        '
        Me.chkStatic.Checked = False
        Me.chkStatic.Location = New System.Drawing.Point(476, 54)
        Me.chkStatic.Name = "chkStatic"
        Me.chkStatic.Size = New System.Drawing.Size(86, 18)
        Me.chkStatic.TabIndex = 5
        Me.chkStatic.Text = "static"
        Me.chkStatic.TextBackColor = System.Drawing.SystemColors.Control
        Me.chkStatic.Val = "0"
        Me.chkStatic.Visible = False
        '
        'txtPostAttr
        '
        Me.txtPostAttr.BackColor = System.Drawing.SystemColors.Control
        Me.txtPostAttr.Location = New System.Drawing.Point(72, 58)
        Me.txtPostAttr.Name = "txtPostAttr"
        Me.txtPostAttr.Size = New System.Drawing.Size(172, 22)
        Me.txtPostAttr.TabIndex = 123
        Me.txtPostAttr.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPostAttr.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtPostAttr.Val = ""
        '
        'lblPostAttr
        '
        Me.lblPostAttr.FontBold = False
        Me.lblPostAttr.Location = New System.Drawing.Point(10, 60)
        Me.lblPostAttr.Name = "lblPostAttr"
        Me.lblPostAttr.Size = New System.Drawing.Size(64, 18)
        Me.lblPostAttr.TabIndex = 124
        Me.lblPostAttr.TabStop = False
        Me.lblPostAttr.Text = "Post Attrib."
        Me.lblPostAttr.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPostAttr.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPostAttr.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPostAttr.Val = "Post Attrib."
        '
        'FrmBehavior
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 397)
        Me.Controls.Add(Me.txtPostAttr)
        Me.Controls.Add(Me.lblPostAttr)
        Me.Controls.Add(Me.chkStatic)
        Me.Controls.Add(Me.txtPreAttr)
        Me.Controls.Add(Me.lblPreAttr)
        Me.Controls.Add(Me.txtArg)
        Me.Controls.Add(Me.lblArg)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.pnlConts)
        Me.Controls.Add(Me.pnlName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "FrmBehavior"
        Me.Text = "FrmBehavior"
        Me.Controls.SetChildIndex(Me.pnlName, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.Controls.SetChildIndex(Me.pnlConts, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.txtComment, 0)
        Me.Controls.SetChildIndex(Me.lblArg, 0)
        Me.Controls.SetChildIndex(Me.txtArg, 0)
        Me.Controls.SetChildIndex(Me.lblPreAttr, 0)
        Me.Controls.SetChildIndex(Me.txtPreAttr, 0)
        Me.Controls.SetChildIndex(Me.chkStatic, 0)
        Me.Controls.SetChildIndex(Me.lblPostAttr, 0)
        Me.Controls.SetChildIndex(Me.txtPostAttr, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlName As Models.TComCtrlDef
    Friend WithEvents pnlConts As Models.TComCtrlDef
    Private WithEvents txtComment as Models.TComTxtSngl
    Private WithEvents lblComment as Models.TComLblDef
    Private WithEvents lblArg as Models.TComLblDef
    Friend WithEvents txtArg as Models.TComTxtMlt
    Private WithEvents txtPreAttr as Models.TComTxtSngl
    Private WithEvents lblPreAttr as Models.TComLblDef
    Friend WithEvents chkStatic As Models.TComChkDef
    Private WithEvents txtPostAttr as Models.TComTxtSngl
    Private WithEvents lblPostAttr as Models.TComLblDef
End Class
