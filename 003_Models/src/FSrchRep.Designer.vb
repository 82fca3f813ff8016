<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSrchRep
    Inherits FBase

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


    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.rdoSearchMode = New TComRdoSelect()
        Me.grpRdo = New TComGrpDef(Me.components)
        Me.txtSearch = New TComTxtMlt()
        Me.lblSearch = New TComLblDef()
        Me.btnSearch = New TComBtnM()
        Me.btnReplace = New TComBtnM()
        Me.txtReplace = New TComTxtMlt()
        Me.lblReplace = New TComLblDef()
        Me.rdoSearchMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdoSearchMode
        '
        Me.rdoSearchMode.Controls.Add(Me.grpRdo)
        Me.rdoSearchMode.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSearchMode.LayoutMode = Models.TComRdoSelect.ELayout.Horizontal
        Me.rdoSearchMode.Location = New System.Drawing.Point(4, -2)
        Me.rdoSearchMode.Name = "rdoSearchMode"
        Me.rdoSearchMode.NoEventByDataSet = False
        Me.rdoSearchMode.SelectedData = Nothing
        Me.rdoSearchMode.SelectedIndex = -1
        Me.rdoSearchMode.SelectedKey = ""
        Me.rdoSearchMode.Size = New System.Drawing.Size(164, 28)
        Me.rdoSearchMode.TabIndex = 1
        Me.rdoSearchMode.TextBackColor = System.Drawing.SystemColors.Control
        Me.rdoSearchMode.Title = ""
        Me.rdoSearchMode.Val = ""
        Me.rdoSearchMode.ViewMode = Models.TComRdoSelect.EViewMode.RDO
        '
        'grpRdo
        '
        Me.grpRdo.Location = New System.Drawing.Point(0, 0)
        Me.grpRdo.Name = "grpRdo"
        Me.grpRdo.Size = New System.Drawing.Size(192, 24)
        Me.grpRdo.TabIndex = 0
        Me.grpRdo.TabStop = False
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(122, 30)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.NoDefMenu = False
        Me.txtSearch.Size = New System.Drawing.Size(192, 21)
        Me.txtSearch.TabIndex = 3
        Me.txtSearch.TextBackColor = System.Drawing.SystemColors.Control
        Me.txtSearch.TextKind = Models.TComTxtMlt.ETextKind.DSCN1
        Me.txtSearch.Val = ""
        '
        'lblSearch
        '
        Me.lblSearch.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSearch.Location = New System.Drawing.Point(6, 32)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(110, 18)
        Me.lblSearch.TabIndex = 2
        Me.lblSearch.TabStop = False
        Me.lblSearch.Text = "Search String"
        Me.lblSearch.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblSearch.Val = "Search String"
        '
        'btnSearch
        '
        Me.btnSearch.BtnKind = Models.TComBtnM.EBtnKind.BTN_SEARCH
        Me.btnSearch.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_M
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(320, 30)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(60, 20)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.Val = "Search"
        '
        'btnReplace
        '
        Me.btnReplace.BtnKind = Models.TComBtnM.EBtnKind.BTN_REPLACE
        Me.btnReplace.BtnSize = Models.TComBtnDef.EBtnSize.SIZE_M
        Me.btnReplace.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReplace.Location = New System.Drawing.Point(320, 58)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(60, 20)
        Me.btnReplace.TabIndex = 7
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnReplace.Val = "Replace"
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(122, 58)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.NoDefMenu = False
        Me.txtReplace.Size = New System.Drawing.Size(192, 21)
        Me.txtReplace.TabIndex = 6
        Me.txtReplace.TextBackColor = System.Drawing.SystemColors.Control
        Me.txtReplace.TextKind = Models.TComTxtMlt.ETextKind.DSCN1
        Me.txtReplace.Val = ""
        '
        'lblReplace
        '
        Me.lblReplace.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReplace.Location = New System.Drawing.Point(6, 60)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(110, 18)
        Me.lblReplace.TabIndex = 5
        Me.lblReplace.TabStop = False
        Me.lblReplace.Text = "Replacement String"
        Me.lblReplace.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblReplace.Val = "Replacement String"
        '
        'FMainSrchRep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 84)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.txtReplace)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.rdoSearchMode)
        Me.Name = "FMainSrchRep"
        Me.Text = "FrmMainSrchRep"
        Me.rdoSearchMode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdoSearchMode As Models.TComRdoSelect
    Friend WithEvents grpRdo As Models.TComGrpDef
    Private WithEvents txtSearch As Models.TComTxtMlt
    Private WithEvents lblSearch As Models.TComLblDef
    Private WithEvents btnSearch As Models.TComBtnM
    Private WithEvents btnReplace As Models.TComBtnM
    Private WithEvents txtReplace As Models.TComTxtMlt
    Private WithEvents lblReplace As Models.TComLblDef
End Class
