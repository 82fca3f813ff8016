' Holds a list of CField elements and answers questions about them by asking each field in turn,
' in index order. Lookups stop at the first field that gives a result, while the fill and classify
' methods visit every field. The constructor sets the inherited table name and prefixes. New
' elements come from CField, and a creation check refuses to add one once two already exist.
Imports Models.Mdl.Worker.Dt

Namespace Mdl.Worker
Public Class CFieldList
       Inherits CNodeList

    '**************************************************************
    ' declaration
    '**************************************************************
    Dim m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Dfd.Acs")

    '**************************************************************
    ' constructor and destructor
    '**************************************************************
    Public Sub New()
        m_sTblNm = "PR_WKV"
        m_sIdPrefix = "WKV"
        m_sNmPrefix = "WKV"
    End Sub

    '**************************************************************
    ' function and sub
    '**************************************************************
    Public Function GetPrcPos(ByVal v_recPrc As CWorker) As CField.CArea
        Dim oArea As CField.CArea
        For intI As Integer = 0 To Count - 1
            ' The first field that returns a non-Nothing area wins, so later fields are never
            ' asked. An empty list, or one where no field matches, gives Nothing.
            oArea = DirectCast(GetElm(intI), CField).GetPrcPos(v_recPrc)
            If IsNothing(oArea) = False Then
                Return oArea
            End If
        Next
        Return Nothing
    End Function

    Public Function HasDt(v_recDt As CDtBase) As Boolean
        For intI As Integer = 0 To Count - 1
            ' This stops at the first field that holds the data. An empty list returns False.
            If DirectCast(GetElm(intI), CField).HasDt(v_recDt) = True Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub GetPrcLocalDt(v_acsDtList As CFlowList)
        ' The target list is cleared first, so it ends up holding only what this call's fields
        ' add.
        v_acsDtList.ClearRec()
        For intI As Integer = 0 To Count - 1
            DirectCast(GetElm(intI), CField).GetPrcLocalDt(v_acsDtList)
        Next intI
    End Sub

    Public Sub ClassifyUsedDtFlow(v_oListInfo As CPrjGenMdl.CSubInfo)
        For intI As Integer = 0 To Count - 1
            DirectCast(GetElm(intI), Models.Mdl.Worker.CField).ClassifyUsedDtFlow(v_oListInfo)
        Next
    End Sub

    Public Sub ClassifyUsedDtFlow(v_acsChkPrcList As CNodeList, v_oListInfo As CPrjGenMdl.CSubInfo)
        For intI As Integer = 0 To Count - 1
            ' This overload does the same per-field pass but also hands the check list to each
            ' field.
            DirectCast(GetElm(intI), Models.Mdl.Worker.CField).ClassifyUsedDtFlow(v_acsChkPrcList, v_oListInfo)
        Next
    End Sub


    '**************************************************************
    Protected Overrides Function pGetNewRec() As CBaseElm
        Return CField.GetNewRec
    End Function

    '**************************************************************
    Protected Overrides Function pCanCreateNewRecByBE() As Boolean
        ' With 0 or 1 elements creation is allowed. At 2 the user is warned and creation is
        ' refused.
        If Count() >= 2 Then
            Util.CMsgMgr.ViewWarn(CMainEditionMsgRes.CNT_RESTRICTION_DFD, "", "", "")
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
