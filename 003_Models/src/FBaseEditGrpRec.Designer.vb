<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseEditGrpRec
  Inherits FBaseEditRec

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
    Me.grdList = New Models.TComGrdRecList()
    Me.pnlEditBtn = New Models.TComBtnpnl04()
    Me.SuspendLayout()
    '
    'grdList
    '
    Me.grdList.CanDragDrop = False
    Me.grdList.ClmCnt = 7
    Me.grdList.GridEditMode = Models.TComGrdDef.EGridEditMode.READ_ONLY
    Me.grdList.Location = New System.Drawing.Point(6, 58)
    Me.grdList.MdlKind = Models.Mdl.CCtlr.EMdlKind.IO_DT_STORE
    Me.grdList.Name = "grdList"
    Me.grdList.RowCnt = 0
    Me.grdList.Size = New System.Drawing.Size(442, 116)
    Me.grdList.TabIndex = 108
    Me.grdList.TextBackColor = System.Drawing.SystemColors.Control
    Me.grdList.Val = ""
    '
    'pnlEditBtn
    '
    Me.pnlEditBtn.Location = New System.Drawing.Point(206, 28)
    Me.pnlEditBtn.Name = "pnlEditBtn"
    Me.pnlEditBtn.Size = New System.Drawing.Size(242, 20)
    Me.pnlEditBtn.TabIndex = 109
    Me.pnlEditBtn.TextBackColor = System.Drawing.SystemColors.Control
    Me.pnlEditBtn.Val = ""
    '
    'FBaseEditGrpRec
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
    Me.ClientSize = New System.Drawing.Size(455, 180)
    Me.Controls.Add(Me.pnlEditBtn)
    Me.Controls.Add(Me.grdList)
    Me.Name = "FBaseEditGrpRec"
    Me.Text = "Data Group"
    Me.Controls.SetChildIndex(Me.grdList, 0)
    Me.Controls.SetChildIndex(Me.pnlEditBtn, 0)
    Me.Controls.SetChildIndex(Me.bpnlOkCn, 0)
    Me.ResumeLayout(False)

  End Sub
  Protected WithEvents grdList As Models.TComGrdRecList
  Protected WithEvents pnlEditBtn As TComBtnpnl04
End Class
