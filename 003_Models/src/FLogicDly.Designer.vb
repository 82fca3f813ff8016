<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FLogicDly
    Inherits Models.FBaseEditStr

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblDescription = New Models.TComLblDef
        Me.txtCounter = New Models.TComTxtSngl
        Me.grpTime = New Models.TComGrpDef(Me.components)
        Me.txtTaskTime = New Models.TComTxtNum
        Me.lblTask = New Models.TComLblDef
        Me.lblDlyTimeUnit = New Models.TComLblDef
        Me.txtDlyTime = New Models.TComTxtNum
        Me.lblDlyTime = New Models.TComLblDef
        Me.grpTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(270, 0)
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(3, 26)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(203, 18)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.TabStop = False
        Me.lblDescription.Text = "Input the state count condition."
        Me.lblDescription.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Val = "Input the state count condition."
        '
        'txtCounter
        '
        Me.txtCounter.BackColor = System.Drawing.Color.Transparent
        Me.txtCounter.Location = New System.Drawing.Point(208, 26)
        Me.txtCounter.Name = "txtCounter"
        Me.txtCounter.Size = New System.Drawing.Size(122, 20)
        Me.txtCounter.TabIndex = 4
        Me.txtCounter.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtCounter.TextKind = Models.TComTxtSngl.ETextKind.CODE_VAL
        Me.txtCounter.Val = ""
        '
        'grpTime
        '
        Me.grpTime.Controls.Add(Me.txtTaskTime)
        Me.grpTime.Controls.Add(Me.lblTask)
        Me.grpTime.Controls.Add(Me.lblDlyTimeUnit)
        Me.grpTime.Controls.Add(Me.txtDlyTime)
        Me.grpTime.Controls.Add(Me.lblDlyTime)
        Me.grpTime.Location = New System.Drawing.Point(2, 48)
        Me.grpTime.Name = "grpTime"
        Me.grpTime.Size = New System.Drawing.Size(328, 36)
        Me.grpTime.TabIndex = 5
        Me.grpTime.TabStop = False
        Me.grpTime.Text = "Delay time by Interval Task"
        '
        'txtTaskTime
        '
        Me.txtTaskTime.Location = New System.Drawing.Point(52, 14)
        Me.txtTaskTime.Name = "txtTaskTime"
        Me.txtTaskTime.NumKind = Models.TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtTaskTime.Size = New System.Drawing.Size(72, 20)
        Me.txtTaskTime.TabIndex = 7
        Me.txtTaskTime.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtTaskTime.Val = ""
        '
        'lblTask
        '
        Me.lblTask.Location = New System.Drawing.Point(4, 16)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.Size = New System.Drawing.Size(44, 16)
        Me.lblTask.TabIndex = 6
        Me.lblTask.TabStop = False
        Me.lblTask.Text = "Task"
        Me.lblTask.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblTask.Val = "Task"
        '
        'lblDlyTimeUnit
        '
        Me.lblDlyTimeUnit.Location = New System.Drawing.Point(290, 16)
        Me.lblDlyTimeUnit.Name = "lblDlyTimeUnit"
        Me.lblDlyTimeUnit.Size = New System.Drawing.Size(31, 18)
        Me.lblDlyTimeUnit.TabIndex = 10
        Me.lblDlyTimeUnit.TabStop = False
        Me.lblDlyTimeUnit.Text = "msec"
        Me.lblDlyTimeUnit.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblDlyTimeUnit.Val = "msec"
        '
        'txtDlyTime
        '
        Me.txtDlyTime.Location = New System.Drawing.Point(218, 14)
        Me.txtDlyTime.Name = "txtDlyTime"
        Me.txtDlyTime.NumKind = Models.TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtDlyTime.Size = New System.Drawing.Size(72, 20)
        Me.txtDlyTime.TabIndex = 9
        Me.txtDlyTime.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtDlyTime.Val = ""
        '
        'lblDlyTime
        '
        Me.lblDlyTime.Location = New System.Drawing.Point(136, 16)
        Me.lblDlyTime.Name = "lblDlyTime"
        Me.lblDlyTime.Size = New System.Drawing.Size(80, 16)
        Me.lblDlyTime.TabIndex = 8
        Me.lblDlyTime.TabStop = False
        Me.lblDlyTime.Text = "Delay Time"
        Me.lblDlyTime.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblDlyTime.Val = "Delay Time"
        '
        'FStdDly
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(332, 89)
        Me.Controls.Add(Me.grpTime)
        Me.Controls.Add(Me.txtCounter)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "FStdDly"
        Me.Text = "Std delay counter setting"
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.txtCounter, 0)
        Me.Controls.SetChildIndex(Me.grpTime, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.grpTime.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblDescription As Models.TComLblDef
    Private WithEvents txtCounter As Models.TComTxtSngl
    Private WithEvents grpTime As Models.TComGrpDef
    Private WithEvents lblDlyTimeUnit As Models.TComLblDef
    Private WithEvents txtDlyTime As Models.TComTxtNum
    Private WithEvents lblDlyTime As Models.TComLblDef
    Private WithEvents lblTask As Models.TComLblDef
    Private WithEvents txtTaskTime As Models.TComTxtNum

End Class
