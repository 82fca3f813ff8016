' Lists the elements of a model list by title, with each element itself as the item's data, and
' can skip invalid elements.
Imports Util.CLogMgr

Public Class TComCmbRec


    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Cmb.Rec")
    Private m_acsMdlList As Mdl.CBaseList
    Private m_bValidOnly As Boolean = False

    Public Sub InitCmb(ByVal v_mdlDtAcs As Mdl.CBaseList)
        ' The one-argument form lists only valid elements.
        InitCmb(v_mdlDtAcs, True)
    End Sub

    Public Sub InitCmb(ByVal v_mdlDtAcs As Mdl.CBaseList, _
        ByVal v_bValidOnly As Boolean)

        m_bValidOnly = v_bValidOnly

        m_acsMdlList = v_mdlDtAcs

        UpdateView()
    End Sub

    Public Sub UpdateView()
        ' The current choice is saved before the rebuild and set again after AddEnd, and the
        ' rebuild runs between AddBegin and AddEnd, so the refill raises no selection events.
        Dim oCurData As Object = SelectedData
        AddBegin()
        Clear()
        If IsNothing(m_acsMdlList) Then
            AddEnd()
            Exit Sub
        End If
        If m_acsMdlList.Count > 0 Then
            If HasBlankItem Then
                AddData(Nothing, "")
            End If
        End If
        With m_acsMdlList
            For ii As Integer = 0 To .Count - 1
                Dim oDtItm As Mdl.CBaseElm = .GetElm(ii)
                If m_bValidOnly Then
                    If Not oDtItm.IsInvalid Then
                        AddData(oDtItm, oDtItm.Title)
                    End If
                Else
                    AddData(oDtItm, oDtItm.Title)
                End If
            Next
        End With
        AddEnd()
        SelectedData = oCurData
    End Sub
End Class
