' Turns the grid selection of a list form into a search result and hands it back to the caller
' through an event. Double-click, Enter and every button of bpnlBtnPanel go to
' pNotyfiSearchResult. That method reads the selected records, checks them with pDtChk and raises
' one of three events chosen by SearchMode, then closes the form. Callers set SearchMode and
' subscribe to the matching event before the form completes. Derived forms override pMakeResultStr
' to build the STR result and pDtChk to add checks.
Imports Util
Imports Util.CMsgMgr
Imports Util.CLogMgr
Imports Models.Mdl

Partial Public Class FBaseListSearch
    Inherits FBaseList

    'ログ
    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.List.Search")

#Region "メンバ"
    ''' <summary>
    ''' Defaults to STR, so a caller that never sets SearchMode receives SearchDoneStr.
    ''' </summary>
    Private m_eSearchMode As ESearchMode = ESearchMode.STR
#End Region


#Region "イベント定義"
    ''' <summary>
    ''' Each completion raises only the one event that matches SearchMode.
    ''' </summary>
    Public Event SearchDone(ByVal v_acsMdlList As CBaseList)        '検索完了時(リスト)
    Public Event SearchDoneStr(ByVal v_sStr As String)              '検索完了時(文字列)
    Public Event SearchDoneMdl(ByVal v_mdlData As CBaseElm)         '検索完了時(1件選択)

#End Region

#Region "std.プロパティ"
    '***********************************************************************
    ' PROCEDURE:
    '     SearchMode
    ' PURPOSE:
    '     
    ' NOTES:
    '     検索完了時の戻りデータの設定
    '***********************************************************************
    Public Property SearchMode() As ESearchMode
        Get
            Return m_eSearchMode
        End Get
        Set(ByVal value As ESearchMode)
            m_eSearchMode = value
        End Set
    End Property
#End Region

#Region "std.virtual Sub"
    '***********************************************************************
    ' PROCEDURE:
    '     pMakeResultStr
    ' PURPOSE:
    '     
    ' NOTES:
    '     選択されたリストから結果の文字列を生成する
    '***********************************************************************
    Protected Overridable Function pMakeResultStr(ByVal v_acsRecList As CBaseList) As String
        ' The base builds an empty string, so STR mode returns "" unless a derived form overrides
        ' this.
        Return ""
    End Function
#End Region

#Region "std.Sub"
    '***********************************************************************
    ' PROCEDURE:
    '     pNotyfiSearchResult
    ' PURPOSE:
    '     
    ' NOTES:
    '     検索完了通知
    '***********************************************************************
    Protected Sub pNotyfiSearchResult()
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim acsSelRecList As CBaseList
        acsSelRecList = grdRecList.GetSelectedRecords()

        ' When the check fails, no event is raised and the form stays open, so the user can select
        ' again.
        If pDtChk(acsSelRecList) = True Then
            Select Case SearchMode()
                Case ESearchMode.STR
                    Dim sResult As String = pMakeResultStr(acsSelRecList)
                    RaiseEvent SearchDoneStr(sResult)

                Case ESearchMode.LIST
                    RaiseEvent SearchDone(acsSelRecList)

                Case ESearchMode.ONE_DATA
                    ' Only the first selected record is passed, even if several are selected; the
                    ' base pDtChk guarantees at least one, so GetElm(0) has an element to return.
                    RaiseEvent SearchDoneMdl(acsSelRecList.GetElm(0))
            End Select

            ' VB events run their handlers before RaiseEvent returns, so subscribers see the
            ' result while the form is still open.
            Me.Close()
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End If
    End Sub

#End Region

#Region "private Function"
    '***********************************************************************
    ' PROCEDURE:
    '     pDtChk
    ' PURPOSE:
    '     
    ' NOTES:
    '     データチェック
    '***********************************************************************
    Protected Overridable Function pDtChk(ByVal v_acsRecList As CBaseList) As Boolean
        ' An empty selection shows a "not selected" warning naming records and blocks the result.
        If v_acsRecList.Count() = 0 Then
            ViewWarn(CComMsgRes.NOT_SELECTED, CWordRes.Inst.RECORD(), "", "")
            Return False
        End If

        Return True
    End Function

#End Region

#Region "overraides"
    '***********************************************************************
    ' PROCEDURE:
    '     pGrdDblClick
    ' PURPOSE:
    '     
    ' NOTES:
    '     グリッドのダブルクリックを通知(Override用 仮想)
    '     LBL_HELP_PRM_1       [in] 選択されたレコード
    '***********************************************************************
    Protected Overrides Sub pGrdDblClick(ByVal v_recData As CBaseElm)
        ' The record argument is not used; the result is built from the whole selection.
        pNotyfiSearchResult()
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     pGrdEnterClick
    ' PURPOSE:
    '     
    ' NOTES:
    '     グリッドのEnterKeyDownを通知(Override用 仮想)
    '     LBL_HELP_PRM_1       [in] 選択されたレコード
    '***********************************************************************
    Protected Overrides Sub pGrdEnterClick(ByVal v_recData As CBaseElm)
        pNotyfiSearchResult()
    End Sub
#End Region

#Region "UI Event"
    ''' <summary>
    ''' Any button kind leads to the same completion; v_bkndBtn is not inspected.
    ''' </summary>
    Private Sub bpnlBtnPanel_BtnClick(ByVal v_bkndBtn As TComBtnpnl03.BtnKind) Handles bpnlBtnPanel.BtnClick
        pNotyfiSearchResult()
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     FBaseListSearch_Resize
    ' PURPOSE:
    '     
    ' NOTES:
    '     リサイズ処理
    '***********************************************************************
    Private Sub FBaseListSearch_Resize(ByVal v_oSender As Object, ByVal v_eargEventArgs As System.EventArgs) Handles MyBase.Resize
        With Me.bpnlBtnPanel
            ' Keeps the panel at the top right with a 10 px gap; a client width of 500 and a panel
            ' width of 120 give Left 370.
            .Left = Me.ClientSize.Width - .Width - 10
            .Top = 0
        End With
    End Sub

#End Region


    '***********************************************************************
    ' PROCEDURE:
    '     ESearchMode
    ' PURPOSE:
    '     検索完了時の戻り値の設定
    ' NOTES:
    '***********************************************************************
    Public Enum ESearchMode
        STR
        LIST
        ONE_DATA
    End Enum

End Class
