''' <summary>
''' Displays the string passed to SetData in pnlCode and resizes that panel to fill the client area.
''' </summary>
Public Class FrmCodeView
    Inherits FBase

    Public Overrides Sub SetData( v_oData As Object )
        MyBase.SetData(v_oData)

        Dim sData As String = CType(v_oData, String)

        pnlCode.Text = sData
    End Sub

    Private Sub FrmCodeView_Resize( sender As Object, _
            e As EventArgs ) Handles Me.Resize
        pnlCode.Size = Me.ClientSize
    End Sub
End Class
