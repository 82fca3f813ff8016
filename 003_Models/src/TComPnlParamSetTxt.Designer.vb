<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComPnlParamSetTxt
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
        Me.txtVal = New Models.TComTxtSngl()
        Me.SuspendLayout()
        '
        'txtVal
        '
        Me.txtVal.BackColor = System.Drawing.Color.Transparent
        Me.txtVal.Location = New System.Drawing.Point(110, 0)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(122, 20)
        Me.txtVal.TabIndex = 1
        Me.txtVal.Text = "value"
        Me.txtVal.TextBackColor = System.Drawing.SystemColors.Window
        Me.txtVal.TextKind = Models.TComTxtSngl.ETextKind.CODE_VAL
        Me.txtVal.Val = "value"
        '
        'TComPnlParamSetTxt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtVal)
        Me.Name = "TComPnlParamSetTxt"
        Me.Size = New System.Drawing.Size(377, 20)
        Me.Controls.SetChildIndex(Me.txtVal, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtVal As TComTxtSngl
End Class
