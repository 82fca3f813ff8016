<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnpnl05
    Inherits TComCtrlDef

    'Overrides Dispose to clean up the component list.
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
        Me.btnCopy = New TComBtnM()
        Me.btnDelete = New TComBtnM()
        Me.btnAdd = New TComBtnM()
        Me.SuspendLayout()
        '
        'btnCopy
        '
        Me.btnCopy.BtnKind = TComBtnM.EBtnKind.BTN_COPY
        Me.btnCopy.Location = New System.Drawing.Point(60, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(60, 24)
        Me.btnCopy.TabIndex = 9
        Me.btnCopy.Text = "Copy"
        '
        'btnDelete
        '
        Me.btnDelete.BtnKind = TComBtnM.EBtnKind.BTN_DELETE
        Me.btnDelete.Location = New System.Drawing.Point(120, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(60, 24)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        '
        'btnAdd
        '
        Me.btnAdd.BtnKind = TComBtnM.EBtnKind.BTN_ADD
        Me.btnAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 24)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "Add"
        '
        'TComBtnpnl05
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Name = "TComBtnpnl05"
        Me.Size = New System.Drawing.Size(187, 26)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnCopy As TComBtnM
    Private WithEvents btnDelete As TComBtnM
    Private WithEvents btnAdd As TComBtnM

End Class
