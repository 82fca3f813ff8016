<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlParamSetRdo
    Inherits TComPnlParamSetBase

    'Form overrides dispose to clean up the component list.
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
        Me.rdoVal = New Models.TComRdoSelect()
        Me.SuspendLayout()
        '
        'rdoVal
        '
        Me.rdoVal.LayoutMode = Models.TComRdoSelect.ELayout.Horizontal
        Me.rdoVal.Location = New System.Drawing.Point(110, 2)
        Me.rdoVal.Name = "rdoVal"
        Me.rdoVal.SelectedData = Nothing
        Me.rdoVal.SelectedIndex = -1
        Me.rdoVal.SelectedKey = ""
        Me.rdoVal.Size = New System.Drawing.Size(96, 52)
        Me.rdoVal.TabIndex = 3
        Me.rdoVal.Title = ""
        Me.rdoVal.ViewMode = Models.TComRdoSelect.EViewMode.RDO
        '
        'TComPnlParamSetRdo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.rdoVal)
        Me.Name = "TPfPnlConfItemEditRdo"
        Me.Size = New System.Drawing.Size(322, 58)
        Me.Controls.SetChildIndex(Me.rdoVal, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdoVal As TComRdoSelect
End Class
