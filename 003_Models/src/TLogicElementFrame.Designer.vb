<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TLogicElementFrame
    Inherits Models.TActionBase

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.rdoEditModeSelect = New Models.TComRdoEnum
        Me.grpRdo = New Models.TComGrpDef(Me.components)
        Me.TComGrpDef1 = New Models.TComGrpDef(Me.components)
        Me.TComGrpDef2 = New Models.TComGrpDef(Me.components)
        Me.pnlZoom = New Models.TPnlComZoom
        Me.pnlChart = New Models.TLogicElementConts
        Me.rdoEditModeSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdoEditModeSelect
        '
        Me.rdoEditModeSelect.Controls.Add(Me.grpRdo)
        Me.rdoEditModeSelect.Controls.Add(Me.TComGrpDef1)
        Me.rdoEditModeSelect.Controls.Add(Me.TComGrpDef2)
        Me.rdoEditModeSelect.LayoutMode = Models.TComRdoSelect.ELayout.Horizontal
        Me.rdoEditModeSelect.Location = New System.Drawing.Point(120, -6)
        Me.rdoEditModeSelect.Name = "rdoEditModeSelect"
        Me.rdoEditModeSelect.NoEventByDataSet = False
        Me.rdoEditModeSelect.SelectedData = Nothing
        Me.rdoEditModeSelect.SelectedIndex = -1
        Me.rdoEditModeSelect.SelectedKey = ""
        Me.rdoEditModeSelect.Size = New System.Drawing.Size(248, 32)
        Me.rdoEditModeSelect.TabIndex = 71
        Me.rdoEditModeSelect.TextBackColor = System.Drawing.SystemColors.Control
        Me.rdoEditModeSelect.Title = ""
        Me.rdoEditModeSelect.Val = ""
        Me.rdoEditModeSelect.ViewMode = Models.TComRdoSelect.EViewMode.BTN
        '
        'grpRdo
        '
        Me.grpRdo.Location = New System.Drawing.Point(0, 0)
        Me.grpRdo.Name = "grpRdo"
        Me.grpRdo.Size = New System.Drawing.Size(248, 32)
        Me.grpRdo.TabIndex = 0
        Me.grpRdo.TabStop = False
        '
        'TComGrpDef1
        '
        Me.TComGrpDef1.Location = New System.Drawing.Point(0, 0)
        Me.TComGrpDef1.Name = "TComGrpDef1"
        Me.TComGrpDef1.Size = New System.Drawing.Size(260, 32)
        Me.TComGrpDef1.TabIndex = 0
        Me.TComGrpDef1.TabStop = False
        '
        'TComGrpDef2
        '
        Me.TComGrpDef2.Location = New System.Drawing.Point(0, 0)
        Me.TComGrpDef2.Name = "TComGrpDef2"
        Me.TComGrpDef2.Size = New System.Drawing.Size(260, 32)
        Me.TComGrpDef2.TabIndex = 0
        Me.TComGrpDef2.TabStop = False
        '
        'pnlZoom
        '
        Me.pnlZoom.Location = New System.Drawing.Point(2, 2)
        Me.pnlZoom.Name = "pnlZoom"
        Me.pnlZoom.Size = New System.Drawing.Size(112, 22)
        Me.pnlZoom.TabIndex = 70
        Me.pnlZoom.TabStop = False
        Me.pnlZoom.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlZoom.Val = ""
        '
        'pnlChart
        '
        Me.pnlChart.BackColor = System.Drawing.SystemColors.Control
        Me.pnlChart.EditMode = Models.TLogicElementConts.EChartEditMode.Fix
        Me.pnlChart.Location = New System.Drawing.Point(0, 26)
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.Size = New System.Drawing.Size(370, 140)
        Me.pnlChart.TabIndex = 69
        Me.pnlChart.TextBackColor = System.Drawing.SystemColors.Control
        Me.pnlChart.Val = ""
        '
        'TLogicExpSeq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rdoEditModeSelect)
        Me.Controls.Add(Me.pnlZoom)
        Me.Controls.Add(Me.pnlChart)
        Me.Name = "TLogicExpSeq"
        Me.Size = New System.Drawing.Size(380, 177)
        Me.rdoEditModeSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rdoEditModeSelect As Models.TComRdoEnum
    Friend WithEvents grpRdo As Models.TComGrpDef
    Friend WithEvents TComGrpDef1 As Models.TComGrpDef
    Private WithEvents TComGrpDef2 As Models.TComGrpDef
    Protected WithEvents pnlZoom As Models.TPnlComZoom
    Protected WithEvents pnlChart As Models.TLogicElementConts

End Class
