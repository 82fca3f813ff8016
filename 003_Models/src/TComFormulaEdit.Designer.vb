<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComFormulaEdit
    Inherits Models.TComCtrlDef

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.btnFormulaInpAssist = New Models.TComBtnS()
        Me.btnFormulaHelp = New Models.TComBtnS()
        Me.txtFormula = New Models.TComTxtMlt()
        Me.grdFormula = New Models.TComGrdDef()
        Me.chkWithCond = New Models.TComChkDef()
        Me.SuspendLayout()
        '
        'btnFormulaInpAssist
        '
        Me.btnFormulaInpAssist.BtnKind = Models.TComBtnS.EBtnKind.BTN_RETRACT
        Me.btnFormulaInpAssist.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_S
        Me.btnFormulaInpAssist.Location = New System.Drawing.Point(274, 0)
        Me.btnFormulaInpAssist.Name = "btnFormulaInpAssist"
        Me.btnFormulaInpAssist.Size = New System.Drawing.Size(39, 22)
        Me.btnFormulaInpAssist.TabIndex = 34
        Me.btnFormulaInpAssist.Text = ">"
        Me.btnFormulaInpAssist.Val = ">"
        '
        'btnFormulaHelp
        '
        Me.btnFormulaHelp.BtnKind = Models.TComBtnS.EBtnKind.BTN_HELP
        Me.btnFormulaHelp.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_S
        Me.btnFormulaHelp.Location = New System.Drawing.Point(234, 0)
        Me.btnFormulaHelp.Name = "btnFormulaHelp"
        Me.btnFormulaHelp.Size = New System.Drawing.Size(44, 22)
        Me.btnFormulaHelp.TabIndex = 35
        Me.btnFormulaHelp.Text = "?"
        Me.btnFormulaHelp.Val = "?"
        '
        'txtFormula
        '
        Me.txtFormula.Location = New System.Drawing.Point(0, 23)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(312, 18)
        Me.txtFormula.TabIndex = 33
        Me.txtFormula.TextKind = Models.TComTxtMlt.ETextKind.CODE_S
        Me.txtFormula.Val = ""
        '
        'grdFormula
        '
        Me.grdFormula.ClmCnt = 0
        Me.grdFormula.ClmHeaderSelect = False
        Me.grdFormula.GridEditMode = Models.TComGrdDef.EGridEditMode.FULL_EDITABLE
        Me.grdFormula.Location = New System.Drawing.Point(0, 22)
        Me.grdFormula.Name = "grdFormula"
        Me.grdFormula.RowCnt = 0
        Me.grdFormula.SelectedStr = ""
        Me.grdFormula.Size = New System.Drawing.Size(312, 72)
        Me.grdFormula.TabIndex = 36
        Me.grdFormula.Val = ""
        '
        'chkWithCond
        '
        Me.chkWithCond.AutoSize = True
        Me.chkWithCond.Checked = False
        Me.chkWithCond.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.chkWithCond.Location = New System.Drawing.Point(1, 2)
        Me.chkWithCond.Name = "chkWithCond"
        Me.chkWithCond.Size = New System.Drawing.Size(213, 17)
        Me.chkWithCond.TabIndex = 32
        Me.chkWithCond.Val = "0"
        '
        'TParamFormulaEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnFormulaInpAssist)
        Me.Controls.Add(Me.btnFormulaHelp)
        Me.Controls.Add(Me.txtFormula)
        Me.Controls.Add(Me.chkWithCond)
        Me.Controls.Add(Me.grdFormula)
        Me.Name = "TParamFormulaEdit"
        Me.Size = New System.Drawing.Size(341, 97)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnFormulaInpAssist As TComBtnS
    Private WithEvents btnFormulaHelp As TComBtnS
    Private WithEvents txtFormula As TComTxtMlt
    Private WithEvents grdFormula As TComGrdDef
    Private WithEvents chkWithCond As Models.TComChkDef

End Class
