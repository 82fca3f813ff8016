<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TPnlComIo : Inherits TComCtrlDef

    'Control は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctnSplitMain = New System.Windows.Forms.SplitContainer()
        Me.ctnSplitI = New System.Windows.Forms.SplitContainer()
        Me.lblTitle = New TComLblDef()
        Me.lblIn = New TComLblDef()
        Me.grdIn = New TComGrdDtList()
        Me.ctnSplitO = New System.Windows.Forms.SplitContainer()
        Me.lblOut = New TComLblDef()
        Me.grdOut = New TComGrdDtList()
        Me.ctnSplitMain.Panel1.SuspendLayout()
        Me.ctnSplitMain.Panel2.SuspendLayout()
        Me.ctnSplitMain.SuspendLayout()
        Me.ctnSplitI.Panel1.SuspendLayout()
        Me.ctnSplitI.Panel2.SuspendLayout()
        Me.ctnSplitI.SuspendLayout()
        Me.ctnSplitO.Panel1.SuspendLayout()
        Me.ctnSplitO.Panel2.SuspendLayout()
        Me.ctnSplitO.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctnSplitMain
        '
        Me.ctnSplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctnSplitMain.Location = New System.Drawing.Point(0, 0)
        Me.ctnSplitMain.Name = "ctnSplitMain"
        Me.ctnSplitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ctnSplitMain.Panel1
        '
        Me.ctnSplitMain.Panel1.Controls.Add(Me.ctnSplitI)
        '
        'ctnSplitMain.Panel2
        '
        Me.ctnSplitMain.Panel2.Controls.Add(Me.ctnSplitO)
        Me.ctnSplitMain.Size = New System.Drawing.Size(279, 307)
        Me.ctnSplitMain.SplitterDistance = 151
        Me.ctnSplitMain.TabIndex = 0
        '
        'ctnSplitI
        '
        Me.ctnSplitI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctnSplitI.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.ctnSplitI.Location = New System.Drawing.Point(0, 0)
        Me.ctnSplitI.Name = "ctnSplitI"
        Me.ctnSplitI.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ctnSplitI.Panel1
        '
        Me.ctnSplitI.Panel1.Controls.Add(Me.lblTitle)
        Me.ctnSplitI.Panel1.Controls.Add(Me.lblIn)
        Me.ctnSplitI.Panel1MinSize = 20
        '
        'ctnSplitI.Panel2
        '
        Me.ctnSplitI.Panel2.Controls.Add(Me.grdIn)
        Me.ctnSplitI.Size = New System.Drawing.Size(279, 151)
        Me.ctnSplitI.SplitterDistance = 20
        Me.ctnSplitI.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(72, 2)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(92, 16)
        Me.lblTitle.TabIndex = 28
        Me.lblTitle.Text = "Available data"
        Me.lblTitle.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Val = "Available data"
        '
        'lblIn
        '
        Me.lblIn.Location = New System.Drawing.Point(2, 2)
        Me.lblIn.Name = "lblIn"
        Me.lblIn.Size = New System.Drawing.Size(30, 16)
        Me.lblIn.TabIndex = 29
        Me.lblIn.Text = "IN"
        Me.lblIn.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblIn.Val = "IN"
        '
        'grdIn
        '
        Me.grdIn.Editable = False
        Me.grdIn.CanDragDrop = True
        Me.grdIn.ClmCnt = 3
        Me.grdIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdIn.GridEditMode = TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdIn.Location = New System.Drawing.Point(0, 0)
        Me.grdIn.Name = "grdIn"
        Me.grdIn.RowCnt = 0
        Me.grdIn.Size = New System.Drawing.Size(279, 127)
        Me.grdIn.TabIndex = 31
        Me.grdIn.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdIn.Val = ""
        '
        'ctnSplitO
        '
        Me.ctnSplitO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctnSplitO.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.ctnSplitO.Location = New System.Drawing.Point(0, 0)
        Me.ctnSplitO.Name = "ctnSplitO"
        Me.ctnSplitO.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ctnSplitO.Panel1
        '
        Me.ctnSplitO.Panel1.Controls.Add(Me.lblOut)
        Me.ctnSplitO.Panel1MinSize = 20
        '
        'ctnSplitO.Panel2
        '
        Me.ctnSplitO.Panel2.Controls.Add(Me.grdOut)
        Me.ctnSplitO.Size = New System.Drawing.Size(279, 152)
        Me.ctnSplitO.SplitterDistance = 20
        Me.ctnSplitO.TabIndex = 0
        '
        'lblOut
        '
        Me.lblOut.Location = New System.Drawing.Point(2, 2)
        Me.lblOut.Name = "lblOut"
        Me.lblOut.Size = New System.Drawing.Size(30, 16)
        Me.lblOut.TabIndex = 29
        Me.lblOut.Text = "OUT"
        Me.lblOut.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblOut.Val = "OUT"
        '
        'grdOut
        '
        Me.grdOut.Editable = False
        Me.grdOut.CanDragDrop = True
        Me.grdOut.ClmCnt = 3
        Me.grdOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdOut.GridEditMode = TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdOut.Location = New System.Drawing.Point(0, 0)
        Me.grdOut.Name = "grdOut"
        Me.grdOut.RowCnt = 0
        Me.grdOut.Size = New System.Drawing.Size(279, 128)
        Me.grdOut.TabIndex = 30
        Me.grdOut.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdOut.Val = ""
        '
        'TPnlComIo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ctnSplitMain)
        Me.Name = "TPnlComIo"
        Me.Size = New System.Drawing.Size(279, 307)
        Me.ctnSplitMain.Panel1.ResumeLayout(False)
        Me.ctnSplitMain.Panel2.ResumeLayout(False)
        Me.ctnSplitMain.ResumeLayout(False)
        Me.ctnSplitI.Panel1.ResumeLayout(False)
        Me.ctnSplitI.Panel2.ResumeLayout(False)
        Me.ctnSplitI.ResumeLayout(False)
        Me.ctnSplitO.Panel1.ResumeLayout(False)
        Me.ctnSplitO.Panel2.ResumeLayout(False)
        Me.ctnSplitO.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ctnSplitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents ctnSplitI As System.Windows.Forms.SplitContainer
    Friend WithEvents ctnSplitO As System.Windows.Forms.SplitContainer
    Private WithEvents lblTitle As TComLblDef
    Private WithEvents lblIn As TComLblDef
    Private WithEvents lblOut As TComLblDef
    Private WithEvents grdIn As TComGrdDtList
    Private WithEvents grdOut As TComGrdDtList
End Class
