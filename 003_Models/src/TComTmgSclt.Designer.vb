<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComTmgSclt
    Inherits TComCtrlDef

    'Control l de substitution Windows Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPrior = New TComLblDef
        Me.lblIntvl = New TComLblDef
        Me.lblTiming = New TComLblDef
        Me.lblPriority = New TComLblDef2
        Me.lblInterval = New TComLblDef2
        Me.cmbTimingLst = New TComCmbRec
        Me.btnTimingNew = New TComBtnM
        Me.lblOffset = New TComLblDef
        Me.lblFreq = New TComLblDef
        Me.lblDelay = New TComLblDef
        Me.txtOffset = New TComTxtNum
        Me.txtFreq = New TComTxtNum
        Me.pnlDelay = New TComTimeUnit
        Me.lblCalcTitle = New TComLblDef
        Me.lblCalcVal = New TComLblDef2
        Me.SuspendLayout()
        '
        'lblPrior
        '
        Me.lblPrior.Location = New System.Drawing.Point(230, 26)
        Me.lblPrior.Name = "lblPrior"
        Me.lblPrior.Size = New System.Drawing.Size(90, 17)
        Me.lblPrior.TabIndex = 6
        Me.lblPrior.TabStop = False
        Me.lblPrior.Text = "Priority"
        Me.lblPrior.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPrior.Val = "Priority"
        '
        'lblIntvl
        '
        Me.lblIntvl.Location = New System.Drawing.Point(0, 26)
        Me.lblIntvl.Name = "lblIntvl"
        Me.lblIntvl.Size = New System.Drawing.Size(90, 17)
        Me.lblIntvl.TabIndex = 4
        Me.lblIntvl.TabStop = False
        Me.lblIntvl.Text = "Interval"
        Me.lblIntvl.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblIntvl.Val = "Interval"
        '
        'lblTiming
        '
        Me.lblTiming.Location = New System.Drawing.Point(0, 4)
        Me.lblTiming.Name = "lblTiming"
        Me.lblTiming.Size = New System.Drawing.Size(80, 17)
        Me.lblTiming.TabIndex = 1
        Me.lblTiming.TabStop = False
        Me.lblTiming.Text = "Timing"
        Me.lblTiming.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTiming.Val = "Timing"
        '
        'lblPriority
        '
        Me.lblPriority.AutoSize = False
        Me.lblPriority.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPriority.Location = New System.Drawing.Point(330, 26)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(100, 18)
        Me.lblPriority.TabIndex = 7
        Me.lblPriority.TabStop = False
        Me.lblPriority.Text = "   "
        Me.lblPriority.TextAlign = TComLblDef.ETextAlign.RIGHT
        Me.lblPriority.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblPriority.Val = "   "
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = False
        Me.lblInterval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInterval.Location = New System.Drawing.Point(118, 26)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(84, 18)
        Me.lblInterval.TabIndex = 5
        Me.lblInterval.TabStop = False
        Me.lblInterval.Text = "   "
        Me.lblInterval.TextAlign = TComLblDef.ETextAlign.RIGHT
        Me.lblInterval.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblInterval.Val = "   "
        '
        'cmbTimingLst
        '
        Me.cmbTimingLst.HasBlankItem = False
        Me.cmbTimingLst.Location = New System.Drawing.Point(118, 3)
        Me.cmbTimingLst.Name = "cmbTimingLst"
        Me.cmbTimingLst.NoEventByDataSet = False
        Me.cmbTimingLst.SelectedData = Nothing
        Me.cmbTimingLst.SelectedIndex = -1
        Me.cmbTimingLst.SelectedKey = ""
        Me.cmbTimingLst.Size = New System.Drawing.Size(180, 22)
        Me.cmbTimingLst.TabIndex = 2
        Me.cmbTimingLst.TextBackColor = System.Drawing.SystemColors.Control
        Me.cmbTimingLst.Val = Nothing
        '
        'btnTimingNew
        '
        Me.btnTimingNew.BtnKind = TComBtnM.EBtnKind.BTN_EDIT
        Me.btnTimingNew.BtnSize = TComBtnDef.EBtnSize.SIZE_M
        Me.btnTimingNew.Location = New System.Drawing.Point(320, 0)
        Me.btnTimingNew.Name = "btnTimingNew"
        Me.btnTimingNew.Size = New System.Drawing.Size(60, 24)
        Me.btnTimingNew.TabIndex = 3
        Me.btnTimingNew.Text = "Edit"
        Me.btnTimingNew.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnTimingNew.Val = "Edit"
        '
        'lblOffset
        '
        Me.lblOffset.Location = New System.Drawing.Point(0, 92)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(78, 17)
        Me.lblOffset.TabIndex = 14
        Me.lblOffset.TabStop = False
        Me.lblOffset.Text = "Offset"
        Me.lblOffset.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblOffset.Val = "Offset"
        '
        'lblFreq
        '
        Me.lblFreq.Location = New System.Drawing.Point(0, 70)
        Me.lblFreq.Name = "lblFreq"
        Me.lblFreq.Size = New System.Drawing.Size(100, 17)
        Me.lblFreq.TabIndex = 10
        Me.lblFreq.TabStop = False
        Me.lblFreq.Text = "Frequency Dividing"
        Me.lblFreq.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblFreq.Val = "Frequency Dividing"
        '
        'lblDelay
        '
        Me.lblDelay.Location = New System.Drawing.Point(0, 48)
        Me.lblDelay.Name = "lblDelay"
        Me.lblDelay.Size = New System.Drawing.Size(78, 17)
        Me.lblDelay.TabIndex = 8
        Me.lblDelay.TabStop = False
        Me.lblDelay.Text = "Delay"
        Me.lblDelay.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblDelay.Val = "Delay"
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(118, 92)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.NumKind = TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtOffset.Size = New System.Drawing.Size(78, 21)
        Me.txtOffset.TabIndex = 15
        Me.txtOffset.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtOffset.Val = ""
        '
        'txtFreq
        '
        Me.txtFreq.Location = New System.Drawing.Point(118, 70)
        Me.txtFreq.Name = "txtFreq"
        Me.txtFreq.NumKind = TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtFreq.Size = New System.Drawing.Size(78, 21)
        Me.txtFreq.TabIndex = 11
        Me.txtFreq.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtFreq.Val = ""
        '
        'pnlDelay
        '
        Me.pnlDelay.Location = New System.Drawing.Point(118, 48)
        Me.pnlDelay.Name = "pnlDelay"
        Me.pnlDelay.Size = New System.Drawing.Size(176, 21)
        Me.pnlDelay.TabIndex = 9
        Me.pnlDelay.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlDelay.Val = "0"
        '
        'lblCalcTitle
        '
        Me.lblCalcTitle.Location = New System.Drawing.Point(230, 72)
        Me.lblCalcTitle.Name = "lblCalcTitle"
        Me.lblCalcTitle.Size = New System.Drawing.Size(90, 17)
        Me.lblCalcTitle.TabIndex = 12
        Me.lblCalcTitle.TabStop = False
        Me.lblCalcTitle.Text = "Calculated value"
        Me.lblCalcTitle.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblCalcTitle.Val = "Calculated value"
        '
        'lblCalcVal
        '
        Me.lblCalcVal.AutoSize = False
        Me.lblCalcVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCalcVal.Location = New System.Drawing.Point(330, 72)
        Me.lblCalcVal.Name = "lblCalcVal"
        Me.lblCalcVal.Size = New System.Drawing.Size(90, 18)
        Me.lblCalcVal.TabIndex = 13
        Me.lblCalcVal.TabStop = False
        Me.lblCalcVal.Text = "   "
        Me.lblCalcVal.TextAlign = TComLblDef.ETextAlign.RIGHT
        Me.lblCalcVal.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblCalcVal.Val = "   "
        '
        'TComTmgSclt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.lblCalcVal)
        Me.Controls.Add(Me.lblCalcTitle)
        Me.Controls.Add(Me.pnlDelay)
        Me.Controls.Add(Me.lblOffset)
        Me.Controls.Add(Me.lblFreq)
        Me.Controls.Add(Me.lblDelay)
        Me.Controls.Add(Me.txtOffset)
        Me.Controls.Add(Me.txtFreq)
        Me.Controls.Add(Me.lblPrior)
        Me.Controls.Add(Me.lblIntvl)
        Me.Controls.Add(Me.lblTiming)
        Me.Controls.Add(Me.lblPriority)
        Me.Controls.Add(Me.lblInterval)
        Me.Controls.Add(Me.btnTimingNew)
        Me.Controls.Add(Me.cmbTimingLst)
        Me.Name = "TComTmgSclt"
        Me.Size = New System.Drawing.Size(441, 120)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmbTimingLst As TComCmbRec
    Private WithEvents lblPriority As TComLblDef2
    Private WithEvents lblTiming As TComLblDef
    Private WithEvents lblIntvl As TComLblDef
    Private WithEvents lblPrior As TComLblDef
    Private WithEvents lblInterval As TComLblDef2
    Private WithEvents btnTimingNew As TComBtnM
    Private WithEvents lblOffset As TComLblDef
    Private WithEvents lblFreq As TComLblDef
    Private WithEvents lblDelay As TComLblDef
    Private WithEvents txtOffset As TComTxtNum
    Private WithEvents txtFreq As TComTxtNum
    Private WithEvents pnlDelay As TComTimeUnit
    Private WithEvents lblCalcTitle As TComLblDef
    Private WithEvents lblCalcVal As TComLblDef2
End Class
