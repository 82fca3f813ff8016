<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TActionMultiCondProcBase
    ''' <summary> 
    ''' 必要なデザイナー変数です。
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary> 
    ''' 使用されているすべてのリソースをクリーンアップします。
    ''' </summary>
    ''' <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (Not components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Windows フォーム デザイナで生成されたコード"

    ''' <summary> 
    ''' デザイナー サポートに必要なメソッドです。このメソッドの内容を
    ''' コード エディタで変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    pnlCtlTbl = New Models.Misc.CtlPanel.Tbl.TPanelTbl
    Me.SuspendLayout()
    '
    'pnlCtlTbl
    '
    pnlCtlTbl.AutoScroll = True
    pnlCtlTbl.Location = New System.Drawing.Point(0, 0)
    pnlCtlTbl.Name = "pnlCtlTbl"
    pnlCtlTbl.Size = New System.Drawing.Size(282, 132)
    pnlCtlTbl.TabIndex = 1
    '
    'TLogicExpElmMultipleCondProc
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.pnlCtlTbl)
    Me.Name = "TLogicExpElmMultipleCondProc"
    Me.Size = New System.Drawing.Size(301, 147)
    Me.ResumeLayout(False)

End Sub
#End Region

    Protected WithEvents _
    pnlCtlTbl As Models.Misc.CtlPanel.Tbl.TPanelTbl

End Class
