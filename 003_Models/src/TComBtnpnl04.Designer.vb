<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComBtnpnl04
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
        Me.btnEdit = New TComBtnM()
        Me.SuspendLayout()
        '
        'btnCopy
        '
        Me.btnCopy.BtnKind = TComBtnM.EBtnKind.BTN_COPY
        Me.btnCopy.Location = New System.Drawing.Point(120, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(60, 24)
        Me.btnCopy.TabIndex = 6
        Me.btnCopy.Text = "Copy"
        '
        'btnDelete
        '
        Me.btnDelete.BtnKind = TComBtnM.EBtnKind.BTN_DELETE
        Me.btnDelete.Location = New System.Drawing.Point(180, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(60, 24)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete"
        '
        'btnAdd
        '
        Me.btnAdd.BtnKind = TComBtnM.EBtnKind.BTN_ADD
        Me.btnAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 24)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "Add"
        '
        'btnEdit
        '
        Me.btnEdit.BtnKind = TComBtnM.EBtnKind.BTN_EDIT
        Me.btnEdit.Location = New System.Drawing.Point(60, 0)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(60, 24)
        Me.btnEdit.TabIndex = 5
        Me.btnEdit.Text = "Edit"
        '
        'TComBtnpnl04
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnEdit)
        Me.Name = "TComBtnpnl04"
        Me.Size = New System.Drawing.Size(245, 27)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnCopy As TComBtnM
    Private WithEvents btnDelete As TComBtnM
    Private WithEvents btnAdd As TComBtnM
    Private WithEvents btnEdit As TComBtnM

End Class
