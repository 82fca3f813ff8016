<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBaseEditEffectorList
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Text = "FrmBaseEditParamMacroRec"
    End Sub

    Protected m_tabParamSelect As TabPage
    Protected m_tabParamCreate As TabPage
    Protected m_tabMacro As TabPage

    Protected WithEvents m_pnlSettingsList As TComPnlSettigsList
    Protected WithEvents m_pnlModifierList As TComPnlModifierList
    Protected m_pnlReplacerList As TComReplacerList

    Private m_mnuParamFormulaAdd As New CComMnuMakeFormula

    Private WithEvents m_mnuParamCopy As New CComMnuModifier
End Class
