Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmComponent
    Inherits FBaseEditRec

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlName = New TComCtrlDef
        Me.txtPostAttr = New TComTxtSngl
        Me.lblPostAttr = New TComLblDef
        Me.grdInc = New TComGrdDef
        Me.TComLblDef1 = New TComLblDef
        Me.chkStatic = New TComChkDef
        Me.txtPreAttr = New TComTxtSngl
        Me.lblPreAttr = New TComLblDef
        Me.txtComment = New TComTxtSngl
        Me.lblComment = New TComLblDef
        Me.grdVar = New TComGrdDef
        Me.txtNameSpace = New TComTxtSngl
        Me.lblNameSpace = New TComLblDef
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(555, 0)
        '
        'pnlName
        '
        Me.pnlName.Location = New System.Drawing.Point(6, 6)
        Me.pnlName.Name = "pnlName"
        Me.pnlName.Size = New System.Drawing.Size(604, 96)
        Me.pnlName.TabIndex = 109
        Me.pnlName.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlName.Val = ""
        '
        'txtPostAttr
        '
        Me.txtPostAttr.BackColor = System.Drawing.SystemColors.Control
        Me.txtPostAttr.Location = New System.Drawing.Point(80, 54)
        Me.txtPostAttr.Name = "txtPostAttr"
        Me.txtPostAttr.Size = New System.Drawing.Size(188, 22)
        Me.txtPostAttr.TabIndex = 134
        Me.txtPostAttr.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPostAttr.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtPostAttr.Val = ""
        '
        'lblPostAttr
        '
        Me.lblPostAttr.FontBold = False
        Me.lblPostAttr.Location = New System.Drawing.Point(8, 56)
        Me.lblPostAttr.Name = "lblPostAttr"
        Me.lblPostAttr.Size = New System.Drawing.Size(64, 18)
        Me.lblPostAttr.TabIndex = 135
        Me.lblPostAttr.TabStop = False
        Me.lblPostAttr.Text = "Post Attrib."
        Me.lblPostAttr.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPostAttr.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPostAttr.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPostAttr.Val = "Post Attrib."
        '
        'grdInc
        '
        Me.grdInc.ClmCnt = 0
        Me.grdInc.ClmHeaderSelect = False
        Me.grdInc.ClmHeaderVisible = True
        Me.grdInc.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdInc.GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdInc.Location = New System.Drawing.Point(328, 8)
        Me.grdInc.MultiSelect = False
        Me.grdInc.Name = "grdInc"
        Me.grdInc.RowCnt = 0
        Me.grdInc.RowHeaderSelect = False
        Me.grdInc.SelectedStr = ""
        Me.grdInc.SelectedVal = Nothing
        Me.grdInc.Size = New System.Drawing.Size(280, 68)
        Me.grdInc.TabIndex = 133
        Me.grdInc.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdInc.Val = ""
        '
        'TComLblDef1
        '
        Me.TComLblDef1.FontBold = False
        Me.TComLblDef1.Location = New System.Drawing.Point(274, 8)
        Me.TComLblDef1.Name = "TComLblDef1"
        Me.TComLblDef1.Size = New System.Drawing.Size(56, 18)
        Me.TComLblDef1.TabIndex = 132
        Me.TComLblDef1.TabStop = False
        Me.TComLblDef1.Text = "Include"
        Me.TComLblDef1.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.TComLblDef1.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.TComLblDef1.TextBackColor = System.Drawing.SystemColors.Control
        Me.TComLblDef1.Val = "Include"
        '
        'chkStatic
        '
        Me.chkStatic.Checked = False
        Me.chkStatic.Location = New System.Drawing.Point(276, 56)
        Me.chkStatic.Name = "chkStatic"
        Me.chkStatic.Size = New System.Drawing.Size(54, 18)
        Me.chkStatic.TabIndex = 128
        Me.chkStatic.Text = "static"
        Me.chkStatic.TextBackColor = System.Drawing.SystemColors.Control
        Me.chkStatic.Val = "0"
        Me.chkStatic.Visible = False
        '
        'txtPreAttr
        '
        Me.txtPreAttr.BackColor = System.Drawing.SystemColors.Control
        Me.txtPreAttr.Location = New System.Drawing.Point(80, 30)
        Me.txtPreAttr.Name = "txtPreAttr"
        Me.txtPreAttr.Size = New System.Drawing.Size(188, 22)
        Me.txtPreAttr.TabIndex = 127
        Me.txtPreAttr.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtPreAttr.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtPreAttr.Val = ""
        '
        'lblPreAttr
        '
        Me.lblPreAttr.FontBold = False
        Me.lblPreAttr.Location = New System.Drawing.Point(8, 32)
        Me.lblPreAttr.Name = "lblPreAttr"
        Me.lblPreAttr.Size = New System.Drawing.Size(58, 18)
        Me.lblPreAttr.TabIndex = 131
        Me.lblPreAttr.TabStop = False
        Me.lblPreAttr.Text = "Pre Attrib."
        Me.lblPreAttr.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblPreAttr.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblPreAttr.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPreAttr.Val = "Pre Attrib."
        '
        'txtComment
        '
        Me.txtComment.BackColor = System.Drawing.SystemColors.Control
        Me.txtComment.Location = New System.Drawing.Point(80, 6)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(188, 22)
        Me.txtComment.TabIndex = 126
        Me.txtComment.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtComment.TextKind = TComTxtSngl.ETextKind.ANY_J
        Me.txtComment.Val = ""
        '
        'lblComment
        '
        Me.lblComment.FontBold = False
        Me.lblComment.Location = New System.Drawing.Point(8, 8)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(58, 18)
        Me.lblComment.TabIndex = 130
        Me.lblComment.TabStop = False
        Me.lblComment.Text = "Comment"
        Me.lblComment.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblComment.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblComment.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Val = "Comment"
        '
        'grdVar
        '
        Me.grdVar.ClmCnt = 0
        Me.grdVar.ClmHeaderSelect = False
        Me.grdVar.ClmHeaderVisible = True
        Me.grdVar.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.grdVar.GridEditMode = TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdVar.Location = New System.Drawing.Point(6, 102)
        Me.grdVar.MultiSelect = True
        Me.grdVar.Name = "grdVar"
        Me.grdVar.RowCnt = 0
        Me.grdVar.RowHeaderSelect = False
        Me.grdVar.SelectedStr = ""
        Me.grdVar.SelectedVal = Nothing
        Me.grdVar.Size = New System.Drawing.Size(604, 220)
        Me.grdVar.TabIndex = 136
        Me.grdVar.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdVar.Val = ""
        '
        'txtNameSpace
        '
        Me.txtNameSpace.BackColor = System.Drawing.SystemColors.Control
        Me.txtNameSpace.Location = New System.Drawing.Point(98, 78)
        Me.txtNameSpace.Name = "txtNameSpace"
        Me.txtNameSpace.Size = New System.Drawing.Size(508, 22)
        Me.txtNameSpace.TabIndex = 137
        Me.txtNameSpace.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtNameSpace.TextKind = TComTxtSngl.ETextKind.ANY_E
        Me.txtNameSpace.Val = ""
        '
        'lblNameSpace
        '
        Me.lblNameSpace.FontBold = False
        Me.lblNameSpace.Location = New System.Drawing.Point(8, 80)
        Me.lblNameSpace.Name = "lblNameSpace"
        Me.lblNameSpace.Size = New System.Drawing.Size(88, 18)
        Me.lblNameSpace.TabIndex = 138
        Me.lblNameSpace.TabStop = False
        Me.lblNameSpace.Text = "NameSpace"
        Me.lblNameSpace.TextAlign = TComLblDef.ETextAlign.LEFT
        Me.lblNameSpace.TextAlignV = TComLblDef.ETextAlignV.TOP
        Me.lblNameSpace.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblNameSpace.Val = "NameSpace"
        '
        'FrmElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(617, 329)
        Me.Controls.Add(Me.txtNameSpace)
        Me.Controls.Add(Me.lblNameSpace)
        Me.Controls.Add(Me.grdVar)
        Me.Controls.Add(Me.txtPostAttr)
        Me.Controls.Add(Me.lblPostAttr)
        Me.Controls.Add(Me.grdInc)
        Me.Controls.Add(Me.TComLblDef1)
        Me.Controls.Add(Me.chkStatic)
        Me.Controls.Add(Me.txtPreAttr)
        Me.Controls.Add(Me.lblPreAttr)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.pnlName)
        Me.Name = "FrmElement"
        Me.Text = "FrmElement"
        Me.Controls.SetChildIndex(Me.pnlName, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.txtComment, 0)
        Me.Controls.SetChildIndex(Me.lblPreAttr, 0)
        Me.Controls.SetChildIndex(Me.txtPreAttr, 0)
        Me.Controls.SetChildIndex(Me.chkStatic, 0)
        Me.Controls.SetChildIndex(Me.TComLblDef1, 0)
        Me.Controls.SetChildIndex(Me.grdInc, 0)
        Me.Controls.SetChildIndex(Me.lblPostAttr, 0)
        Me.Controls.SetChildIndex(Me.txtPostAttr, 0)
        Me.Controls.SetChildIndex(Me.grdVar, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.Controls.SetChildIndex(Me.lblNameSpace, 0)
        Me.Controls.SetChildIndex(Me.txtNameSpace, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlName As TComCtrlDef
    Private WithEvents txtPostAttr As TComTxtSngl
    Private WithEvents lblPostAttr As TComLblDef
    Private WithEvents grdInc As TComGrdDef
    Private WithEvents TComLblDef1 As TComLblDef
    Friend WithEvents chkStatic As TComChkDef
    Private WithEvents txtPreAttr As TComTxtSngl
    Private WithEvents lblPreAttr As TComLblDef
    Private WithEvents txtComment As TComTxtSngl
    Private WithEvents lblComment As TComLblDef
    Friend WithEvents grdVar As TComGrdDef
    Private WithEvents txtNameSpace As TComTxtSngl
    Private WithEvents lblNameSpace As TComLblDef
End Class
