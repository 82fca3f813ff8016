<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComGrdRec
    Inherits TComCtrlDef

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
        Me.grdList = New Models.TComGrdDef()
        Me.SuspendLayout()
        '
        'grdList
        '
        Me.grdList.ClmCnt = 0
        Me.grdList.Location = New System.Drawing.Point(0, 0)
        Me.grdList.Name = "grdList"
        Me.grdList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
        Me.grdList.RowCnt = 0
        Me.grdList.Size = New System.Drawing.Size(84, 72)
        Me.grdList.TabIndex = 0
        '
        'TComGrdRec
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.grdList)
        Me.Name = "TComGrdRec"
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents grdList As TComGrdDef
End Class
