' Holds a list of behaviors and runs bulk operations over them: standard-element building, name
' and value-group replacement and using-element refresh each delegate to every CBehavior in turn.
' Queries select behaviors by parent worker, separate a worker's own logic (IsPrc) from nested
' behaviors, and collect unassigned ones. New records come from CBehavior.GetNewRec, and
' MakeNewLogic also registers the new behavior with a worker when one is given.
Imports Util
Imports Util.CXml

Namespace Mdl.Behavior

    Public Class CBehaviorList
        Inherits CNodeList

        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.InPrc.Acs")

        ''' <summary>
        ''' Keeps only behaviors that have a parent worker and returns them name-sorted in a new
        ''' list, leaving this list unchanged.
        ''' </summary>
        Public Function GetWithoutFreeLogicBySort() As CBehaviorList
            Dim lstRtn As New CBehaviorList
            For Each recLgc As CBehavior In Me
                If (IsNothing(recLgc.ParentPrc) = False) Then
                    lstRtn.AddRec(recLgc)
                End If
            Next
            Return lstRtn.MakeNmSortedList()
        End Function

        ''' <summary>
        ''' Appends the standard elements of every behavior whose parent is the given worker,
        ''' including the worker's own logic.
        ''' </summary>
        Public Sub GetPrcStdList(ByVal v_recPrc As Worker.CWorker, _
            ByVal v_acsStdList As CBaseList)
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If v_recPrc.Equals(recLgc.ParentPrc) Then
                    recLgc.ElementLogic.GetStdList(v_acsStdList)
                End If
            Next
        End Sub

        Public Sub MakeStdElm(ByVal v_bIsJavaLike As Boolean)
            For i = 0 To Me.Count - 1
                CType(Me.GetElm(i), CBehavior).MakeStdElm(v_bIsJavaLike)
            Next
        End Sub

        ''' <summary>
        ''' Chains the exchange through every behavior, each one working on the previous result.
        ''' </summary>
        Public Function ExchangeStdVarNmToCodeNm(ByVal v_sCode As String) As String
            Dim sCode As String = v_sCode
            For i = 0 To Me.Count - 1
                sCode = CType(Me.GetElm(i), CBehavior).ExchangeStdVarNmToCodeNm(sCode)
            Next
            Return sCode
        End Function

        ''' <summary>
        ''' Adds each parent worker through the key-checked add, so a worker shared by several
        ''' behaviors is passed for each of them but goes through the same check.
        ''' </summary>
        Public Sub PickoutParentPrc(ByVal v_acsPrcList As CNodeList)
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If (IsNothing(recLgc.ParentPrc) = False) Then
                    v_acsPrcList.AddRecWithKeychk(recLgc.ParentPrc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Initializes the new behavior and adds it here before attaching it to the worker; when
        ''' v_recPrc is Nothing the behavior stays unassigned.
        ''' </summary>
        Public Function MakeNewLogic(ByVal v_recPrc As Worker.CWorker) As CBehavior
            Dim recLgc As CBehavior = CBehavior.GetNewRec()
            recLgc.InitOprt()
            Me.AddRec(recLgc)
            If (IsNothing(v_recPrc) = False) Then
                v_recPrc.LogicAdd(recLgc)
            End If
            Return recLgc
        End Function

        Public Sub ReplaceNmOnCode(ByVal v_sBefNm As String, _
            ByVal v_sAftNm As String)
            For i = 0 To Me.Count - 1
                CType(Me.GetElm(i), CBehavior).ReplaceNmOnCode(v_sBefNm, v_sAftNm)
            Next
        End Sub

        ''' <summary>
        ''' Every behavior receives one rename per selection item, from the item's Val to its Title,
        ''' in item order, so a later item acts on the text left by earlier ones.
        ''' </summary>
        Public Sub ReplaceNmsOnCode(ByVal v_oSelection As CValSelection)
            For i = 0 To Me.Count - 1
                Dim oLgc As CBehavior = Me.GetElm(i)
                With v_oSelection
                    For j = 0 To .Count - 1
                        Dim oItem As CValSelection.ValItem = .GetItem(j)
                        oLgc.ReplaceNmOnCode(oItem.Val, oItem.Title)
                    Next
                End With
            Next
        End Sub

        ''' <summary>
        ''' Same effect as ReplaceNmOnCode.
        ''' </summary>
        Public Sub ReplacNmOnCode(ByVal v_sBefNm As String, _
            ByVal v_sAftNm As String)
            For i = 0 To Me.Count - 1
                CType(Me.GetElm(i), CBehavior).ReplaceNmOnCode(v_sBefNm, v_sAftNm)
            Next
        End Sub

        Public Sub ReplaceValGrpOnDt(ByVal v_recDt As Worker.Dt.CDt, _
            ByVal v_recValGrpBef As Worker.Dt.CEnum, _
            ByVal v_recValGrpAf As Worker.Dt.CEnum)
            For i = 0 To Me.Count - 1
                CType(Me.GetElm(i), CBehavior).ReplaceValGrpOnDt(v_recDt, _
                    v_recValGrpBef, v_recValGrpAf)
            Next
        End Sub

        ''' <summary>
        ''' Adds the worker's own logic first when it has one, then its nested behaviors.
        ''' </summary>
        Public Sub GetPrcLogic(ByVal v_recPrc As Worker.CWorker, _
            ByVal v_acsLogicList As CBehaviorList)
            If v_recPrc.HasLogic() Then
                v_acsLogicList.AddRec(v_recPrc.Logic)
            End If
            Me.GetNestedLogic(v_recPrc, v_acsLogicList)
        End Sub

        ''' <summary>
        ''' A behavior is nested when its parent is the worker but it is not the worker's Logic; the
        ''' key-checked add skips duplicates.
        ''' </summary>
        Public Sub GetNestedLogic(ByVal v_recPrc As Worker.CWorker, _
            ByVal v_acsLogicList As CBehaviorList)
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If recLgc.IsPrc() = False AndAlso _
                    v_recPrc.Equals(recLgc.ParentPrc) Then

                    v_acsLogicList.AddRecWithKeychk(recLgc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Narrows the nested set to behaviors whose base names or generated code contain the
        ''' element's name as a word.
        ''' </summary>
        Public Sub GetElmUsedNestedLogic(ByVal v_mdlElm As CBaseElm, _
            ByVal v_recPrc As Worker.CWorker, _
            ByVal v_acsLogicList As CBehaviorList)
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If recLgc.IsPrc() = False AndAlso _
                    v_recPrc.Equals(recLgc.ParentPrc) AndAlso _
                    recLgc.ChkNmOnCode(v_mdlElm.Nm) Then

                    v_acsLogicList.AddRecWithKeychk(recLgc)
                End If
            Next
        End Sub

        Public Sub GetNotAssignedLogic(ByVal v_lstList As CList)
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If IsNothing(recLgc.ParentPrc) Then
                    v_lstList.Add(recLgc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same selection as GetNestedLogic.
        ''' </summary>
        Public Sub AddPrcNestedInfo(ByVal v_recPrc As Worker.CWorker, _
            ByVal v_acsLogicList As CBehaviorList)
            For i = 0 To Me.Count - 1
                Dim recLgc As CBehavior = Me.GetElm(i)
                If recLgc.IsPrc() = False AndAlso _
                    v_recPrc.Equals(recLgc.ParentPrc) Then

                    v_acsLogicList.AddRecWithKeychk(recLgc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The index advances only on a non-match, so after a deletion the same position is read
        ''' again; an open edit form is closed without checks first.
        ''' </summary>
        Public Sub DelPrcLogicGrp(ByVal v_recPrc As Worker.CWorker)
            Dim i As Integer = 0
            Do While (i < Me.Count)
                Dim recLgc As CBehavior = Me.GetElm(i)
                If v_recPrc.Equals(recLgc.ParentPrc) Then
                    If recLgc.IsEditing() Then
                        recLgc.EditingForm.CloseWithoutChk()
                    End If
                    recLgc.DeleteOprt()
                Else
                    i += 1
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Refreshes each behavior's search text and using list.
        ''' </summary>
        Public Sub SetUsingElmList()
            For Each recLgc As CBehavior In Me
                recLgc.UpdateUsingElmList()
            Next
        End Sub

        ''' <summary>
        ''' Blocks a new record once the list holds 10 and shows a warning.
        ''' </summary>
        Protected Overrides Function pCanCreateNewRecByBE() As Boolean
            If Me.Count >= 10 Then
                CMsgMgr.ViewWarn(CMainEditionMsgRes.CNT_RESTRICTION_LOGIC)
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Sets the table name and the id and name prefixes for this list's records.
        ''' </summary>
        Public Sub New()
            m_sTblNm = "PR_LGC"
            m_sIdPrefix = "LGC"
            m_sNmPrefix = "L"
        End Sub

        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CBehavior.GetNewRec()
        End Function

    End Class

End Namespace
