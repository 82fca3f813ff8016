''' <summary>
''' MDI child list of model information entries (CComMdlViewInfoList), such as check results,
''' search hits or command output. Double-clicking a line shows the entry's target.
''' </summary>
Public Class FComListView
    Inherits FBase

    Public Enum EViewMode
        ''' <summary>Message only.</summary>
        MSG
        ''' <summary>Name, kind and message.</summary>
        NM_KIND_MSG
    End Enum

    Private m_eViewMode As EViewMode = EViewMode.MSG
    Public Property ViewMode() As EViewMode
        Get
            Return m_eViewMode
        End Get
        Set(ByVal value As EViewMode)
            m_eViewMode = value
        End Set
    End Property

    ''' <summary>
    ''' The columns follow ViewMode, which the caller sets before ViewData.
    ''' </summary>
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()
        With lvwInfo.Columns
            .Clear()
            If m_eViewMode = EViewMode.NM_KIND_MSG Then
                .Add(Mdl.CWordRes.Inst.NM(), 200)
                .Add(CComWordRes.Inst.KIND(), 100)
                .Add("Message", 400)
            Else
                .Add("Message", 700)
            End If
        End With
    End Sub

    ''' <summary>
    ''' One line per entry; the entry itself is kept in the line's Tag.
    ''' </summary>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        MyBase.pSetDataInfoToForm(v_oData)
        Dim lstInfo As CComMdlViewInfoList = CType(v_oData, CComMdlViewInfoList)

        lvwInfo.BeginUpdate()
        lvwInfo.Items.Clear()
        For i As Integer = 0 To lstInfo.Count - 1
            Dim oInfo As IComViewListInfo = lstInfo.GetInfo(i)
            Dim oItem As ListViewItem
            If m_eViewMode = EViewMode.NM_KIND_MSG Then
                oItem = New ListViewItem(New String() {oInfo.Nm, oInfo.Kind, oInfo.Msg})
            Else
                oItem = New ListViewItem(oInfo.Msg)
            End If
            oItem.Tag = oInfo
            lvwInfo.Items.Add(oItem)
        Next
        lvwInfo.EndUpdate()
    End Sub

    Private Sub lvwInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwInfo.DoubleClick
        If lvwInfo.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        CType(lvwInfo.SelectedItems(0).Tag, IComViewListInfo).ViewTarget()
    End Sub

End Class
