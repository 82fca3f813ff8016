<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlIntLvlRng
    Inherits TComCtrlDef

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblWave2 = New Models.TComLblDef
        Me.lblWave1 = New Models.TComLblDef
        Me.lblRange = New Models.TComLblDef
        Me.lblRank = New Models.TComLblDef
        Me.txtRangeE = New Models.TComTxtNum
        Me.txtRangeS = New Models.TComTxtNum
        Me.lblRankE = New Models.TComLblDef
        Me.cmbRankS = New Models.TComCmbEnum
        Me.SuspendLayout()
        '
        'lblWave2
        '
        Me.lblWave2.Location = New System.Drawing.Point(198, 30)
        Me.lblWave2.Name = "lblWave2"
        Me.lblWave2.Size = New System.Drawing.Size(18, 18)
        Me.lblWave2.TabIndex = 74
        Me.lblWave2.TabStop = False
        Me.lblWave2.Text = "-"
        '
        'lblWave1
        '
        Me.lblWave1.Location = New System.Drawing.Point(198, 6)
        Me.lblWave1.Name = "lblWave1"
        Me.lblWave1.Size = New System.Drawing.Size(18, 16)
        Me.lblWave1.TabIndex = 73
        Me.lblWave1.TabStop = False
        Me.lblWave1.Text = "-"
        '
        'lblRange
        '
        Me.lblRange.Location = New System.Drawing.Point(0, 31)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(87, 17)
        Me.lblRange.TabIndex = 72
        Me.lblRange.TabStop = False
        Me.lblRange.Text = "Range of level"
        '
        'lblRank
        '
        Me.lblRank.Location = New System.Drawing.Point(0, 6)
        Me.lblRank.Name = "lblRank"
        Me.lblRank.Size = New System.Drawing.Size(69, 18)
        Me.lblRank.TabIndex = 71
        Me.lblRank.TabStop = False
        Me.lblRank.Text = "Priority"
        '
        'txtRangeE
        '
        Me.txtRangeE.Location = New System.Drawing.Point(237, 29)
        Me.txtRangeE.Name = "txtRangeE"
        Me.txtRangeE.NumKind = Models.TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtRangeE.Size = New System.Drawing.Size(105, 21)
        Me.txtRangeE.TabIndex = 3
        Me.txtRangeE.Val = ""
        '
        'txtRangeS
        '
        Me.txtRangeS.Location = New System.Drawing.Point(102, 29)
        Me.txtRangeS.Name = "txtRangeS"
        Me.txtRangeS.NumKind = Models.TComTxtNum.ENumKind.POSITIVE_INT
        Me.txtRangeS.Size = New System.Drawing.Size(81, 21)
        Me.txtRangeS.TabIndex = 2
        Me.txtRangeS.Val = ""
        '
        'lblRankE
        '
        Me.lblRankE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRankE.Location = New System.Drawing.Point(264, 5)
        Me.lblRankE.Name = "lblRankE"
        Me.lblRankE.Size = New System.Drawing.Size(33, 18)
        Me.lblRankE.TabIndex = 75
        Me.lblRankE.TabStop = False
        Me.lblRankE.Text = "Text"
        '
        'cmbRankS
        '
        Me.cmbRankS.HasBlankItem = False
        Me.cmbRankS.Location = New System.Drawing.Point(102, 5)
        Me.cmbRankS.Name = "cmbRankS"
        Me.cmbRankS.SelectedData = Nothing
        Me.cmbRankS.SelectedIndex = -1
        Me.cmbRankS.SelectedKey = ""
        Me.cmbRankS.Size = New System.Drawing.Size(57, 22)
        Me.cmbRankS.TabIndex = 1
        Me.cmbRankS.Val = ""
        '
        'TComPnlIntLvlRng
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtRangeS)
        Me.Controls.Add(Me.cmbRankS)
        Me.Controls.Add(Me.lblRankE)
        Me.Controls.Add(Me.lblWave2)
        Me.Controls.Add(Me.lblWave1)
        Me.Controls.Add(Me.lblRange)
        Me.Controls.Add(Me.lblRank)
        Me.Controls.Add(Me.txtRangeE)
        Me.Name = "TComPnlIntLvlRng"
        Me.Size = New System.Drawing.Size(344, 56)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblWave2 As Models.TComLblDef
    Private WithEvents lblWave1 As Models.TComLblDef
    Private WithEvents lblRange As Models.TComLblDef
    Private WithEvents lblRank As Models.TComLblDef
    Private WithEvents txtRangeE As Models.TComTxtNum
    Private WithEvents txtRangeS As Models.TComTxtNum
    Private WithEvents lblRankE As Models.TComLblDef
    Private WithEvents cmbRankS As Models.TComCmbEnum

End Class
