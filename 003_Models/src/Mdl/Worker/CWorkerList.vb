' Holds the process workers of a model as a list of CWorker records. The constructor sets the
' table name and the ID and name prefixes, and new records are created as CWorker. Creating one is
' refused once the list holds 8 or more. The helper methods walk the list by index and cast each
' element to CWorker, either to gather data into another list or to reset each worker's logic
' list.
Imports Models.Mdl
Imports Util

Namespace Mdl.Worker
	''' <summary>
	''' <para>リスト</para>
	''' </summary>
	''' <remarks>　作成　2010/02/09</remarks>
	Public Class CWorkerList
		Inherits CNodeList

		''' <summary>
		''' Shadows the base logger so that this list logs under its own category.
		''' </summary>
		Private Shadows m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Prc.Acs")

		''' <summary>
		''' 全ての親の DFD をリストに追加する
		''' </summary>
		''' <param name="v_acsDfdList"></param>
		''' <remarks></remarks>
		Public Sub PickoutParentDfd(ByVal v_acsDfdList As CNodeList)
			For i As Integer = 0 To Count - 1
				Dim mdlPrc As CWorker = CType(GetElm(i), CWorker)
				' Each worker adds its ParentDfd; AddRecWithKeychk on the target list decides how
				' repeated entries are handled.
				v_acsDfdList.AddRecWithKeychk(mdlPrc.ParentDfd)
			Next
		End Sub

		''' <summary>
		''' <para>すべてのロジックリストをリセット</para>
		''' </summary>
		''' <remarks>　作成　2010/02/20</remarks>
		Public Sub ResetLogicList()
			For i As Integer = 0 To Count - 1
				CType(GetElm(i), CWorker).ResetLogicList()
			Next
		End Sub

		''' <summary>
		'''  全てのプロセスが持つデータを取得する
		''' </summary>
		''' <param name="v_acsDtList"> 取得したデータの置き場所 </param>
		Public Sub GetLocalDt(ByVal v_acsDtList As CNodeList)
			For i As Integer = 0 To Count - 1
            Dim mdlPrc As CWorker = CType(GetElm(i), CWorker)
            ' Appends each worker's whole LocalDtList, in list order, to the target list.
            v_acsDtList.AddList(mdlPrc.LocalDtList)
         Next
		End Sub

      Public Sub New()
         m_sTblNm = "PR_PRC"
         m_sIdPrefix = "PRC"
         m_sNmPrefix = "P"
      End Sub

      Protected Overrides Function pGetNewRec() As CBaseElm
			Return CWorker.GetNewRec
		End Function

      Protected Overrides Function pCanCreateNewRecByBE() As Boolean
         ' Refuses with a warning when 8 or more workers already exist.
         If Me.Count >= 8 Then
            CMsgMgr.ViewWarn(CMainEditionMsgRes.CNT_RESTRICTION_PRC, "", "", "")
            Return False
         End If
         Return True
      End Function

	End Class
End Namespace
