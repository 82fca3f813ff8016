<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlModifierList
    Inherits TComCtrlDef

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャはコンポーネント デザイナーで必要です。
    'コンポーネント デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bpnlDetailEdit = New Models.TComBtnpnl04
        Me.grdParamList = New Models.TComGrdRecList2
        Me.lblCopyFrom = New Models.TComLblDef
        Me.btnCopyFrom = New Models.TComBtnS
        Me.SuspendLayout()
        '
        'bpnlDetailEdit
        '
        Me.bpnlDetailEdit.Location = New System.Drawing.Point(280, 0)
        Me.bpnlDetailEdit.Name ="bpnlDetailEdit"
        Me.bpnlDetailEdit.Size = New System.Drawing.Size(240, 23)
        Me.bpnlDetailEdit.TabIndex = 3
        Me.bpnlDetailEdit.TextBackColor = System.Drawing.SystemColors.Control
        Me.bpnlDetailEdit.Val =""
        '
        'grdParamList
        '
        Me.grdParamList.CanDragDrop = false
        Me.grdParamList.ClmCnt = 8
        Me.grdParamList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdParamList.Location = New System.Drawing.Point(0, 26)
        Me.grdParamList.MdlKind = Models.TComGrdRecList2.EListKind.PARAMETERS
        Me.grdParamList.Name ="grdParamList"
        Me.grdParamList.RowCnt = 0
        Me.grdParamList.Size = New System.Drawing.Size(520, 232)
        Me.grdParamList.TabIndex = 4
        Me.grdParamList.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdParamList.Val =""
        '
        'lblCopyFrom
        '
        Me.lblCopyFrom.FontBold = false
        Me.lblCopyFrom.Location = New System.Drawing.Point(46, 4)
        Me.lblCopyFrom.Name ="lblCopyFrom"
        Me.lblCopyFrom.Size = New System.Drawing.Size(228, 20)
        Me.lblCopyFrom.TabIndex = 2
        Me.lblCopyFrom.TabStop = false
        Me.lblCopyFrom.Text ="Copied from other Model"
        Me.lblCopyFrom.TextAlign = Models.TComLblDef.ETextAlign.LEFT
        Me.lblCopyFrom.TextAlignV = Models.TComLblDef.ETextAlignV.TOP
        Me.lblCopyFrom.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblCopyFrom.Val ="Copied from other Model"
        Me.lblCopyFrom.Visible = false
        '
        'btnCopyFrom
        '
        Me.btnCopyFrom.BtnKind = Models.TComBtnS.EBtnKind.BTN_RETRACT
        Me.btnCopyFrom.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_S
        Me.btnCopyFrom.Location = New System.Drawing.Point(3, 0)
        Me.btnCopyFrom.Name ="btnCopyFrom"
        Me.btnCopyFrom.Size = New System.Drawing.Size(42, 24)
        Me.btnCopyFrom.TabIndex = 1
        Me.btnCopyFrom.Text =">"
        Me.btnCopyFrom.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnCopyFrom.Val =">"
        Me.btnCopyFrom.Visible = false
        '
        'TComPnlParamList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnCopyFrom)
        Me.Controls.Add(Me.lblCopyFrom)
        Me.Controls.Add(Me.grdParamList)
        Me.Controls.Add(Me.bpnlDetailEdit)
        Me.Name ="TComPnlParamList"
        Me.Size = New System.Drawing.Size(522, 259)
        Me.ResumeLayout(false)

    End Sub
    Protected WithEvents bpnlDetailEdit As Models.TComBtnpnl04
    Protected WithEvents grdParamList As Models.TComGrdRecList2
    Friend WithEvents lblCopyFrom As Models.TComLblDef
    Friend WithEvents btnCopyFrom As Models.TComBtnS
End Class
