' Fills a radio-button group with the key/title values that CMainCtrl.GetSelectionDt returns for a
' chosen enum category. Existing entries are cleared first.
Imports Util
Imports Util.CLogMgr

Partial Public Class TComRdoEnum
    Inherits TComRdoSelect

    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.RdoGrp")

    Public Enum EEnumKind
        DEFINE_MODE = 0
        AND_OR = 1
        PORTDT_DISP_KIND = 2
        OUTER_DT_DEF_MODE = 3
        INNER_DT_DEF_MODE = 4
    End Enum

    Public Sub SetSelectData(ByVal v_eEnumKind As EEnumKind)
        Dim eSelDtClass As CComEnumValue.EEnumKind
        Dim aryExclude() As Integer = {}
        Dim lstNml As CList
        Dim oNml As CComEnumValue.EnumVal

        Me.Clear()

        ' PORTDT_DISP_KIND has no case here, so it leaves eSelDtClass at Nothing, which for an
        ' enum is its zero value.
        eSelDtClass = Nothing
        Select Case v_eEnumKind
            Case EEnumKind.DEFINE_MODE
                eSelDtClass = CComEnumValue.EEnumKind.DEFINE_MODE
            Case EEnumKind.AND_OR
                eSelDtClass = CComEnumValue.EEnumKind.AND_OR
            Case EEnumKind.OUTER_DT_DEF_MODE
                eSelDtClass = CComEnumValue.EEnumKind.OUTER_DT_DEF_MODE
            Case EEnumKind.INNER_DT_DEF_MODE
                eSelDtClass = CComEnumValue.EEnumKind.INNER_DT_DEF_MODE
        End Select

        lstNml = CMainCtrl.GetSelectionDt(eSelDtClass)
        ' A Nothing list leaves the group empty after Clear; otherwise the additions are bracketed
        ' by AddBegin and AddEnd.
        If Not IsNothing(lstNml) Then
            Me.AddBegin()
            With lstNml
                For idx As Integer = 0 To .Count - 1
                    oNml = CType(.Item(idx), CComEnumValue.EnumVal)
                    ' Keys found in aryExclude are skipped, and with an empty array every value is
                    ' added in list order.
                    If aryExclude.Length > 0 Then
                        Dim bInCludeOk As Boolean = False

                        For idx2 As Integer = 0 To aryExclude.Length - 1
                            If oNml.Key = aryExclude(idx2) Then
                                bInCludeOk = True
                                Exit For
                            End If
                        Next
                        If bInCludeOk = False Then
                            Me.AddData(oNml.Key, oNml.Title)
                        End If
                    Else
                        Me.AddData(oNml.Key, oNml.Title)
                    End If
                Next
            End With
            Me.AddEnd()
        End If
    End Sub
End Class
