Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FComFormulaHelp
    Inherits Models.FBaseHelp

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
        Me.SuspendLayout()
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(184, 2)
        Me.txtTitle.Size = New System.Drawing.Size(141, 18)
        Me.txtTitle.Text = "How to set the formula"
        Me.txtTitle.Val = "How to set the formula"
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(4, 24)
        Me.txtData.Size = New System.Drawing.Size(512, 352)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(456, 2)
        Me.btnOk.Size = New System.Drawing.Size(60, 20)
        '
        'FComParamFormulaHelp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(521, 380)
        Me.Name = "FComParamFormulaHelp"
        Me.Text = "How to set the formula"
        Me.Title = "How to set the formula"
        Me.ResumeLayout(False)

    End Sub
End Class
