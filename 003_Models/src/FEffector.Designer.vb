<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEffector
    Inherits Models.FBaseEditEffectorList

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
        Me.tabBase = New System.Windows.Forms.TabControl()
        Me.tabParamSelect = New System.Windows.Forms.TabPage()
        Me.pnlParamSelect = New Models.TComPnlSettigsList()
        Me.tabMacro = New System.Windows.Forms.TabPage()
        Me.pnlMacroList = New Models.TComReplacerList()
        Me.tabParamCreate = New System.Windows.Forms.TabPage()
        Me.pnlParamMake = New Models.TComPnlModifierList()
        Me.tabDetail = New System.Windows.Forms.TabPage()
        Me.txtDetail = New Models.TComTxtMlt()
        Me.tabBase.SuspendLayout()
        Me.tabParamSelect.SuspendLayout()
        Me.tabMacro.SuspendLayout()
        Me.tabParamCreate.SuspendLayout()
        Me.tabDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'bpnlOkCn
        '
        Me.bpnlOkCn.Location = New System.Drawing.Point(562, 0)
        '
        'tabBase
        '
        Me.tabBase.Controls.Add(Me.tabParamSelect)
        Me.tabBase.Controls.Add(Me.tabMacro)
        Me.tabBase.Controls.Add(Me.tabParamCreate)
        Me.tabBase.Controls.Add(Me.tabDetail)
        Me.tabBase.Location = New System.Drawing.Point(2, 2)
        Me.tabBase.Name = "tabBase"
        Me.tabBase.SelectedIndex = 0
        Me.tabBase.Size = New System.Drawing.Size(618, 344)
        Me.tabBase.TabIndex = 1
        '
        'tabParamSelect
        '
        Me.tabParamSelect.Controls.Add(Me.pnlParamSelect)
        Me.tabParamSelect.Location = New System.Drawing.Point(4, 22)
        Me.tabParamSelect.Name = "tabParamSelect"
        Me.tabParamSelect.Size = New System.Drawing.Size(610, 318)
        Me.tabParamSelect.TabIndex = 4
        Me.tabParamSelect.Text = "Parameter Setting"
        Me.tabParamSelect.UseVisualStyleBackColor = True
        '
        'pnlParamSelect
        '
        Me.pnlParamSelect.AutoScroll = True
        Me.pnlParamSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlParamSelect.Location = New System.Drawing.Point(4, 4)
        Me.pnlParamSelect.Name = "pnlParamSelect"
        Me.pnlParamSelect.Size = New System.Drawing.Size(600, 310)
        Me.pnlParamSelect.TabIndex = 2
        Me.pnlParamSelect.TextBackColor = System.Drawing.Color.Transparent
        Me.pnlParamSelect.Val = ""
        '
        'tabMacro
        '
        Me.tabMacro.Controls.Add(Me.pnlMacroList)
        Me.tabMacro.Location = New System.Drawing.Point(4, 22)
        Me.tabMacro.Name = "tabMacro"
        Me.tabMacro.Size = New System.Drawing.Size(610, 318)
        Me.tabMacro.TabIndex = 5
        Me.tabMacro.Text = "Macro"
        Me.tabMacro.UseVisualStyleBackColor = True
        '
        'pnlMacroList
        '
        Me.pnlMacroList.Location = New System.Drawing.Point(4, 4)
        Me.pnlMacroList.Name = "pnlMacroList"
        Me.pnlMacroList.Size = New System.Drawing.Size(604, 310)
        Me.pnlMacroList.TabIndex = 1
        Me.pnlMacroList.TextBackColor = System.Drawing.Color.Transparent
        Me.pnlMacroList.Val = ""
        '
        'tabParamCreate
        '
        Me.tabParamCreate.Controls.Add(Me.pnlParamMake)
        Me.tabParamCreate.Location = New System.Drawing.Point(4, 22)
        Me.tabParamCreate.Name = "tabParamCreate"
        Me.tabParamCreate.Size = New System.Drawing.Size(610, 318)
        Me.tabParamCreate.TabIndex = 6
        Me.tabParamCreate.Text = "Parameter"
        Me.tabParamCreate.UseVisualStyleBackColor = True
        '
        'pnlParamMake
        '
        Me.pnlParamMake.Location = New System.Drawing.Point(4, 4)
        Me.pnlParamMake.Name = "pnlParamMake"
        Me.pnlParamMake.Size = New System.Drawing.Size(602, 310)
        Me.pnlParamMake.TabIndex = 2
        Me.pnlParamMake.TextBackColor = System.Drawing.Color.Transparent
        Me.pnlParamMake.Val = ""
        '
        'tabDetail
        '
        Me.tabDetail.Controls.Add(Me.txtDetail)
        Me.tabDetail.Location = New System.Drawing.Point(4, 22)
        Me.tabDetail.Name = "tabDetail"
        Me.tabDetail.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDetail.Size = New System.Drawing.Size(610, 318)
        Me.tabDetail.TabIndex = 3
        Me.tabDetail.Text = "Detail"
        Me.tabDetail.UseVisualStyleBackColor = True
        '
        'txtDetail
        '
        Me.txtDetail.EnterToLeave = False
        Me.txtDetail.Location = New System.Drawing.Point(2, 2)
        Me.txtDetail.Name = "txtDetail"
        Me.txtDetail.NoDefMenu = False
        Me.txtDetail.Size = New System.Drawing.Size(608, 318)
        Me.txtDetail.TabAccept = True
        Me.txtDetail.TabIndex = 1
        Me.txtDetail.TextBackColor = System.Drawing.Color.Transparent
        Me.txtDetail.TextKind = Models.TComTxtMlt.ETextKind.DETAIL
        Me.txtDetail.Val = ""
        '
        'FOpt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(624, 348)
        Me.Controls.Add(Me.tabBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MinimumSize = New System.Drawing.Size(50, 50)
        Me.Name = "FOpt"
        Me.Text = "Module"
        Me.Controls.SetChildIndex(Me.tabBase, 0)
        Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
        Me.tabBase.ResumeLayout(False)
        Me.tabParamSelect.ResumeLayout(False)
        Me.tabMacro.ResumeLayout(False)
        Me.tabParamCreate.ResumeLayout(False)
        Me.tabDetail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents tabBase As System.Windows.Forms.TabControl
    Protected WithEvents tabDetail As System.Windows.Forms.TabPage
    Protected WithEvents txtDetail As Models.TComTxtMlt
    Protected WithEvents tabParamSelect As System.Windows.Forms.TabPage
    Protected WithEvents tabMacro As System.Windows.Forms.TabPage
    Protected WithEvents tabParamCreate As System.Windows.Forms.TabPage
    Protected WithEvents pnlParamSelect As Models.TComPnlSettigsList
    Protected WithEvents pnlMacroList As Models.TComReplacerList
    Protected WithEvents pnlParamMake As Models.TComPnlModifierList
End Class
