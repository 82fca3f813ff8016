<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRepMulti
    Inherits Models.FBase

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
        Me.grdRepList = New TComGrdDef()
        Me.btnToFile = New TComBtnS()
        Me.lblToFile = New TComLblDef()
        Me.btnFromFile = New TComBtnS()
        Me.lblFromFile = New TComLblDef()
        Me.btnReplace = New TComBtnM()
        Me.SuspendLayout()
        '
        'grdRepList
        '
        Me.grdRepList.ClmCnt = 0
        Me.grdRepList.ClmHeaderSelect = False
        Me.grdRepList.GridEditMode = TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdRepList.Location = New System.Drawing.Point(2, 26)
        Me.grdRepList.Name = "grdRepList"
        Me.grdRepList.RowCnt = 0
        Me.grdRepList.SelectedStr = ""
        Me.grdRepList.SelectedVal = Nothing
        Me.grdRepList.Size = New System.Drawing.Size(460, 210)
        Me.grdRepList.TabIndex = 5
        Me.grdRepList.TextBackColor = System.Drawing.SystemColors.Control
        Me.grdRepList.Val = ""
        '
        'btnToFile
        '
        Me.btnToFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnToFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnToFile.Location = New System.Drawing.Point(216, 2)
        Me.btnToFile.Name = "btnToFile"
        Me.btnToFile.Size = New System.Drawing.Size(41, 22)
        Me.btnToFile.TabIndex = 4
        Me.btnToFile.Text = "..."
        Me.btnToFile.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnToFile.Val = "..."
        '
        'lblToFile
        '
        Me.lblToFile.Location = New System.Drawing.Point(134, 4)
        Me.lblToFile.Name = "lblToFile"
        Me.lblToFile.Size = New System.Drawing.Size(80, 18)
        Me.lblToFile.TabIndex = 3
        Me.lblToFile.TabStop = False
        Me.lblToFile.Text = "Output to file"
        Me.lblToFile.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblToFile.Val = "Output to file"
        '
        'btnFromFile
        '
        Me.btnFromFile.BtnKind = TComBtnS.EBtnKind.BTN_FILE
        Me.btnFromFile.BtnSize = TComBtnDef.EBtnSize.SIZE_S
        Me.btnFromFile.Location = New System.Drawing.Point(86, 2)
        Me.btnFromFile.Name = "btnFromFile"
        Me.btnFromFile.Size = New System.Drawing.Size(41, 22)
        Me.btnFromFile.TabIndex = 2
        Me.btnFromFile.Text = "..."
        Me.btnFromFile.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnFromFile.Val = "..."
        '
        'lblFromFile
        '
        Me.lblFromFile.Location = New System.Drawing.Point(4, 4)
        Me.lblFromFile.Name = "lblFromFile"
        Me.lblFromFile.Size = New System.Drawing.Size(80, 18)
        Me.lblFromFile.TabIndex = 1
        Me.lblFromFile.TabStop = False
        Me.lblFromFile.Text = "Input from file"
        Me.lblFromFile.TextBackColor = System.Drawing.SystemColors.Control
        Me.lblFromFile.Val = "Input from file"
        '
        'btnReplace
        '
        Me.btnReplace.BtnKind = TComBtnM.EBtnKind.BTN_REPLACE
        Me.btnReplace.BtnSize = TComBtnDef.EBtnSize.SIZE_M
        Me.btnReplace.Location = New System.Drawing.Point(402, 2)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(60, 20)
        Me.btnReplace.TabIndex = 6
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.TextBackColor = System.Drawing.SystemColors.Control
        Me.btnReplace.Val = "Replace"
        '
        'FMainRepMulti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 241)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnToFile)
        Me.Controls.Add(Me.lblToFile)
        Me.Controls.Add(Me.btnFromFile)
        Me.Controls.Add(Me.lblFromFile)
        Me.Controls.Add(Me.grdRepList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "FMainRepMulti"
        Me.Text = "FrmMainRepMulti"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdRepList As Models.TComGrdDef
    Private WithEvents btnToFile As Models.TComBtnS
    Private WithEvents lblToFile As Models.TComLblDef
    Private WithEvents btnFromFile As Models.TComBtnS
    Private WithEvents lblFromFile As Models.TComLblDef
    Private WithEvents btnReplace As Models.TComBtnM
End Class
