<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TComRdoSelect
    Inherits TComCtrlDef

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
        Me.grpRdo = New Models.TComGrpDef(Me.components)
        Me.rdoDef = New Models.TComRdoDef()
        Me.grpRdo.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRdo
        '
        Me.grpRdo.Controls.Add(Me.rdoDef)
        Me.grpRdo.Location = New System.Drawing.Point(0, 0)
        Me.grpRdo.Name = "grpRdo"
        Me.grpRdo.Size = New System.Drawing.Size(150, 144)
        Me.grpRdo.TabIndex = 0
        Me.grpRdo.TabStop = False
        '
        'rdoDef
        '
        Me.rdoDef.AutoSize = True
        Me.rdoDef.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoDef.Location = New System.Drawing.Point(10, 15)
        Me.rdoDef.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoDef.Name = "rdoDef"
        Me.rdoDef.Size = New System.Drawing.Size(61, 16)
        Me.rdoDef.TabIndex = 0
        Me.rdoDef.TabStop = True
        Me.rdoDef.Text = "DefRdo"
        Me.rdoDef.UseVisualStyleBackColor = True
        Me.rdoDef.Visible = False
        '
        'CtlComRdoSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.grpRdo)
        Me.Name = "CtlComRdoSelect"
        Me.grpRdo.ResumeLayout(False)
        Me.grpRdo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents grpRdo As TComGrpDef
    Protected WithEvents rdoDef As TComRdoDef
End Class
