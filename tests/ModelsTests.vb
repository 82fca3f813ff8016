Imports Models
Imports Models.Mdl.Behavior

''' <summary>
''' FBaseEdit's rule for closing a modified editor, on the component editor opened from the model
''' manager.
''' </summary>
Public Class ModelsTests

    <Fact>
    Public Sub FrmComponent_ModifiedCloseAsksCancelKeepsNoDiscardsYesUpdates()
        NewPrj()
        ' This is the first component under the first folder of NewPrj's project.
        Dim nd As TreeNode = Tree().Nodes(0).Nodes(0).Nodes(0)
        Dim comp As CComponent = CType(nd.Tag, CComponent)
        ' The editor is opened from the tree's Edit menu and read back from the component's
        ' EditingForm, so each call gives a new form.
        Dim fnOpen As Func(Of FBaseEdit) = Function()
                                               TreeMenu(nd, CComMnu.EMenu.EDIT)
                                               Return comp.EditingForm
                                           End Function
        Dim frm As FBaseEdit = fnOpen()
        Assert.IsType(Of FrmComponent)(frm)

        ' Unmodified: closes without a question.
        Assert.Empty(WithDialogs(Sub() frm.Close(), DialogResult.Cancel))
        Assert.True(frm.IsDisposed)

        frm = fnOpen()
        frm.Controls.Find("txtNameSpace", True).Single().Text = "ns_edit"
        Dim lstSeen As List(Of String) = WithDialogs(Sub() frm.Close(), DialogResult.Cancel)
        Assert.Contains(CComMsgRes.DATA_MODIFIED, lstSeen.Single())
        Assert.False(frm.IsDisposed)

        ' No discards the edit, so the component's namespace stays empty.
        WithDialogs(Sub() frm.Close(), DialogResult.No)
        Assert.True(frm.IsDisposed)
        Assert.Equal("", comp.NameSpace_)

        frm = fnOpen()
        frm.Controls.Find("txtNameSpace", True).Single().Text = "ns_edit"
        WithDialogs(Sub() frm.Close(), DialogResult.Yes)
        Assert.True(frm.IsDisposed)
        Assert.Equal("ns_edit", comp.NameSpace_)
        ' Yes also writes the component's contents file at ContsPath.
        Assert.Contains("ns_edit", IO.File.ReadAllText(comp.ContsPath.Replace("\"c, "/"c)))
        ClosePrj()
    End Sub

End Class
