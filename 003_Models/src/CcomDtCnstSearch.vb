' Offers constant values as completions for data items. When a space follows <, = or >, the typed
' name is looked up first in the data list and then among the members of group items, and that
' item's value list fills the menu with "Nm (Dscn)" entries. Picking an entry inserts its FullNm.
' Nothing is offered until one of the Set methods has run and set the ready flag.
Imports Models.Mdl
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Dt
Imports Models.Mdl.Worker.Dt.CEnum
Imports Util

Public Class CComDtCnstSearch
    Inherits CComMnuGrpSelection.Search

    ''' <summary>
    ''' Chooses how GetInsertText turns a menu tag into text; the shown code only ever sets DT.
    ''' </summary>
    Private Enum EDtKind
        DT
        EVNT
    End Enum

    Private m_acsDtList As New CBaseList
    Private m_acsGrpDtList As New CBaseList
    Private m_acsConstList As CIoValAcs
    Private m_acsEventList As CBaseList
    Private m_eDtKind As EDtKind = EDtKind.DT
    ''' <summary>
    ''' Stays False until any Set method runs; until then, the switch check and menu building both
    ''' return False.
    ''' </summary>
    Private m_bReady As Boolean = False
    Public Sub New()
    End Sub
    Public Sub SetSeachDtList(ByVal v_acsList As CBaseList)
        m_acsDtList = v_acsList
        m_bReady = True
    End Sub
    Public Sub SetSeachEventList(ByVal v_acsList As CBaseList)
        m_acsEventList = v_acsList
        m_bReady = True
    End Sub
    Public Sub SetGrpList(ByVal v_acsList As CBaseList)
        ' Rebuilt from scratch on each call. Every element must be a CDt, and the members of its
        ' DtList are flattened into one list for name lookup.
        m_acsGrpDtList.ClearRec()
        With v_acsList
            For li As Integer = 0 To .Count - 1
                Dim subDtList = CType(.GetElm(li), CDt).DtList
                With subDtList
                    For sli As Integer = 0 To .Count - 1
                        m_acsGrpDtList.AddRecWithKeychk(.GetElm(sli))
                    Next
                End With
            Next
        End With
        m_bReady = True
    End Sub
    Public Overrides Function IsSelectionSwitch(ByVal v_cCurChar As Char, ByVal v_cPreChar As Char) As Boolean
        If m_bReady = False Then
            Return False
        End If
        '前が項目だったら(選択肢切り替え)
        If v_cCurChar = " " Then
            ' For example, typing a space after "=" in "a =" returns True, while a space after "b"
            ' in "a b" returns False.
            Select Case v_cPreChar
                Case "<", "=", ">"
                    Return True
                Case Else
                    Return False
            End Select
        End If

        Return False
    End Function
    Public Overrides Function ChkKeyWordAndMakeMenu(ByVal v_sKeyWord As String, ByVal v_sFromKeyWord As String, ByVal v_mnuMenu As CMnu) As Boolean
        If m_bReady = False Then
            Return False
        End If
        m_acsConstList = pGetAcsList(v_sKeyWord)

        If IsNothing(m_acsConstList) = False Then
            With m_acsConstList
                For li As Integer = 0 To .Count - 1
                    Dim recInfo = .GetElm(li)
                    With recInfo
                        ' The whole value record is kept as the menu tag; GetInsertText later
                        ' casts it to CIoValInf to get FullNm.
                        v_mnuMenu.AddMenu("", .Nm & " (" & .Dscn & ")", .Key, recInfo)
                    End With
                Next
            End With

            m_eDtKind = EDtKind.DT

            Return True
        End If
        Return False
    End Function
    Public Overrides Function GetInsertText(ByVal v_sMenuKey As String, ByVal v_oMenuTag As Object) As String
        Select Case m_eDtKind
            Case EDtKind.DT
                Return CType(v_oMenuTag, CIoValInf).FullNm

            Case EDtKind.EVNT
                Return v_oMenuTag.ToString()

            Case Else
                Return ""

        End Select
    End Function

    Private Function pGetAcsList(ByVal v_sKeyNm As String) As CBaseList
        Dim sKeyNm As String = v_sKeyNm
        ' A qualified name such as "Obj.Speed" is cut to its last segment, "Speed", before lookup.
        If sKeyNm.IndexOf(".") >= 0 Then
            Dim asKeyName() As String = sKeyNm.Split(".")
            sKeyNm = asKeyName(asKeyName.Length - 1)
        End If

        Dim recDt As CDt = m_acsDtList.GetElmByNm(sKeyNm)
        If IsNothing(recDt) = False Then
            ' A group item itself offers no constants, even though its members can be found
            ' through the group list.
            If recDt.IsGrp = True Then
                Return Nothing
            End If
        Else
            'グループメンバーだったら
            recDt = m_acsGrpDtList.GetElmByNm(sKeyNm)
            If IsNothing(recDt) Then
                Return Nothing
            End If
        End If

        'それ以外は定数をチェック
        If IsNothing(recDt.ValGrp) Then
            Return Nothing
        End If
        ' An empty value list is treated like a missing one, so no empty menu is shown and
        ' ChkKeyWordAndMakeMenu returns False.
        If recDt.ValGrp.ValList.Count = 0 Then
            Return Nothing
        End If

        Return recDt.ValGrp.ValList
    End Function
End Class
