' Offers pop-up completion menus for a code-editing panel. A keyed list holds Search strategy
' objects; Init registers them in a fixed order, and SetUsedDt then hands them the data, event,
' group and standard-element lists. ChkKeyWordAndMakeMenu picks the first search whose trigger
' characters match and that fills the shared menu, and ShowMenu pops that menu over the panel,
' remembering the panel and search for the click handler, which passes the chosen item back to the
' panel.
Option Explicit On

Imports Util
Imports Models.Mdl

Public Class CComMnuGrpSelection

    ''' <summary>
    ''' Base for one kind of completion: a subclass decides which character pair opens its menu,
    ''' fills the menu for a keyword and gives the text to insert; the overridable flags answer
    ''' False unless overridden.
    ''' </summary>
    Public MustInherit Class Search

        Public MustOverride Function IsSelectionSwitch(ByVal v_cCurChar As Char, ByVal v_cPreChar As Char) As Boolean

        Public MustOverride Function GetInsertText(ByVal v_sMenuKey As String, ByVal v_oMenuTag As Object) As String

        Protected Sub New()

        End Sub
        Public Overridable Function ReplaceKeyWord() As Boolean
            Return False
        End Function
        Public Overridable Function NoMenu() As Boolean
            Return False
        End Function
        Public Overridable Function HasSelectedDataMenu() As Boolean
            Return False
        End Function
        Public MustOverride Function ChkKeyWordAndMakeMenu(ByVal v_sKeyWord As String _
                                                            , ByVal v_sFromKeyWord As String _
                                                            , ByVal v_mnuMenu As CMnu) As Boolean

        Public Overridable Function InsertToSamePos() As Boolean
            Return False
        End Function

    End Class

    WithEvents m_mnuSelection As New CMnu

    ''' <summary>
    ''' Entries are Search objects keyed by the names given in Init; list order is the order in
    ''' which ChkKeyWordAndMakeMenu tries them.
    ''' </summary>
    Private m_lstSearchList As New CList ' CComMnuGrpSelection.Search

    Private m_pnlTargetPanel As TComMdlCodeEdit

    Event MenuClick(ByVal v_sMenuItem As String _
                    , ByVal v_oTag As Object _
                    , ByVal v_oSearch As CComMnuGrpSelection.Search)

    Public Sub Init()
        m_lstSearchList.Clear()
        AddSearchTarget(New CComExtModuleSearch(), "ExtModule")
        AddSearchTarget(New CComCodeSupport(), "support")
        AddSearchTarget(New CComDtCnstSearch(), "cnst")
        AddSearchTarget(New CComGrpDtSelection(), "grp")
        AddSearchTarget(New CComStdStateSearch, "std")
    End Sub

    ''' <summary>
    ''' Needs Init to have run, since the lookups expect the "grp", "cnst" and "std" entries; the
    ''' constant search receives data, event and group lists, the group search only groups.
    ''' </summary>
    Public Sub SetUsedDt(ByVal v_oUsedDt As Models.Mdl.Sb.CUsedDt)
        Dim lvsGrpList As CComGrpDtSelection = CType(GetTarget("grp"), CComGrpDtSelection)
        Dim lvsCnstList As CComDtCnstSearch = CType(GetTarget("cnst"), CComDtCnstSearch)
        Dim lvsStdList As CComStdStateSearch = CType(GetTarget("std"), CComStdStateSearch)

        lvsCnstList.SetSeachDtList(v_oUsedDt.DtList)
        lvsCnstList.SetSeachEventList(v_oUsedDt.EvList)


        lvsCnstList.SetGrpList(v_oUsedDt.GrpList)
        lvsGrpList.SetGrpList(v_oUsedDt.GrpList)

        lvsStdList.SetStdList(v_oUsedDt.StdElmList)
    End Sub

    Public Sub AddSearchTarget(ByVal v_oTarget As Search, ByVal v_sKey As String)
        m_lstSearchList.Add(v_oTarget, v_sKey)
    End Sub
    Public Function GetTarget(ByVal v_sKey As String) As Search
        Return CType(m_lstSearchList(v_sKey), Search)
    End Function

    Public Sub Clear()
        m_mnuSelection.ClearMenu()
    End Sub

    ''' <summary>
    ''' Uses a search chosen by the caller, skipping the trigger-character test, and passes the
    ''' keyword as both keyword and keyword-with-prefix.
    ''' </summary>
    Public Function MakeMenu(ByVal v_oSearch As Search, ByVal v_sKeyWord As String) As Boolean
        m_mnuSelection.ClearMenu()

        If v_oSearch.ChkKeyWordAndMakeMenu(v_sKeyWord, v_sKeyWord, m_mnuSelection) = True Then
            Return True
        End If

        Return False
    End Function


    '=========
    ' Return Selected Search Object
    '
    Public Function ChkKeyWordAndMakeMenu(ByVal v_sKeyword As String _
                                    , ByVal v_sKeywordWithPreWord As String _
                                    , ByVal v_cKeyChar As Char _
                                    , ByVal v_cPreChar As Char) As Search
        ' The menu is cleared once before the loop; the first matching search that reports success
        ' is returned, so of two matching searches the one registered earlier wins.
        m_mnuSelection.ClearMenu()

        For lw_l As Int32 = 0 To m_lstSearchList.Count - 1
            With CType(m_lstSearchList(lw_l), Search)
                If .IsSelectionSwitch(v_cKeyChar, v_cPreChar) = True Then
                    If .ChkKeyWordAndMakeMenu(v_sKeyword, v_sKeywordWithPreWord, m_mnuSelection) = True Then
                        Return CType(m_lstSearchList(lw_l), Search)
                    End If
                End If
            End With
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' The panel must be a TComMdlCodeEdit for the cast; the search kept in SubInfo is what the
    ''' click handler passes back.
    ''' </summary>
    Public Sub ShowMenu(ByVal v_oSearch As Search, ByVal v_oPanel As TComCtrlDef, ByVal v_pntPos As Point)
        m_pnlTargetPanel = CType(v_oPanel, TComMdlCodeEdit)

        m_mnuSelection.ShowMenu(v_oPanel, v_pntPos.X, v_pntPos.Y)

        m_mnuSelection.SubInfo = v_oSearch
    End Sub

    Private Sub m_mnuSelection_MenuClick(ByVal v_sMenuItem As String, ByVal v_oTag As Object) Handles m_mnuSelection.MenuClick
        m_pnlTargetPanel.SetSelectionMenuItem(v_sMenuItem _
                                            , v_oTag _
                                            , CType(m_mnuSelection.SubInfo, CComMnuGrpSelection.Search))
    End Sub

    Public Function ChkSwitch(ByVal v_cKeyChar As Char _
                            , ByVal v_cPreChar As Char) As Boolean
        For lw_l As Int32 = 0 To m_lstSearchList.Count - 1
            If CType(m_lstSearchList(lw_l), Search).IsSelectionSwitch(v_cKeyChar, v_cPreChar) = True Then
                Return True
            End If
        Next

        Return False
    End Function



End Class

Public Class CComGrpDtSelection
    Inherits CComMnuGrpSelection.Search

    ''' <summary>
    ''' SetGrpList clears this copy and re-adds each element, so a later call replaces rather than
    ''' merges.
    ''' </summary>
    Private m_acsGrpList As New Mdl.Worker.Dt.CDtList

    Public Sub SetGrpList(ByVal v_acsList As CBaseList)
        m_acsGrpList.ClearRec()
        With v_acsList
            For lw_l As Int32 = 0 To .Count - 1
                Dim lw_oDt As Mdl.Worker.Dt.CDtBase = CType(.GetElm(lw_l), Mdl.Worker.Dt.CDtBase)
                m_acsGrpList.AddRec(lw_oDt)
            Next
        End With
    End Sub

    Public Overrides Function IsSelectionSwitch(ByVal v_cCurChar As Char _
                                            , ByVal v_cPreChar As Char) As Boolean
        ' Triggers on a dot typed right after a letter, digit or closing bracket, e.g. "grp1." or
        ' "x]."; a dot after a space does not.
        If v_cCurChar = "." AndAlso (Char.IsLetterOrDigit(v_cPreChar) Or v_cPreChar = "]") Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function ChkKeyWordAndMakeMenu(ByVal v_sKeyWord As String _
                                                        , ByVal v_sFromKeyWord As String _
                                                        , ByVal v_mnuMenu As CMnu) As Boolean

        ' The keyword is a group name; an unknown name returns False, so the caller's loop moves
        ' on to the next search.
        Dim lw_oDt As Mdl.Worker.Dt.CDt = CType(m_acsGrpList.GetElmByNm(v_sKeyWord), Mdl.Worker.Dt.CDt)
        If IsNothing(lw_oDt) = True Then
            Return False
        End If

        With lw_oDt.DtList
            For lw_l As Int32 = 0 To .Count - 1
                Dim lw_oElm As CBaseElm = .GetElm(lw_l)

                With lw_oElm
                    ' Titles show name and description, e.g. Nm "speed" with Dscn "motor" gives
                    ' "speed (motor)"; the element is the tag. A group without members still
                    ' returns True.
                    Dim lw_sNm As String = .Nm & " (" & .Dscn & ")"
                    v_mnuMenu.AddMenu("", lw_sNm, .Key, lw_oElm)
                End With
            Next
        End With

        Return True

    End Function


    Public Overrides Function GetInsertText(ByVal v_sMenuKey As String _
                                        , ByVal v_oMenuTag As Object) As String

        ' The tag is the element stored when the menu was built, so the inserted text is the bare
        ' name without the description.
        Dim lw_oDt As CBaseElm = CType(v_oMenuTag, CBaseElm)
        Return lw_oDt.Nm

    End Function


    Public Overrides Function HasSelectedDataMenu() As Boolean
        Return True

    End Function

End Class
