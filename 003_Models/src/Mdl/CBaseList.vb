' Keeps an ordered, keyed collection of model elements (CBaseElm) and builds on it lookups by key,
' index, name and description, reordering, copying between lists, loading and saving through XML
' node trees, difference checks for multiple languages, and text search and replace that is passed
' on to each element. Nearly every operation works on the single CList field m_lstMdlList.
' Subclasses supply new keys, new records and node tags by overriding pGetNewKey, pGetNewRec,
' AryDtTabNm and AryDtKind. Edit and search forms are opened through CMainCtrl and held in
' WithEvents fields that clear themselves when the form closes, and IsEditing and IsSearching read
' those fields.
Option Explicit On

Imports System.Windows.Forms
Imports Util
Imports Util.CXml
Imports Util.CLogMgr

Namespace Mdl
''' <summary>
''' The class is both the collection and its own enumerator; see GetEnumerator for what that means
''' for loops.
''' </summary>
Public Class CBaseList
    Implements IEnumerator, IEnumerable

    ''' <summary>
    ''' Each instance fetches one logger from CMainCtrl under a fixed channel name. Several methods
    ''' use it to mark trace entry and exit.
    ''' </summary>
    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Com.Data.Acs")

    '----------------------------
    'ƒŒƒR[ƒhˆê——
    '----------------------------
    Protected m_lstMdlList As CList = New CList
    ''' <summary>
    ''' Holds the keys set by GetMdlKey or SetMdlKey, which GetLinkMdl and GetLinkMdlMulti then
    ''' resolve. It starts as an empty array, so those two methods add nothing until keys are set.
    ''' </summary>
    Private m_saKeyList() As String = New String() {}


    Public ReadOnly Property Count() As Integer
        Get
            ' Reads the count straight from the underlying list, so it changes as soon as records
            ' are added or removed.
            Count = m_lstMdlList.Count
        End Get
    End Property

    '----------------------------
    'ƒŒƒR[ƒhæ“¾
    '----------------------------
    Public Function GetRecByKey(ByVal v_sKey As String) As CBaseElm
        ' An empty key returns Nothing without asking the list.
        If v_sKey.Length = 0 Then
            GetRecByKey = Nothing
            Exit Function
        End If

        ' The keyed lookup is left to CList; what happens on an unknown key depends on CList.Item.
        GetRecByKey = m_lstMdlList.Item(v_sKey)
    End Function
    ''' <summary>
    ''' Returns Nothing for an index out of range instead of throwing. Many loops in this class go
    ''' through here, so their bounds come from Count.
    ''' </summary>
    Public Function GetElm(ByVal v_iIdx As Integer) As CBaseElm

        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        ' Example: with Count = 3, index 2 returns the third element, while index 3 or -1 returns
        ' Nothing. Both branches write the trace-out marker before returning.
        If v_iIdx >= 0 _
         And v_iIdx < m_lstMdlList.Count Then
            m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
            GetElm = m_lstMdlList.Item(v_iIdx)
        Else
            m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
            GetElm = Nothing
        End If

    End Function

    ''' <summary>
    ''' An empty list returns Nothing; otherwise the element at Count - 1 is returned via GetElm.
    ''' </summary>
    Public Function GetLastElm() As CBaseElm
        If Me.Count > 0 Then
            Return GetElm(Me.Count - 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Chooses between matching on Dscn and matching on Nm, so callers can switch the search field
    ''' with a flag.
    ''' </summary>
    Public Function GetElmByNmDscn(ByVal v_sNm As String, ByVal v_bIsDscn As Boolean) As CBaseElm
        If v_bIsDscn Then
            GetElmByNmDscn = GetElmByDscn(v_sNm)
        Else
            GetElmByNmDscn = GetElmByNm(v_sNm)
        End If
    End Function

    ''' <summary>
    ''' Linear scan in list order. With duplicate names the first match wins, and Nothing is
    ''' returned when no element matches.
    ''' </summary>
    Public Function GetElmByNm(ByVal v_sNm As String) As CBaseElm
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Nm = v_sNm Then
                    GetElmByNm = mdlData
                    Exit Function
                End If
            Next
        End With

        GetElmByNm = Nothing
    End Function
    ''' <summary>
    ''' Same first-match scan as GetElmByNm, but compares Dscn.
    ''' </summary>
    Public Function GetElmByDscn(ByVal v_sDscn As String) As CBaseElm
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Dscn = v_sDscn Then
                    GetElmByDscn = mdlData
                    Exit Function
                End If
            Next
        End With

        GetElmByDscn = Nothing
    End Function
    ''' <summary>
    ''' Prefix match on Nm; the first element in list order wins. An empty v_sNm matches the first
    ''' element, because every string starts with the empty string.
    ''' </summary>
    Public Function GetElmByNmStartWith(ByVal v_sNm As String) As CBaseElm

        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Nm.StartsWith(v_sNm) Then
                    GetElmByNmStartWith = mdlData
                    Exit Function
                End If
            Next
        End With

        GetElmByNmStartWith = Nothing
    End Function
    ''' <summary>
    ''' Reverse containment: tests whether the element's Nm, then its Dscn, occurs inside v_sTarget.
    ''' The result follows list order, not the longest match. Example: for the target "total_price
    ''' &gt; 0" with elements "price" and then "total_price", "price" is returned. An element with
    ''' an empty Nm matches any target, because IndexOf("") is 0.
    ''' </summary>
    Public Function GetElmByNmDscnKeyword(ByVal v_sTarget As String) As CBaseElm

        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If v_sTarget.IndexOf(mdlData.Nm) >= 0 Then
                    GetElmByNmDscnKeyword = mdlData
                    Exit Function
                End If
                If v_sTarget.IndexOf(mdlData.Dscn) >= 0 Then
                    GetElmByNmDscnKeyword = mdlData
                    Exit Function
                End If
            Next
        End With

        GetElmByNmDscnKeyword = Nothing
    End Function


    ''' <summary>
    ''' Finds the position by Equals on the element, not by key. Returns -1 when the element is
    ''' absent.
    ''' </summary>
    Public Function GetIdx(ByVal v_mdlData As CBaseElm) As Integer

        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)


        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Equals(v_mdlData) Then
                    m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
                    GetIdx = iCnt
                    Exit Function
                End If
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
        GetIdx = -1

    End Function

    '----------------------------
    'ƒŒƒR[ƒh‘¶Ý”»’è
    '----------------------------
    Public Function ElmExists(ByVal v_sKey As String) As Boolean

        ' Existence by list key only.
        ElmExists = m_lstMdlList.Contains(v_sKey)

    End Function

    Public Function ElmExists(ByVal v_mdlData As CBaseElm) As Boolean

        ' Checks the key the element currently holds. An element whose Key was changed after it
        ' was added is judged by its new key.
        ElmExists = m_lstMdlList.Contains(v_mdlData.Key)

    End Function
    Public Function ElmExistsByObj(ByVal v_mdlData As CBaseElm) As Boolean

        ' Checks by the element object itself, through CList.ContainsByObj, rather than by its
        ' key.
        ElmExistsByObj = m_lstMdlList.ContainsByObj(v_mdlData)

    End Function

    ''' <summary>
    ''' Scans through GetElm; the first element whose Nm equals v_sNm gives True.
    ''' </summary>
    Public Function ElmExistsByNm(ByVal v_sNm As String) As Boolean
        Dim iCnt As Integer
        For iCnt = 0 To Me.Count - 1
            If (GetElm(iCnt).Nm = v_sNm) Then
                ElmExistsByNm = True
                Exit Function
            End If
        Next

        ElmExistsByNm = False
    End Function


    '----------------------------
    'ƒŒƒR[ƒhƒL[”­s
    '----------------------------
    Public Sub SetNewKey(ByVal v_mdlData As CBaseElm)
        ' pGetNewKey returns an empty string in this base class, so on a plain CBaseList this
        ' blanks the key. Subclasses that override pGetNewKey issue real keys.
        v_mdlData.Key = pGetNewKey()
    End Sub

    ''' <summary>
    ''' Gives every element a fresh key and then has each element renew its children's keys, so an
    ''' element's key is replaced before its own ResetChildKey runs.
    ''' </summary>
    Friend Overridable Sub ResetKey()
        Dim iCnt As Integer
        For iCnt = 0 To Me.Count - 1
            Dim elm As CBaseElm = GetElm(iCnt)
            elm.Key = pGetNewKey()
            elm.ResetChildKey()
        Next
    End Sub

    ''' <summary>
    ''' Blanks every element key and drops each element's clone link.
    ''' </summary>
    Public Sub ClearKey()
        Dim iCnt As Integer
        For iCnt = 0 To Me.Count - 1
            Dim elm As CBaseElm = GetElm(iCnt)
            elm.Key = ""
            elm.ClrCloneLink()
        Next
    End Sub

    '----------------------------
    'ƒŒƒR[ƒh‚ð‰Šú‰»
    '----------------------------
    Protected Overridable Function pGetNewKey() As String
        ' Base hook for key generation; the empty default flows into SetNewKey and ResetKey.
        pGetNewKey = ""
    End Function

    ''' <summary>
    ''' Base hook for creating records. AddInfoByNode depends on an override: with this Nothing, the
    ''' fill call there throws inside its Try, and each group node is skipped.
    ''' </summary>
    Protected Overridable Function pGetNewRec() As CBaseElm
        pGetNewRec = Nothing
    End Function

    Public Function GetNewAcs() As CBaseList
        ' Creates an instance of the runtime type through CCommon.CreateNewObj, so sorted or
        ' wrapped copies keep the subclass and its overridden hooks.
        GetNewAcs = CCommon.CreateNewObj(Me.GetType)
    End Function

    '----------------------------
    'ƒŒƒR[ƒh’Ç‰Á
    '----------------------------
    Public Overridable Sub AddRec(ByVal v_mdlData As CBaseElm)
        ' Overridable entry point for unkeyed appends. AddList, AddValidRec, AddAry,
        ' AddInfoByNode, ReplaceByClone and the Link methods all add through it, so an override
        ' changes all of them.
        m_lstMdlList.Add(v_mdlData)
    End Sub
    ''' <summary>
    ''' The keyed append is not overridable, so the paths that pass an explicit key (Clone, Copy,
    ''' MakeAcsList, MoveRecsToEnd) bypass subclass AddRec logic.
    ''' </summary>
    Public Sub AddRec(ByVal v_mdlData As CBaseElm, ByVal v_sKey As String)
        m_lstMdlList.Add(v_mdlData, v_sKey)
    End Sub


    '----------------------------
    'ƒŒƒR[ƒh‘}“ü
    '----------------------------
    Public Sub AddRecToFirst(ByVal v_mdlData As CBaseElm)
        ' Inserts at the front, through CList.InsertFirst.
        m_lstMdlList.InsertFirst(v_mdlData)
    End Sub
    Public Sub AddRecToFirst(ByVal v_mdlData As CBaseElm, ByVal v_sKey As String)
        m_lstMdlList.InsertFirst(v_mdlData, v_sKey)
    End Sub

    ''' <summary>
    ''' Overridable insertion at a given index; the argument order is reversed when passed to
    ''' CList.InsertTo.
    ''' </summary>
    Public Overridable Sub AddRecTo(ByVal v_mdlData As CBaseElm, ByVal v_iIdx As Integer)
        m_lstMdlList.InsertTo(v_iIdx, v_mdlData)
    End Sub

    Public Sub AddRecTo(ByVal v_mdlData As CBaseElm, ByVal v_sKey As String, ByVal v_iIdx As Integer)
        m_lstMdlList.InsertTo(v_iIdx, v_mdlData, v_sKey)
    End Sub

    '----------------------------
    'ƒŒƒR[ƒh•ÏX
    '----------------------------
    Public Sub SetRec(ByVal v_mdlData As CBaseElm, ByVal v_sKey As String)
        ' Overwrites the entry stored under an existing key, keeping its position.
        m_lstMdlList.Item(v_sKey) = v_mdlData
    End Sub

    '----------------------------
    'ƒŒƒR[ƒh—v‘f‘¶Ýƒ`ƒFƒbƒN•t‚«’Ç‰Á
    '----------------------------
    Public Sub AddRecWithKeychk(ByVal v_mdlData As CBaseElm, ByVal v_sKey As String)
        ' Adds through CList.AddWithKeychk, which is given the key to check.
        m_lstMdlList.AddWithKeychk(v_mdlData, v_sKey)
    End Sub
    ''' <summary>
    ''' Same as the keyed variant, taking the key from the element itself.
    ''' </summary>
    Public Sub AddRecWithKeychk(ByVal v_mdlData As CBaseElm)
        m_lstMdlList.AddWithKeychk(v_mdlData, v_mdlData.Key)
    End Sub

    ''' <summary>
    ''' Appends straight to CList and skips the overridable AddRec.
    ''' </summary>
    Public Sub AddRecWithoutKey(ByVal v_mdlData As CBaseElm)
        m_lstMdlList.Add(v_mdlData)
    End Sub

    '----------------------------
    'ƒŒƒR[ƒh”­s
    '----------------------------
    Public Function GetRecNext(ByVal v_mdlData As CBaseElm) As CBaseElm
        ' The neighbour is found through the element's Key, so the element must be stored under
        ' its own Key for this to find it.
        GetRecNext = m_lstMdlList.GetNext(v_mdlData.Key)
    End Function

    Public Function GetRecPrev(ByVal v_mdlData As CBaseElm) As CBaseElm
        ' The previous neighbour, found the same way through the element's Key.
        GetRecPrev = m_lstMdlList.GetPrev(v_mdlData.Key)
    End Function

    Public Sub SwapRec(ByVal v_mdlData1 As CBaseElm, ByVal v_mdlData2 As CBaseElm)
        ' Swaps two records by their keys, so both must be stored under their own keys.
        m_lstMdlList.SwapItem(v_mdlData1.Key, v_mdlData2.Key)
    End Sub

    ''' <summary>
    ''' Overridable single-step move forward, located by key.
    ''' </summary>
    Public Overridable Sub MoveRecNext(ByVal v_mdlData As CBaseElm)
        m_lstMdlList.MoveItemNext(v_mdlData.Key)
    End Sub

    ''' <summary>
    ''' Overridable single-step move back, located by key.
    ''' </summary>
    Public Overridable Sub MoveRecPrev(ByVal v_mdlData As CBaseElm)
        m_lstMdlList.MoveItemPrev(v_mdlData.Key)
    End Sub


    ''' <summary>
    ''' Moves a group of records one step. Forward moves run from the group's last element to its
    ''' first; backward moves run from first to last, so the lead element moves before the ones
    ''' behind it. The group is expected to be in the same relative order as this list. An empty
    ''' group returns False.
    ''' </summary>
    Public Overridable Function MoveRecs(ByVal v_bNext As Boolean,
                             ByVal v_acsMoveRecs As CBaseList) As Boolean

        If v_acsMoveRecs.Count = 0 Then
            MoveRecs = False
            Exit Function
        End If

        Dim iOrigIdx As Integer = v_acsMoveRecs.Count - 1
        Dim iTargetIdx As Integer = Me.Count - 1

        Dim iEnd As Integer = 0
        Dim iDirection As Integer = -1
        If v_bNext = False Then
            iOrigIdx = 0
            iTargetIdx = 0
            iEnd = v_acsMoveRecs.Count - 1
            iDirection = 1
        End If

        ' Refuses with False when the lead element is already at the boundary. Moving forward
        ' compares the group's last element with this list's last; moving back compares the
        ' group's first with this list's first. Only that one element is checked.
        If v_acsMoveRecs.GetElm(iOrigIdx).Equals(Me.GetElm(iTargetIdx)) Then
            MoveRecs = False
            Exit Function
        End If

        With v_acsMoveRecs
            ' Example: with a group of three moved forward, iCnt runs 2, 1, 0 with Step -1; moved
            ' backward, it runs 0, 1, 2.
            For iCnt As Integer = iOrigIdx To iEnd Step iDirection
                If v_bNext Then
                    Me.MoveRecNext(.GetElm(iCnt))
                Else
                    Me.MoveRecPrev(.GetElm(iCnt))
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Moves a group to the end (v_bNext True) or the front (False) by removing every group member
    ''' by key and then re-adding. Returns False for an empty group or when the group already
    ''' touches the target end.
    ''' </summary>
    Public Overridable Function MoveRecsToEnd(ByVal v_bNext As Boolean,
                              ByVal v_acsMoveRecs As CBaseList) As Boolean

        If v_acsMoveRecs.Count = 0 Then
            MoveRecsToEnd = False
            Exit Function
        End If

        Dim iOrigIdx As Integer = v_acsMoveRecs.Count - 1
        Dim iTargetIdx As Integer = 0

        Dim iEnd As Integer = 0
        Dim iDirection As Integer = -1
        If v_bNext Then
            iOrigIdx = 0
            iTargetIdx = Me.Count - 1
            iEnd = v_acsMoveRecs.Count - 1
            iDirection = 1
        End If

        ' Moving to the end, iEnd is the group's last index and is compared with this list's last
        ' element. Moving to the front, iEnd is 0 and is compared with this list's first element.
        If v_acsMoveRecs.GetElm(iEnd).Equals(Me.GetElm(iTargetIdx)) Then
            MoveRecsToEnd = False
            Exit Function
        End If

        With v_acsMoveRecs
            For iCnt As Integer = 0 To .Count - 1
                Me.RemoveRec(.GetElm(iCnt))
            Next

            ' Front moves insert from the group's last element back to its first, so the order is
            ' kept. Example: the group {X, Y} inserts Y first and then X, giving X, Y, ….
            For iCnt As Integer = iOrigIdx To iEnd Step iDirection
                Dim elm As CBaseElm = .GetElm(iCnt)
                If v_bNext Then
                    ' Elements that have a key go back under that key. Keyless ones go through the
                    ' overridable AddRec or the plain AddRecToFirst.
                    If elm.Key.Length > 0 Then
                        Me.AddRec(elm, elm.Key)
                    Else
                        Me.AddRec(elm)
                    End If
                Else
                    If elm.Key.Length > 0 Then
                        Me.AddRecToFirst(elm, elm.Key)
                    Else
                        Me.AddRecToFirst(elm)
                    End If
                End If
            Next
        End With

        Return True
    End Function
    '----------------------------
    'ƒŒƒR[ƒh‚ðíœ
    '----------------------------
    Public Overridable Function RemoveRec(ByVal v_sKey As String) As CBaseElm
        ' Returns whatever CList.Remove returns for the key.
        RemoveRec = m_lstMdlList.Remove(v_sKey)
    End Function
    Public Overridable Function RemoveRec(ByVal v_iIdx As Integer) As CBaseElm
        RemoveRec = m_lstMdlList.Remove(v_iIdx)
    End Function

    ''' <summary>
    ''' Removes by the element's current Key, not by identity; compare RemoveRecByObj.
    ''' </summary>
    Public Overridable Function RemoveRec(ByVal v_mdlData As CBaseElm) As CBaseElm
        RemoveRec = m_lstMdlList.Remove(v_mdlData.Key)
    End Function

    ''' <summary>
    ''' Removes each element of another list from this one by key.
    ''' </summary>
    Public Overridable Sub RemoveRec(ByVal v_acsData As CBaseList)

        With v_acsData
            For iCnt As Integer = 0 To .Count - 1
                Me.RemoveRec(.GetElm(iCnt))
            Next
        End With

    End Sub

    Public Sub RemoveRecByObj(ByVal v_mdlData As CBaseElm)
        m_lstMdlList.RemoveByObj(v_mdlData)
    End Sub

    ''' <summary>
    ''' Rebuilds this list from the object each source element exposes as CloneLink, after clearing
    ''' it. It adds them through AddRec without keys.
    ''' </summary>
    Public Overridable Sub ReplaceByClone(ByVal v_mdlAcs As CBaseList)
        Me.ClearRec()
        With v_mdlAcs
            For iCnt As Integer = 0 To .Count - 1
                Dim elm As CBaseElm = .GetElm(iCnt).CloneLink
                Me.AddRec(elm)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Only empties the list; elements are not told anything. DeleteRec is the variant that also
    ''' runs each element's delete step.
    ''' </summary>
    Public Sub ClearRec()
        m_lstMdlList.Clear()
    End Sub
    ''' <summary>
    ''' Takes elements off the front one at a time and calls DeleteOprt on each. Every element is
    ''' already out of the list when its DeleteOprt runs.
    ''' </summary>
    Public Overridable Sub DeleteRec()
        With m_lstMdlList
            Do While .Count > 0
                DirectCast(.Remove(0), CBaseElm).DeleteOprt()
            Loop
        End With
    End Sub

    ''' <summary>
    ''' Returns a new list of the same runtime type, sorted by Nm. This list is untouched, and both
    ''' lists share the same element objects. AddAry re-adds the elements without their keys.
    ''' </summary>
    Public Function MakeNmSortedList() As CBaseList
        Dim ary() As Object = m_lstMdlList.MakeAry
        Array.Sort(ary, New CompareNm)
        Dim acs As CBaseList = Me.GetNewAcs
        acs.AddAry(ary)
        Return acs
    End Function

    Private Class CompareNm
        Implements IComparer

        Public Function Compare(ByVal x As Object,
                                ByVal y As Object) As Integer _
                                Implements System.Collections.IComparer.Compare
            Dim elmX As CBaseElm = x
            Dim elmY As CBaseElm = y
            ' String.Compare uses the current culture and is case-sensitive; a Nothing Nm sorts
            ' before any string.
            Return String.Compare(elmX.Nm, elmY.Nm)
        End Function
    End Class

    ''' <summary>
    ''' True means different. Lists of unequal length differ at once. Otherwise elements are
    ''' compared pair by pair by position with pMdlEqualChk, so the same elements in another order
    ''' count as a difference.
    ''' </summary>
    Public Overridable Function ChkDiff(ByVal v_mdlAcs As CBaseList) As Boolean
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With m_lstMdlList
            If .Count <> v_mdlAcs.Count Then
                ChkDiff = True
                Exit Function
            End If

            Dim iCnt As Integer
            For iCnt = 0 To .Count - 1
                Dim mdlFromData As CBaseElm = .Item(iCnt)
                Dim mdlToData As CBaseElm = v_mdlAcs.GetElm(iCnt)

                If mdlFromData.pMdlEqualChk(mdlFromData, mdlToData) = False Then
                    ChkDiff = True
                    Exit Function
                End If
            Next
        End With

        ChkDiff = False
        Exit Function

    End Function


    '----------------------------
    'ƒŒƒR[ƒh‚ð•¡»
    '----------------------------
    Public Sub Clone(ByVal v_mdlAcs As CBaseList)
        ' Clone clears the target and fills it with the same element objects under their keys.
        ' Both lists share the instances; this is not a deep copy.
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            v_mdlAcs.ClearRec()
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)
                v_mdlAcs.AddRec(mdlData, mdlData.Key)
            Next
        End With
        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

    End Sub

    ''' <summary>
    ''' Wraps a raw CList in a new list of this runtime type, sharing its elements and keeping their
    ''' keys.
    ''' </summary>
    Public Function MakeAcsList(ByVal v_colMdlList As CList) As CBaseList
        Dim acs As CBaseList = Me.GetNewAcs
        With v_colMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            acs.ClearRec()
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)
                acs.AddRec(mdlData, mdlData.Key)
            Next
        End With
        Return acs
    End Function

    ''' <summary>
    ''' In the forward direction, the target is cleared and filled with CloneForEdit copies that
    ''' carry the source keys, both on the element and in the list. With v_bReverse the roles swap:
    ''' ReverseCopy writes this list back into v_mdlAcs.
    ''' </summary>
    Public Overridable Sub Copy(ByVal v_mdlAcs As CBaseList, ByVal v_bReverse As Boolean)
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        If v_bReverse Then
            ReverseCopy(v_mdlAcs)
        Else
            With m_lstMdlList
                Dim iCnt As Integer
                Dim mdlFromData As CBaseElm
                Dim mdlToData As CBaseElm
                v_mdlAcs.ClearRec()
                For iCnt = 0 To .Count - 1
                    mdlFromData = .Item(iCnt)
                    mdlToData = mdlFromData.CloneForEdit
                    mdlToData.Key = mdlFromData.Key
                    v_mdlAcs.AddRec(mdlToData, mdlFromData.Key)
                Next
            End With
        End If
        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

    End Sub
    ''' <summary>
    ''' Like Copy, but the copies go in through the overridable AddRec with no list key, even though
    ''' each copy's Key property is set.
    ''' </summary>
    Public Overridable Sub CopyWithoutKey(ByVal v_mdlAcs As CBaseList)
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlFromData As CBaseElm
            Dim mdlToData As CBaseElm
            v_mdlAcs.ClearRec()
            For iCnt = 0 To .Count - 1
                mdlFromData = .Item(iCnt)
                mdlToData = mdlFromData.CloneForEdit
                mdlToData.Key = mdlFromData.Key
                v_mdlAcs.AddRec(mdlToData)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Copies values into the target's existing elements by position, with no clearing or creating.
    ''' The target needs at least Count elements, or GetElm returns Nothing and the Key assignment
    ''' throws.
    ''' </summary>
    Public Sub CopyWithoutCreate(ByVal v_mdlAcs As CBaseList)
        '‰º‹LˆÈŠO‚Æ“¯—l‚Ì’l‚ðƒRƒs[‚·‚é
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlFromData As CBaseElm
            Dim mdlToData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlFromData = .Item(iCnt)
                mdlToData = v_mdlAcs.GetElm(iCnt)
                mdlToData.Key = mdlFromData.Key
                mdlFromData.Copy(mdlToData)
            Next
        End With
    End Sub


    'latest“à—e‚ðeList‚É”½‰f‚·‚é‚Æ‚«‚ÉŽg—p‚·‚é
    Public Sub ReverseCopy(ByVal v_acsOrigList As CBaseList)
        ' Writes an edited list back into its original in three steps: empty the original into a
        ' holding list, rebuild the original in edited order, then delete the originals that were
        ' not reused. Example: originals {A, B, C} and edited {A', C', N}, where A' and C' link
        ' back to A and C. The original becomes A, C, and a new N0 with links to and from N; B is
        ' deleted.
        Dim acsCloneList As CList = New CList
        '‚Ü‚¸Ä‹A“I‚ÉŒÉ¶‚·‚é—v‘f‚ðeList‚©‚çíœ
        With v_acsOrigList
            Do While .Count > 0
                ' This narrowing assignment requires every element to be a CSubElm. Clearing
                ' WorkFlg marks each original as not yet reused.
                Dim elm As CSubElm = .GetElm(0)
                elm.WorkFlg = False
                acsCloneList.Add(elm)
                .RemoveRec(elm)
            Loop
        End With

        '‘¶Ý‚¹‚¸Aclone—p‚Ìelm‚ð‚â‚è‚È‚ª‚ç‚Ìelm‚Ìî•ñ‚ðeList‚ÉƒRƒs[
        For i As Integer = 0 To Me.Count - 1
            ' Elements with a back link copy their values into that original. New elements get a
            ' fresh CloneForEdit original with the same key, linked both ways.
            Dim elm As CSubElm = GetElm(i)
            Dim eltOrigElm As CSubElm = elm.CloneOrigLink
            If IsNothing(eltOrigElm) = False Then
                'ŽQÆæ‚ªo—ˆ‚½‚çA‚»‚±‚ÉŒãŽÉelm‚ð¶¬‚·‚é‚Æ‚©ƒXƒeƒbƒv¥
                elm.Copy(eltOrigElm)
            Else
                eltOrigElm = elm.CloneForEdit
                eltOrigElm.Key = elm.Key
                elm.CloneOrigLink = eltOrigElm
                eltOrigElm.CloneLink = elm
            End If
            v_acsOrigList.AddRec(eltOrigElm)
            ' When the original is a reused one, this is the same object that sits in the holding
            ' list, so setting WorkFlg here is what spares it from deletion below.
            eltOrigElm.WorkFlg = True
        Next

        '‘¶Ý‚µ‚È‚©‚Á‚½elmÁ‹Ž
        With acsCloneList
            ' Originals still flagged False were not matched by any edited element and get
            ' DeleteOprt. Kept ones have their flag reset, leaving every WorkFlg False afterwards.
            Do While .Count > 0
                Dim elm As CSubElm = .Item(0)
                If elm.WorkFlg = False Then
                    elm.DeleteOprt()
                Else
                    elm.WorkFlg = False
                End If
                .Remove(0)
            Loop
        End With
    End Sub

    ''' <summary>
    ''' Sets the same WorkFlg value on every element.
    ''' </summary>
    Public Sub SetWorkFlg(ByVal v_bFlg As Boolean)
        For iCnt As Integer = 0 To Me.Count - 1
            GetElm(iCnt).WorkFlg = v_bFlg
        Next
    End Sub

    '----------------------------
    'ƒŒƒR[ƒh’Ç‰Á
    '----------------------------
    Public Overridable Sub AddList(ByVal v_acsMdlList As CBaseList)
        ' Appends the other list's element objects, shared rather than copied, through the
        ' overridable AddRec, without keys and without clearing this list.
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With v_acsMdlList
            Dim mdlData As CBaseElm
            For iCnt As Integer = 0 To .Count - 1
                mdlData = .GetElm(iCnt)
                AddRec(mdlData)
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub
    ''' <summary>
    ''' Same as AddList but skips elements whose IsInvalid is True.
    ''' </summary>
    Public Overridable Sub AddValidRec(ByVal v_acsFromList As CBaseList)
        With v_acsFromList
            Dim mdlData As CBaseElm
            For iCnt As Integer = 0 To .Count - 1
                mdlData = .GetElm(iCnt)
                If mdlData.IsInvalid = False Then
                    AddRec(mdlData)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Appends CloneForEdit copies with blank keys, so the copies never carry the source keys into
    ''' this list.
    ''' </summary>
    Public Sub AddListWithCopy(ByVal v_acsMdlList As CBaseList)
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With v_acsMdlList
            Dim mdlData As CBaseElm
            For iCnt As Integer = 0 To .Count - 1
                mdlData = .GetElm(iCnt).CloneForEdit
                mdlData.Key = ""
                AddRec(mdlData)
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' Appends straight to CList, bypassing the overridable AddRec.
    ''' </summary>
    Public Sub AddListWithoutKey(ByVal v_acsMdlList As CBaseList)
        With v_acsMdlList
            For iCnt As Integer = 0 To .Count - 1
                m_lstMdlList.Add(.GetElm(iCnt))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Each Object is narrowed to CBaseElm when passed to AddRec; a non-element entry fails at run
    ''' time.
    ''' </summary>
    Public Overridable Sub AddAry(ByVal v_oaDtAry() As Object)


        For iCnt As Integer = 0 To v_oaDtAry.Length - 1
            AddRec(v_oaDtAry(iCnt))
        Next
    End Sub

    ''' <summary>
    ''' Transfers contents: this list is replaced by the source's elements, and the source is then
    ''' emptied.
    ''' </summary>
    Public Sub MoveList(ByVal v_acsMdlList As CBaseList)
        Me.ClearRec()

        Me.AddList(v_acsMdlList)
        v_acsMdlList.ClearRec()
    End Sub

    '----------------------------
    'XML‚©‚ç“Ç‚Ýž‚Ý
    '----------------------------
    Public Overridable Sub GetInfoByNode(ByVal v_ndRoot As NodeTree)
        ' Replaces the contents; AddInfoByNode alone appends.
        Me.ClearRec()

        Me.AddInfoByNode(v_ndRoot)
    End Sub
    ''' <summary>
    ''' Builds one record per Group-kind child node, in node order. Children of other kinds are
    ''' skipped. A Nothing root returns at once, before the trace-out marker.
    ''' </summary>
    Public Sub AddInfoByNode(ByVal v_ndRoot As NodeTree)
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        If IsNothing(v_ndRoot) Then
            Exit Sub
        End If

        With v_ndRoot.ChildNodes
            For i As Integer = 0 To .Count - 1
                Dim ndChild As Node = .Item(i)

                If ndChild.NodeKind <> Node.Kind.Group Then
                    Continue For
                End If

                Dim ndGroup As NodeGroup = ndChild
                ' A fresh record comes from the pGetNewRec hook for each group.
                Dim mdlGetData As CBaseElm = pGetNewRec()
                ' Any exception while filling or adding a record is swallowed, so that record is
                ' dropped and the remaining nodes still load.
                Try
                    mdlGetData.GetInfoByNode(ndGroup)
                    Me.AddRec(mdlGetData)
                Catch ex As Exception
                    '¶¬Ž¸”s‚ÍAdd‚µ‚È‚¢
                End Try
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub

    '----------------------------
    'ŽéŒ¾‚É•R‚­ƒŒƒR[ƒh‚Ì•K—vî•ñev
    '----------------------------
    '•K—v‚ÈƒŒƒR[ƒhƒL[ƒŠƒXƒgƒZƒbƒgw`ax
    Public Sub GetMdlKey(ByVal v_ndParent As NodeTree, ByVal v_TblNm As String)
        ' Reads the stored key list from the child array named v_TblNm under the parent node.
        m_saKeyList = v_ndParent.GetStrAryFromNodeAry(v_TblNm)
    End Sub
    Public Sub SetMdlKey(ByVal v_saKeys() As String)
        ' Replaces the stored key list with the caller's array.
        m_saKeyList = v_saKeys
    End Sub
    'ƒŒƒR[ƒhƒŠƒXƒgƒZƒbƒgw`ax
    Public Sub GetLinkMdl(ByVal v_acsData As CBaseList)
        ' Resolves each stored key against v_acsData and appends the hits in key-list order. Keys
        ' that are missing or empty are skipped, and this list is not cleared first.
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        Dim sKey As String
        For iCnt As Integer = 0 To m_saKeyList.Length - 1
            sKey = m_saKeyList(iCnt)
            Dim mdlData As CBaseElm = v_acsData.GetRecByKey(sKey)
            If IsNothing(mdlData) = False Then

                Me.AddRec(mdlData)
            End If
        Next

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub
    'ŽéŒ¾‚É•R‚­ƒŒƒR[ƒh‚Ì•K—vî•ñew

    Public Sub GetLinkMdlMulti(ByVal v_mdlParent As CBaseElm)
        ' Same resolution as GetLinkMdl, but each key is looked up through the parent element's
        ' SearchLink instead of a list.
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        Dim sKey As String
        For iCnt As Integer = 0 To m_saKeyList.Length - 1
            sKey = m_saKeyList(iCnt)
            Dim mdlData As CBaseElm = v_mdlParent.SearchLink(sKey)
            If IsNothing(mdlData) = False Then

                Me.AddRec(mdlData)
            End If
        Next

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub


    '----------------------------
    'MDL“à‚ÌŒŸõğŒ‚Å‚ÌŒŸõ
    '----------------------------
    Public Function MakeSearchInfoList(ByVal v_sSearch As String, _
                                   ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        ' Each element adds its matches to the shared info list. The return value is the sum of
        ' the per-element counts.
        Dim iCnt As Integer = 0
        With Me
            For iElmIdx As Integer = 0 To .Count - 1
                iCnt += .GetElm(iElmIdx).MakeSearchInfoList(v_sSearch, v_lstInfoList)
            Next
        End With
        Return iCnt
    End Function

    Public Function MakeSearchInfoList(ByVal v_sSearch As String, _
                                   ByVal v_lstInfoList As CComMdlViewInfoList, _
                                       ByVal v_mdlViewData As CBaseElm) As Integer
        ' Same as the overload above, passing the view element through to each element.
        Dim iCnt As Integer = 0
        With Me
            For iElmIdx As Integer = 0 To .Count - 1
                iCnt += .GetElm(iElmIdx).MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            Next
        End With
        Return iCnt
    End Function

    Public Overridable Function ReplaceMdlInfo(ByVal v_sSearch As String, _
                                                   ByVal v_sReplace As String) As Integer
        ' Returns the total number of replacements reported by the elements.
        Dim iCnt As Integer = 0
        With Me
            For iElmIdx As Integer = 0 To .Count - 1
                iCnt += .GetElm(iElmIdx).ReplaceMdlInfo(v_sSearch, v_sReplace)
            Next
        End With
        Return iCnt
    End Function

    Public Sub ReplaceMdlElm(ByVal v_recOld As CBaseElm, ByVal v_recNew As CBaseElm)
        With Me.m_lstMdlList
            ' Finds the old record's position by its key, then puts the new record in that same
            ' position under the new record's key.
            Dim iIdx As Integer = .GetIdx(v_recOld.Key)
            .ExchangeDt(iIdx, v_recNew, v_recNew.Key)
        End With
    End Sub

    'Ž¯•ÊŽq‚ðA‘±‚µ‚½•¶Žš—ñ‚ª•K—v‚ÈŽž‚Ég—p
    Public Function MakeNmJoinedCode(ByVal v_bDlmtIsAnd As Boolean) As String
        ' Example: names a, b, c give "a && b && c" with v_bDlmtIsAnd True and "a || b || c" with
        ' False. An empty list gives "".
        Dim sDlmt As String = " && "
        If v_bDlmtIsAnd = False Then
            sDlmt = " || "
        End If
        Dim sJoineName As String = ""
        For iCnt As Integer = 0 To Me.Count - 1
            If iCnt > 0 Then
                sJoineName &= sDlmt
            End If
            sJoineName &= Me.GetElm(iCnt).Nm
        Next

        Return sJoineName
    End Function


    'ƒ^ƒCƒgƒ‹‚ð˜A‰»
    Public Function MakeTitleJoinedDscn(ByVal v_bDlmtIsAnd As Boolean) As String

        ' Same join over Title with " AND " or " OR "; the single-title and empty cases get no
        ' delimiter.
        Dim sDlmt As String = " AND "
        If v_bDlmtIsAnd = False Then
            sDlmt = " OR "
        End If
        Dim sJoineName As String = ""
        For iCnt As Integer = 0 To Me.Count - 1
            If iCnt > 0 Then
                sJoineName &= sDlmt
            End If
            sJoineName &= Me.GetElm(iCnt).Title
        Next

        MakeTitleJoinedDscn = sJoineName
    End Function

    Public Function ChkModelDiffForMultiLang(ByVal v_acsTargetList As CBaseList, _
                              ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        ' Convenience overload passing Nothing as the view element.
        Return Me.ChkModelDiffForMultiLang(v_acsTargetList, v_lstInfoList, Nothing)
    End Function


    Public Overridable Function ChkModelDiffForMultiLang(ByVal v_acsTargetList As CBaseList, _
                               ByVal v_lstInfoList As CComMdlViewInfoList, _
                               ByVal v_mdlViewData As CBaseElm) As Integer


        ' Runs three passes. First, each own element whose Nm is missing from the target is
        ' recorded as "Odd Element". Second, each target element missing here is recorded the same
        ' way. Third, elements with matching names add their own difference count. Example: self
        ' {a, b} against the target {b, c} gives 2 for a and c plus whatever b reports.
        Dim iCnt As Integer = 0
        '–{—ˆ‚Í“¯‚¶‚Ì‚Í‚¸‚È‚Ì‚ÉAƒ†[ƒU‚ª•Ï‚¦‚é•K—v‚ª‚ ‚éƒ‚ƒfƒ‹‚ðƒ†[ƒU‰ðÁ‚·‚é
        For iElm As Integer = 0 To Me.Count - 1
            Dim elm As CBaseElm = Me.GetElm(iElm)
            'Œ³‚ÉAs–Ú‚Ì—v‘fî•ñ‚ª‚È‚©‚Á‚½ê‡
            Dim elmTarget As CBaseElm = v_acsTargetList.GetElmByNm(elm.Nm)

            If IsNothing(elmTarget) Then
                '‚¨‚©‚µ‚ÈÚ‚Ì—v‘fî•ñ‚ª–³‚©‚Á‚½‚Æ‚«‚Í‚Ç‚¤‚·‚é?
                v_lstInfoList.AddInfo(elm, "Odd Element", v_mdlViewData)
                iCnt += 1
            End If
        Next
        With v_acsTargetList
            For iElm As Integer = 0 To .Count - 1
                Dim elmFrom As CBaseElm = .GetElm(iElm)
                Dim elm As CBaseElm = Me.GetElmByNm(elmFrom.Nm)
                If IsNothing(elm) Then
                    '‚¨‚©‚µ‚ÈÚ‚Ì—v‘fî•ñ‚ª–³‚©‚Á‚½‚Æ‚«‚Í‚Ç‚¤‚·‚é?
                    v_lstInfoList.AddInfo(elmFrom, "Odd Element", v_mdlViewData)
                    iCnt += 1
                End If
            Next
        End With

        For iElm As Integer = 0 To Me.Count - 1
            Dim elm As CBaseElm = Me.GetElm(iElm)
            'Œ³‚ÉAs–Ú‚Ì—v‘fî•ñ‚ª‚È‚©‚Á‚½ê‡
            Dim elmTarget As CBaseElm = v_acsTargetList.GetElmByNm(elm.Nm)

            If IsNothing(elmTarget) Then
                Continue For

            End If
            ' Only names present in both lists reach the element-level check; the first two passes
            ' have already counted the rest.
            iCnt += elm.ChkModelDiffForMultiLang(elmTarget, v_lstInfoList, v_mdlViewData)
        Next

        Return iCnt
    End Function


    ''' <summary>
    ''' Failures on one element are swallowed so the remaining elements still get linked.
    ''' </summary>
    Public Sub SetMdlLink()
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With Me
            For iCnt As Integer = 0 To .Count - 1
                Dim elm As CBaseElm = .GetElm(iCnt)
                Try
                    elm.SetMdlLink()
                Catch ex As Exception
                    'Œ©‚Â‚©‚ç‚È‚¢‚Æ‚«‚Í‚ ‚«‚ç‚ß‚é
                End Try
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub

    Public Sub SetMdlLinkByNm()
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        With Me
            For iCnt As Integer = 0 To .Count - 1
                Dim elm As CBaseElm = .GetElm(iCnt)
                ' Unlike SetMdlLink there is no Try here, so an exception stops the loop and
                ' leaves later elements unlinked.
                elm.SetMdlLinkByNm()
            Next
        End With

        m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub

    '----------------------------
    'Š¬‹«î•ñ“Ç‚Ýž‚Ý‚ÌÚ×‚Ý
    '----------------------------
    Public Overridable Function MakeXmlNode(ByVal v_TblNm As String) As NodeTree
        ' Builds an array node named v_TblNm, using the overridable AryDtTabNm and AryDtKind, and
        ' fills it with one group per element.
        Dim nodeAry As NodeArray = New NodeArray(v_TblNm, Me.AryDtTabNm, Me.AryDtKind)

        Me.SetInfoToNode(nodeAry)

        Return nodeAry

    End Function

    Public Overridable Sub SetInfoToNode(ByVal v_ndGroup As NodeArray)
        With m_lstMdlList
            For i As Integer = 0 To .Count - 1
                Dim elm As CBaseElm = DirectCast(.Item(i), CBaseElm)
                ' Each element writes into its own group tagged with AryDtTabNm, and the groups
                ' are added in list order.
                Dim nodeGroup As NodeGroup = New NodeGroup(Me.AryDtTabNm)
                elm.SetInfoToNode(nodeGroup)
                v_ndGroup.AddChild(nodeGroup)
            Next
        End With
    End Sub

    '----------------------------
    'ƒŒƒR[ƒhƒL[‚ÌXMLì¬
    '----------------------------

    Public Function SetMdlKeyToXmlNode(ByVal v_TblNm As String) As NodeTree
        ' Writes only the keys, as a data array under the item tag "KEY", in the order For Each
        ' returns them from the list.
        m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

        Dim ndData As NodeArray = New NodeArray( _
                                  v_TblNm, _
                                  "KEY", _
                                  NodeArray.AryDtKind.DataAry)

        For Each mdlData As CBaseElm In m_lstMdlList
            ndData.AddData(mdlData.Key)
        Next

        SetMdlKeyToXmlNode = ndData
    End Function

    ''' <summary>
    ''' Example: keys k1 and k2 give "k1,k2". An empty list gives "", and an empty key still adds
    ''' its comma.
    ''' </summary>
    Public Function GetKeyByCommaAry() As String
        Dim bb As CStrBuff = New CStrBuff

        Dim bFirst As Boolean = True
        For Each mdlData As CBaseElm In m_lstMdlList
            If bFirst Then
                bFirst = False
            Else
                bb.Append(",")
            End If
            bb.Append(mdlData.Key)
        Next

        GetKeyByCommaAry = bb.ToString
    End Function

    '----------------------------
    'Œë‚èˆ—
    '----------------------------
    Public Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
        ' Passes the same direction flag to each element's SetCloneDataLink.
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)
                mdlData.SetCloneDataLink(v_bReverse)
            Next
        End With
    End Sub

    ''' <summary>
    ''' An empty list gives False. Otherwise the first element is compared with Equals.
    ''' </summary>
    Public Function IsFirst(ByVal v_mdlData As CBaseElm) As Boolean
        If Me.Count = 0 Then
            IsFirst = False
            Exit Function
        End If
        If Me.GetElm(0).Equals(v_mdlData) Then
            IsFirst = True
            Exit Function
        End If

        IsFirst = False

    End Function

    ''' <summary>
    ''' Same test as IsFirst against the last element.
    ''' </summary>
    Public Function IsLast(ByVal v_mdlData As CBaseElm) As Boolean
        If Me.Count = 0 Then
            IsLast = False
            Exit Function
        End If
        If Me.GetElm(Me.Count - 1).Equals(v_mdlData) Then
            IsLast = True
            Exit Function
        End If

        IsLast = False

    End Function
    '–¼‘O‚Ìd•¡‚ª‚È‚¢‚©Šm”F
    Public Overridable Function ChkNmDup(ByVal v_sNm As String) As Boolean
        ' The return value means "name is free": False as soon as any element already has v_sNm,
        ' and True otherwise. SetCopyNm loops on this meaning.
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Nm = v_sNm Then
                    ChkNmDup = False
                    Exit Function
                End If
            Next
        End With

        ChkNmDup = True
        Exit Function
    End Function

    ''' <summary>
    ''' Same "is free" sense as ChkNmDup, checked against Dscn.
    ''' </summary>
    Public Overridable Function ChkDscnDup(ByVal v_sDscn As String) As Boolean
        With m_lstMdlList
            Dim iCnt As Integer
            Dim mdlData As CBaseElm
            For iCnt = 0 To .Count - 1
                mdlData = .Item(iCnt)

                If mdlData.Dscn = v_sDscn Then
                    ChkDscnDup = False
                    Exit Function
                End If
            Next
        End With

        ChkDscnDup = True
        Exit Function
    End Function

    ''' <summary>
    ''' Makes the target list match this one by name. It removes target elements whose names are
    ''' unknown here, adds clones for missing names, lets matching pairs synchronize themselves, and
    ''' finally restores this list's order if anything was added or removed.
    ''' </summary>
    Public Sub SynchronusModel(ByVal v_acsTargetList As CBaseList)
        Dim bChgd As Boolean = False
        '–{—ˆ‚Í“¯‚¶‚Ì‚Í‚¸‚È‚Ì‚ÉAƒ†[ƒU‚ª•Ï‚¦‚é•K—v‚ª‚ ‚éƒ‚ƒfƒ‹‚ðƒ†[ƒU‰ðÁ‚·‚é
        With v_acsTargetList
            ' Iterates backwards so removing an element does not shift the indices still to be
            ' visited.
            For iElm As Integer = .Count - 1 To 0 Step -1
                Dim elm As CBaseElm = .GetElm(iElm)
                If IsNothing(Me.GetElmByNm(elm.Nm)) Then
                    .RemoveRec(elm)
                    bChgd = True
                End If
            Next
        End With
        '•Kû‚Ì‚Ù‚¤‚É‚à‚Æ‚©‚­‚¢‚î‚¢‚à‚Ì‚ð‡‚í‚¹‚é
        For iElm As Integer = 0 To Me.Count - 1
            Dim elmFrom As CBaseElm = Me.GetElm(iElm)
            Dim elmTarget As CBaseElm = v_acsTargetList.GetElmByNm(elmFrom.Nm)
            If IsNothing(elmTarget) Then
                'ƒ‚ƒfƒ‹‚ªA‚È‚¢‚Æ‚«‚Í¶¬
                elmTarget = elmFrom.Clone
                elmTarget.Key = elmFrom.Key
                ' The clone keeps the source key unless the target already holds that key, in
                ' which case the key is blanked.
                If v_acsTargetList.ElmExists(elmTarget) Then
                    elmTarget.Key = ""
                End If
                v_acsTargetList.AddRec(elmTarget)
                bChgd = True
            Else
                ' For existing pairs the element synchronizes into the target element itself; the
                ' list is not touched.
                elmFrom.SynchronusModel(elmTarget)
            End If
        Next
        'KEY‚Ì‡˜§
        If bChgd Then
            ' Reorders by moving everything into a temporary list and re-adding in this list's
            ' order, looked up by name. Only the first element for each name is re-added, and the
            ' temporary list is emptied without deleting anything.
            Dim v_backupAcs As CBaseList = New CBaseList
            v_backupAcs.MoveList(v_acsTargetList)
            For iElm As Integer = 0 To Me.Count - 1
                Dim elmFrom As CBaseElm = Me.GetElm(iElm)
                Dim elm As CBaseElm = v_backupAcs.GetElmByNm(elmFrom.Nm)
                v_acsTargetList.AddRec(elm)
            Next
            v_backupAcs.ClearRec()
        End If
    End Sub

    '----------------------------
    'ƒRƒs[ŽžŒ³‚Ì–¼‘O‚©‚çAƒR[ƒh‚ÉŽg‚í‚ê‚é–¼‘O‚É•ÏŠ·‚·‚é
    '----------------------------
    Public Sub SetCopyNm(ByVal v_mdlData As CBaseElm)
        ' Acts only when the name is already taken. A trailing "_<number>" is treated as a
        ' counter, and the counter is raised until the name is free. Example: with "item" and
        ' "item_1" present, a copy named "item" or "item_1" becomes "item_2".
        If Me.ChkNmDup(v_mdlData.Nm) = False Then
            Dim sNewNm As String = v_mdlData.Nm
            Dim iLastNum = 1
            Dim sNewDscn As String
            Dim iLastDscnNum As Integer
            ' The underscore must come after the first character; for "_5", IndexOf returns 0, so
            ' the whole string stays the base name.
            If sNewNm.IndexOf("_") > 0 Then
                Dim sary() As String = sNewNm.Split("_")
                Dim isNum = sary(sary.Length - 1)
                If CCommon.IsNum(isNum) Then
                    sNewNm = sNewNm.Substring(0, sNewNm.LastIndexOf("_"))
                    ' The numeric string is converted implicitly to the starting counter.
                    iLastNum = isNum
                End If
            End If
            While (Me.ChkNmDup(sNewNm & "_" & iLastNum) = False)
                iLastNum += 1
            End While

            ' Dscn gets its own counter, found independently against ChkDscnDup, so its suffix can
            ' differ from the name's.
            sNewDscn = v_mdlData.Dscn
            iLastDscnNum = 1
            If sNewDscn.IndexOf("_") > 0 Then
                Dim sary() As String = sNewDscn.Split("_")
                Dim isNum = sary(sary.Length - 1)
                If CCommon.IsNum(isNum) Then
                    sNewDscn = sNewDscn.Substring(0, sNewDscn.LastIndexOf("_"))
                    iLastDscnNum = isNum
                End If
            End If
            While (Me.ChkDscnDup(sNewDscn & "_" & iLastDscnNum) = False)
                iLastDscnNum += 1
            End While

            v_mdlData.Nm = sNewNm & "_" & iLastNum
            v_mdlData.Dscn = sNewDscn & "_" & iLastDscnNum
        End If
    End Sub


    '----------------------------
    'ƒwƒ‹ƒp‹@”\c
    '----------------------------
    Public Function MakeNmJoin(ByVal v_sDlmt As String) As String

        Dim sJoinName As String = ""
        ' Joins each element's Title. An empty delimiter falls back to a comma.
        Dim sCdlm As String = ","
        If v_sDlmt.Length > 0 Then
            sCdlm = v_sDlmt
        End If
        For i As Integer = 0 To Me.Count - 1
            If i > 0 Then
                sJoinName &= sCdlm
            End If
            sJoinName &= Me.GetElm(i).Title
        Next

        MakeNmJoin = sJoinName

    End Function
    '----------------------------
    'EAçÄ–Ú–¼ESQL•ÏŠ·
    '----------------------------

    Public Overridable Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
        ' Each element's replacement feeds the next one, so list order decides how overlapping
        ' titles are rewritten.
        Dim sCode As String = v_sCode
        For i As Integer = 0 To Me.Count - 1
            sCode = Me.GetElm(i).ReplaceTitleOnCode(sCode)
        Next
        Return sCode
    End Function


    '----------------------------
    'ƒvƒƒOƒ‰ƒ€–¼‹Lq‚©‚çƒGƒŒƒƒ“ƒg‚ðŒ©‚Â‚¯‚é
    '----------------------------
    Public Sub GetUsingElmOnCode(ByVal v_sCode As String, _
                       ByVal v_acsMdlList As CBaseList)
        ' Each element adds the elements it finds to the caller's list; this list is unchanged.
        With Me
            For i As Integer = 0 To .Count - 1
                .GetElm(i).GetUsingElmOnCode(v_sCode, v_acsMdlList)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Stops at the first element that reports itself used in the code text.
    ''' </summary>
    Public Function ChkElmUsedOnCode(ByVal v_sCode As String) As Boolean
        With Me
            For i As Integer = 0 To .Count - 1
                If .GetElm(i).ChkElmUsedOnCode(v_sCode) Then
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Stops at the first element that reports the name in its code.
    ''' </summary>
    Public Overridable Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        With Me
            For i As Integer = 0 To .Count - 1
                If .GetElm(i).ChkNmOnCode(v_sNm) Then
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    '------------------------------------
    'Ž©¤‚ªŠÜ‚Ü‚ê‚Ä‚¢‚é•¶Žš—ñ‚©‚ç‚ÌÁ‹Ž
    '------------------------------------
    Public Sub CloseEditingForm()
        ' Closes every element's open edit form through CloseWithoutChk.
        With Me
            For iElm As Integer = 0 To .Count - 1
                Dim elm As CBaseElm = .GetElm(iElm)
                If elm.IsEditing Then
                    elm.EditingForm.CloseWithoutChk()
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Chains each element's removal over the text, as ReplaceTitleOnCode does.
    ''' </summary>
    Public Function DelElmFromStr(ByVal v_sCode As String) As String
        Dim sCode As String = v_sCode
        With Me
            For iElm As Integer = 0 To .Count - 1
                sCode = .GetElm(iElm).DelElmFromStr(sCode)
            Next
        End With
        Return sCode
    End Function

    '------------------------------------
    'ŽÀÝ‚·‚é—v‘f”
    '------------------------------------
    Public Function GetValidElmCount() As Integer
        ' Counts the elements whose IsInvalid is False.
        GetValidElmCount = 0
        With Me
            For iElm As Integer = 0 To .Count - 1
                If .GetElm(iElm).IsInvalid = False Then
                    GetValidElmCount += 1
                End If
            Next
        End With
    End Function

    '----------------------------
    'ƒDƒBƒ“ƒhƒEŒÄ‚Ño‚µ
    '----------------------------
    Public Function ViewEditForm(ByVal v_oTag As Object) As FBaseList
        ' Keeps the returned form so its FormClosed event can clear the field and IsEditing can
        ' report it.
        m_frmEditList = CMainCtrl.ViewMdlListForm(Me, v_oTag)
        Return m_frmEditList
    End Function

    Public Function ViewSearchForm(ByVal v_oTag As Object) As FBaseListSearch
        ' Keeps the returned search form in the same way for IsSearching.
        m_frmSearchList = CMainCtrl.ViewMdlSearchListForm(Me, v_oTag)
        Return m_frmSearchList
    End Function

    ''' <summary>
    ''' Declared WithEvents so the FormClosed handlers below can drop these references when a form
    ''' closes.
    ''' </summary>
    Private WithEvents m_frmEditList As FBaseList = Nothing
    Private WithEvents m_frmSearchList As FBaseList = Nothing

    Public ReadOnly Property EditingForm() As FBaseList
        Get
            Return m_frmEditList
        End Get
    End Property
    Public ReadOnly Property SearchingForm() As FBaseList
        Get
            Return m_frmSearchList
        End Get
    End Property

    'ŠeŽíƒtƒOŒn
    Public ReadOnly Property IsEditing() As Boolean
        Get
            ' True from ViewEditForm until that form's FormClosed fires.
            If IsNothing(m_frmEditList) = False Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSearching() As Boolean
        Get
            ' True from ViewSearchForm until that form's FormClosed fires.
            If IsNothing(m_frmSearchList) = False Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Overridable Function CreateEditForm() As FBaseList

        ' Base hook returns no form; subclasses supply their own edit form.
        Return Nothing

    End Function


    Public Overridable Function CreateSearchForm() As FBaseListSearch

        ' Base hook returns no form; subclasses supply their own search form.
        Return Nothing

    End Function

    Private Sub m_frmList_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) _
        Handles m_frmEditList.FormClosed
        ' Dropping the reference on close is what turns IsEditing back to False.
        m_frmEditList = Nothing
    End Sub

    Private Sub m_frmSearchList_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) _
        Handles m_frmSearchList.FormClosed
        ' Likewise turns IsSearching back to False.
        m_frmSearchList = Nothing
    End Sub


    '----------------------------
    'ƒfƒoƒbƒONexªo—Í‚ÌŽè’iŒŸ“¢’†ej
    '----------------------------
    Public Function DbgGetDumpData() As String

        Dim sDump As String = ""
        For iCnt As Integer = 0 To Me.Count - 1
            ' Joins each element's dump text in list order.
            sDump &= Me.GetElm(iCnt).DbgGetDumpData()
        Next

        Return sDump

    End Function

    Public Sub DbgDumpData(ByVal v_sTitle As String)
        ' Passes the title and the combined dump to CComDbg.
        CComDbg.DumpDt(v_sTitle, DbgGetDumpData())
    End Sub

    Protected Overridable ReadOnly Property RootNodeKind() As Node.Kind

        Get
            ' The root node kind defaults to Group; subclasses may override it.
            RootNodeKind = Node.Kind.Group
        End Get

    End Property

    Protected Overridable ReadOnly Property AryDtKind() As NodeArray.AryDtKind

        Get
            ' The array kind used by MakeXmlNode; it defaults to a group array.
            AryDtKind = NodeArray.AryDtKind.GroupAry
        End Get

    End Property

    Protected Overridable ReadOnly Property AryDtTabNm() As String

        Get
            ' "RECORD" is the item tag for each element group in MakeXmlNode and SetInfoToNode
            ' unless a subclass overrides it.
            AryDtTabNm = "RECORD"
        End Get

    End Property
    Protected Overridable Function pMakeRootNode() As NodeTree

        ' The root node defaults to a new empty NodeTree.
        Return New NodeTree

    End Function
#Region "IEnumerator ‚Ì—˜—p"

    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Reads the cursor held inside the list itself; this object keeps no cursor of its
            ' own.
            Return Me.m_lstMdlList.Current
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' Advances the list's own cursor.
        Return Me.m_lstMdlList.MoveNext()
    End Function

    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        ' Rewinds the list's own cursor.
        Me.m_lstMdlList.Reset()
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Rewinds the list's cursor and returns this same object. Every For Each over one instance
        ' shares that one cursor, so nested loops over the same list affect each other.
        Me.m_lstMdlList.Reset()
        Return Me
    End Function
#End Region

End Class
End Namespace
