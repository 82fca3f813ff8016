' Fills a combo column's drop-down from a CValSelection list and converts between the displayed
' titles and the values behind them through that same stored list. SetItem must be called first,
' since GetVal and GetTitle read the list it stores.
Imports Util
'*******************************************************************************
'
'       Grid cells (Combo) functions
'
'*******************************************************************************
Public Class TComGrdDefComboColumn
    Inherits DataGridViewComboBoxColumn

    Private m_lstDataVal As CValSelection

    Public Sub SetItem(v_lstDataVal As CValSelection)
        m_lstDataVal = v_lstDataVal

        With m_lstDataVal
            ' Titles are appended to any Items already present, so calling SetItem twice lists
            ' each title twice.
            For lc_iCnt As Integer = 0 To .Count - 1
                Dim lc_oVal As CValSelection.ValItem
                lc_oVal = .GetItem(lc_iCnt)
                Items.Add(lc_oVal.Title)
            Next
        End With

    End Sub

    Public Function GetVal(v_sViewNm As String) As Object
        Return m_lstDataVal.GetVal(v_sViewNm)
    End Function

    Public Function GetTitle(v_oVal As Object) As Object
        Dim lc_oVal As CValSelection.ValItem
        lc_oVal = m_lstDataVal.GetItem(v_oVal)
        ' A value with no matching item displays as an empty string.
        If IsNothing(lc_oVal) Then
            Return ""
        Else
            Return lc_oVal.Title
        End If
    End Function

    Public Sub New()

    End Sub
End Class
