' Holds data elements that may belong to a parent data group. It can assign a group to its
' elements, flatten groups one level into another list, and build elements of one type from XML
' child nodes.
Imports Util.CLogMgr

Namespace Mdl.Worker.Dt
Public Class CDtBaseList
  Inherits CNodeList
  Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Acs")

  '使用データグループ
  Private m_recParentGrp As CDt = Nothing
  Public Property ParentGrp() As CDt
    Get
      Return m_recParentGrp
    End Get
    Set(ByVal value As CDt)
      m_recParentGrp = value
    End Set
  End Property

  ''' <summary>
  ''' With no ParentGrp, the element's Grp is left as it was. The same instance is returned so it
  ''' can be used inline.
  ''' </summary>
  Public Function InitDt(ByVal v_recDt As CDtBase) As CDtBase
    If Not IsNothing(ParentGrp) Then
      v_recDt.Grp = ParentGrp
    End If

    Return v_recDt
  End Function
  Public Sub SetGrp(ByVal v_recGrp As CDt)
    For idx As Integer = 0 To Count() - 1
      CType(GetElm(idx), CDtBase).Grp = v_recGrp
    Next
  End Sub

  ''' <summary>
  ''' Appends to the given list without clearing it. A group adds its members instead of itself, but
  ''' groups nested inside a group are added as they are.
  ''' </summary>
  Public Sub GetClassifiedList(ByVal v_acsIoBase As CDtBaseList)
    For idx As Integer = 0 To Count() - 1
      Dim recDt As CDtBase = GetElm(idx)
      If recDt.IsGrp Then
        Dim acs As CDtBaseList = recDt.AsGrp.DtList
        For idxW As Integer = 0 To acs.Count - 1
          Dim recWk As CDtBase = acs.GetElm(idxW)

          v_acsIoBase.AddRec(recWk)
        Next
      Else
        v_acsIoBase.AddRec(recDt)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Creates one element of the given type for each child node, loads it from that node and adds it
  ''' in node order.
  ''' </summary>
  Public Sub CreateRecByType(ByVal v_ndGroup As Util.CXml.NodeTree, _
                     ByVal v_eType As CDtBase.EObjType, _
                     ByVal v_oMdlCtrl As CCtlr)
    For Each ndChild As Util.CXml.Node In v_ndGroup.ChildNodes
      Dim recDt As CDtBase = CDtBase.CreateRecByType(v_eType, v_oMdlCtrl)

      recDt.GetInfoByNode(ndChild)
      AddRec(recDt)
    Next
  End Sub

  Public Sub TmpConvertOprt300(ByVal v_acsFlowList As CFlowList)
    For Each recMdl As CDtBase In Me
      recMdl.TmpConvertOprt300(v_acsFlowList)
    Next
  End Sub

  Protected Overrides Function pGetNewRec() As CBaseElm
    Return Nothing
  End Function
  Protected Overrides Function pCanCreateNewRecByBE() As Boolean
    Return True
  End Function
End Class
End Namespace
