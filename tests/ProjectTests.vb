Imports Models

Public Class ProjectTests

    <Fact>
    Public Sub Probe()
        Dim frm As Main.FMain = MainForm()
        Dim lst = WithDialogs(Sub() MenuPath(CMainMnuRes.Inst.FILE, CMainMnuRes.Inst.NEW_PROJECT).PerformClick(), DialogResult.Cancel,
                              Sub(f)
                                  IO.File.AppendAllText("/tmp/hprj/probe.txt", f.GetType().FullName & vbLf)
                                  Dump(f, "")
                                  f.DialogResult = DialogResult.Cancel
                              End Sub)
        IO.File.AppendAllText("/tmp/hprj/probe.txt", String.Join(vbLf, lst))
    End Sub

    Private Sub Dump(c As Control, ind As String)
        For Each cc As Control In c.Controls
            IO.File.AppendAllText("/tmp/hprj/probe.txt", ind & cc.GetType().FullName & " " & cc.Name & " [" & cc.Text & "]" & vbLf)
            Dump(cc, ind & "  ")
        Next
    End Sub
End Class
