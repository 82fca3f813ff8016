''' <summary>
''' Zoom selector of the charts: a choice of scales in percent; a new choice is reported through
''' ScaleChanged.
''' </summary>
Public Class TPnlComZoom

    Public Event ScaleChanged(ByVal v_iPercent As Integer)

    ''' <summary>
    ''' The scales offered, in percent; 100 is the chart's own size.
    ''' </summary>
    Private Shared ReadOnly ms_iaScale() As Integer = {25, 50, 75, 100, 150, 200}

    ''' <summary>
    ''' Set while Init fills the list, so the initial 100% is not reported.
    ''' </summary>
    Private m_bNoEvent As Boolean = False

    ''' <summary>
    ''' Fills the scale list and selects 100%.
    ''' </summary>
    Public Overrides Sub Init()
        MyBase.Init()
        m_bNoEvent = True
        With cmbScale
            .Items.Clear()
            For Each iScale As Integer In ms_iaScale
                .Items.Add(iScale)
            Next
            .SelectedItem = 100
        End With
        m_bNoEvent = False
    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        lblZoom.Text = CComWordRes.Inst.ZOOM()
    End Sub

    Private Sub cmbScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbScale.SelectedIndexChanged
        If m_bNoEvent OrElse cmbScale.SelectedIndex < 0 Then
            Exit Sub
        End If
        RaiseEvent ScaleChanged(CInt(cmbScale.SelectedItem))
    End Sub

End Class
