#Region " TPanelTblElm.Designer "

Namespace Misc.CtlPanel.Tbl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TPanelTblElm
    Inherits Util.TCtrlBase

    'Control reemplaza al método Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador.  No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    End Sub

End Class
End Namespace
#End Region
