<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionCondProc
    Inherits TActionBase

    'Component overrides dispose to clean up the component list.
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
        Me.spltBase = New System.Windows.Forms.SplitContainer
        Me.spltBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltBase
        '
        Me.spltBase.Location = New System.Drawing.Point(5, 5)
        Me.spltBase.Name = "spltBase"
        Me.spltBase.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.spltBase.Size = New System.Drawing.Size(239, 117)
        Me.spltBase.Panel1MinSize = 1
        Me.spltBase.Panel2MinSize = 1
        Me.spltBase.SplitterDistance = 33
        Me.spltBase.TabIndex = 0
        '
        'TLogicExpGeneralElmIf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltBase)
        Me.Name = "TLogicExpGeneralElmIf"
        Me.Size = New System.Drawing.Size(258, 129)
        Me.spltBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents spltBase As System.Windows.Forms.SplitContainer
    Private WithEvents m_pnlCondElm As TSubActionCondElmBase
    Private WithEvents m_pnlProcElm As TActionBase

End Class
