' Holds CWorkerGroupDt records, each describing one connection from a source worker group to a
' destination worker group, where either end may be Nothing. Each record carries a list of GroupDt
' entries. ApplyDt finds or creates the record for a pair and adds a flow to it, using
' GetTaskDtListInfo, the pair lookup the other methods also rely on. The two RemoveDt overloads
' strip data from every record, commit the ones that still hold entries, and gather the emptied
' ones for deletion after the loop. ChkModelDiffForMultiLang compares two such lists pair by pair
' and then record by record.
Option Explicit On 
Option Strict On

Imports Util
Imports Util.CLogMgr
Imports Util.CXml
Imports Util.CDic
Imports Models.Mdl.Worker

Namespace Mdl.Tmg.Tsk

    ''' <summary>
    ''' DfdのLog
    '''
    ''' ・タスク間の繋がり
    ''' </summary>
    Public Class CWorkerGroupDtList
        Inherits CNodeList


        ''' <summary>ロガー</summary>
        Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Ex.TaskDt.Acs")

        ''/////////////////////////////////////////////////////////////////////
        '' 関連レコード一括処理
        ''/////////////////////////////////////////////////////////////////////

        Public Sub UpdateFrTaskCopyInf(ByVal v_recTaskDtInf As CWorkerGroupDt.GroupDt)

            ' The entry's ParentRec must be a CWorkerGroupDt. Work happens only when that record
            ' has no source group.
            Dim recTaskDt As CWorkerGroupDt = CType(v_recTaskDtInf.ParentRec, CWorkerGroupDt)

            ''' 次元繋がりかつ情報更新項目が無い場合
            If (IsNothing(recTaskDt.TaskFr)) Then

                ''' 同じ次元の繋がり（1しかないはず）を検索
                Dim cntLoop As Integer
                Dim recWkTask As CWorkerGroupDt
                ' The given entry's CopyInfFr is copied into each matching entry.
                For cntLoop = 0 To Count - 1
                    ' Scans the whole list for records whose source is this record's destination,
                    ' rather than stopping at the first.
                    recWkTask = CType(GetElm(cntLoop), CWorkerGroupDt)

                    If (Not IsNothing(recWkTask.TaskFr)) Then

                        If (recWkTask.TaskFr.Equals(recTaskDt.TaskTo)) Then

                            Dim recWkTaskDtInfoList As CWorkerGroupDt.GroupDtList = recWkTask.TaskDtInfoList
                            Dim WktaskCnt As Integer
                            Dim recWkTaskInf As CWorkerGroupDt.GroupDt
                            For WktaskCnt = 0 To recWkTaskDtInfoList.Count - 1
                                recWkTaskInf = CType(recWkTaskDtInfoList.GetElm(WktaskCnt), CWorkerGroupDt.GroupDt)

                                ' For every entry with the same Dt, the given entry's CopyInfFr
                                ' receives that entry's CopyInfFr. If several match, the last one
                                ' in list order wins.
                                If (recWkTaskInf.Dt.Equals(v_recTaskDtInf.Dt)) Then
                                    v_recTaskDtInf.CopyInfFr.Copy(recWkTaskInf.CopyInfFr)
                                End If

                            Next

                        End If

                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' 情報チェックフラグクリア
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearValidChk()
            Dim cntLoop As Integer
            Dim recTask As CWorkerGroupDt
            For cntLoop = 0 To Count - 1
                recTask = CType(GetElm(cntLoop), CWorkerGroupDt)
                ' Each record clears its own check flag, and nothing is committed afterwards.
                recTask.ClearValidChk()
            Next
            ''''' クリアだけなので、コミット不要

        End Sub

        ''' <summary>
        ''' 不要データを削除する
        ''' </summary>
        Public Sub DelInvalidDt()
            Dim cntLoop As Integer
            Dim recTask As CWorkerGroupDt
            For cntLoop = 0 To Count - 1
                recTask = CType(GetElm(cntLoop), CWorkerGroupDt)
                ' Each record deletes its own invalid data; no list-level commit follows.
                recTask.DelInvalidDt()
            Next

            ''commit不要（DelInvalidDt内部でコミット済）

        End Sub

        ''' <summary>
        ''' グループの変更があれば更新
        ''' </summary>
        Public Sub UpdateByGrpDtMod(ByVal v_recGrp As Worker.Dt.CDt)
            Dim wrkItem As CWorkerGroupDt
            For i As Integer = 0 To Count - 1
                wrkItem = CType(GetElm(i), CWorkerGroupDt)
                ' Only records for which HasThisGrp is True are updated; the rest are left
                ' unchanged.
                If (wrkItem.HasThisGrp(v_recGrp)) Then
                    wrkItem.UpdateByGrpDtMod(v_recGrp)
                End If
            Next

        End Sub

        ''/////////////////////////////////////////////////////////////////////
        '' コンストラクタ
        ''/////////////////////////////////////////////////////////////////////
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ''' DBアクセス情報設定
            m_sTblNm = "EX_TKDT"
            m_sIdPrefix = "TDT"
            m_sNmPrefix = "TDT"
        End Sub

        ''/////////////////////////////////////////////////////////////////////
        '' コピー関連
        ''/////////////////////////////////////////////////////////////////////

        Protected Overrides Function pGetNewRec() As CBaseElm
            ' ApplyDt creates its new records through this factory.
            Return CWorkerGroupDt.GetNewRec
        End Function

        ''/////////////////////////////////////////////////////////////////////
        '' 関連レコード操作関数群
        ''/////////////////////////////////////////////////////////////////////
        ''' <summary>
        ''' 指定されたデータを繋げる、
        ''' また、情報を更新する
        ''' </summary>
        ''' <param name="v_recIoFlow">対象の作業者グループ</param>
        ''' <param name="v_recSrcTask">作業者グループ</param>
        ''' <param name="v_recDstTask">戻る作業者グループ</param>
        ''' <remarks></remarks>
        Public Function ApplyDt(ByVal v_recIoFlow As Worker.Dt.CFlow, _
                                        ByVal v_recSrcTask As CWorkerGroup, _
                                        ByVal v_recDstTask As CWorkerGroup) As CWorkerGroupDt

            ''' 作業者グループが片一方でもなく、もう一方と同じならば無視
            If (Not IsNothing(v_recSrcTask)) Then
                ' A connection from a group to itself is ignored and returns Nothing. When both
                ' groups are Nothing, neither branch returns, and a record with both ends Nothing
                ' is found or created.
                If (v_recSrcTask.Equals(v_recDstTask)) Then
                    Return Nothing
                End If
            ElseIf (Not IsNothing(v_recDstTask) AndAlso v_recDstTask.Equals(v_recSrcTask)) Then
                Return Nothing
            End If

            ' Looking up first means repeated calls for the same pair add flows to one record
            ' instead of creating another.
            Dim recTaskFmtInfo As CWorkerGroupDt = GetTaskDtListInfo(v_recSrcTask, v_recDstTask)

            ''' リストの中にデータが存在しなければ、追加する
            If (IsNothing(recTaskFmtInfo)) Then

                recTaskFmtInfo = CType(pGetNewRec(), CWorkerGroupDt)
                recTaskFmtInfo.TaskFr = v_recSrcTask
                recTaskFmtInfo.TaskTo = v_recDstTask

                ''' リストに追加
                AddRec(recTaskFmtInfo)
            End If

            ''' その一覧に業務データを設定
            recTaskFmtInfo.AddDt(v_recIoFlow)

            ' Returns the record for the pair, whether it already existed or was just added.
            Return recTaskFmtInfo
        End Function

        ''' <summary>
        ''' 指定された収入作業者グループ繋がり情報を取得
        ''' </summary>
        ''' <param name="v_recTaskFr">作業者グループ</param>
        ''' <param name="v_recTaskTo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTaskDtListInfo(ByVal v_recTaskFr As CWorkerGroup, ByVal v_recTaskTo As CWorkerGroup) As CWorkerGroupDt

            Dim cntLoop As Integer
            Dim recTaskFmtInfo As CWorkerGroupDt

            For cntLoop = 0 To Count - 1

                recTaskFmtInfo = CType(GetElm(cntLoop), CWorkerGroupDt)

                ''' 作業者グループに所属する人と等しかったらリターン
                Dim blkEqualChk As Boolean = False
                ' A Nothing source matches only records whose source is also Nothing. Otherwise
                ' pMdlEqualChk decides.
                If (IsNothing(v_recTaskFr)) Then
                    If (IsNothing(recTaskFmtInfo.TaskFr)) Then
                        blkEqualChk = True
                    End If
                ElseIf (v_recTaskFr.pMdlEqualChk(v_recTaskFr, recTaskFmtInfo.TaskFr)) Then
                    blkEqualChk = True
                End If

                If (blkEqualChk) Then

                    ' The destination is matched the same way. The pair is ordered, so (A,B) never
                    ' matches a record for (B,A).
                    If (IsNothing(v_recTaskTo)) Then

                        If (IsNothing(recTaskFmtInfo.TaskTo)) Then
                            Return recTaskFmtInfo
                        Else
                            ' Moves on to the next record; the search returns the first match in
                            ' list order.
                            Continue For
                        End If

                    Else

                        If (v_recTaskTo.pMdlEqualChk(v_recTaskTo, recTaskFmtInfo.TaskTo)) Then
                            Return recTaskFmtInfo
                        End If

                    End If

                End If

            Next

            ' No record has this exact pair.
            Return Nothing
        End Function

        ''' <summary>
        ''' 指定された作業者グループ業務情報を取得
        ''' </summary>
        ''' <param name="v_recTaskFr">作業者グループ</param>
        ''' <param name="v_recTaskTo"></param>
        ''' <param name="v_recDt">業務</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTaskDtInfo(ByVal v_recTaskFr As CWorkerGroup, _
                                       ByVal v_recTaskTo As CWorkerGroup, _
                                       ByVal v_recDt As Worker.Dt.CDtBase) As CWorkerGroupDt.GroupDt

            Dim recTaskDt As CWorkerGroupDt = GetTaskDtListInfo(v_recTaskFr, v_recTaskTo)

            ' Without a record for the pair there is no entry to look up, so Nothing is returned.
            If (IsNothing(recTaskDt)) Then
                Return Nothing
            End If

            Return recTaskDt.GetDtInfo(v_recDt)
        End Function

        ''' <summary>
        ''' 指定された収入データリストを作業者グループから削除する
        ''' </summary>
        ''' <param name="v_recIoFlw">収入データのリスト</param>
        ''' <remarks></remarks>
        Public Sub RemoveDt(ByVal v_recIoFlw As Worker.Dt.CFlow)

            ''' 作業者グループを削除用に保持しておくリスト
            Dim aryDelTaskDt As New CList()

            ''' 削除
            Dim recTaskDt As CWorkerGroupDt
            Dim blkResult As Boolean
            Dim cntLoop As Integer
            For cntLoop = 0 To Count - 1

                ''' リストを検索
                recTaskDt = CType(GetElm(cntLoop), CWorkerGroupDt)

                ''' 収入データリストを削除とコミット処理
                blkResult = recTaskDt.RemoveDt(v_recIoFlw)
                ' Only records that actually lost data are touched. Those left empty are
                ' collected, and those still holding entries are committed right away.
                If (blkResult) Then
                    If (recTaskDt.TaskDtInfoList.Count = 0) Then
                        ' Emptied records are collected rather than removed inside the loop, so
                        ' the indices stay valid while Count is walked.
                        aryDelTaskDt.Add(recTaskDt, Nothing)
                    Else
                        recTaskDt.Commit()
                    End If

                End If

            Next

            ''' 新型スプレッド控オブジェクトから削除
            pDelTaskDt(aryDelTaskDt)

            aryDelTaskDt.Clear()
            aryDelTaskDt = Nothing
        End Sub

        ''' <summary>
        ''' 指定されたデータリストを作業者グループリストから削除する
        ''' </summary>
        ''' <param name="v_recIoDt">データのリスト</param>
        ''' <remarks></remarks>
        Public Sub RemoveDt(ByVal v_recIoDt As Worker.Dt.CDtBase)

            ''' 作業者グループを削除用に保持しておくリスト
            Dim aryDelTaskDt As New CList()

            ''' 削除
            Dim recTaskDt As CWorkerGroupDt
            Dim blkResult As Boolean
            Dim cntLoop As Integer
            For cntLoop = 0 To Count - 1

                ''' リストを検索
                recTaskDt = CType(GetElm(cntLoop), CWorkerGroupDt)

                ''' データリストを削除とコミット処理
                blkResult = recTaskDt.RemoveDt(v_recIoDt)
                ' Same handling as the flow overload: records left empty are collected, and the
                ' rest are committed.
                If (blkResult) Then
                    If (recTaskDt.TaskDtInfoList.Count = 0) Then
                        aryDelTaskDt.Add(recTaskDt, Nothing)
                    Else
                        recTaskDt.Commit()
                    End If

                End If

            Next

            ''' 新型スプレッド控オブジェクトから削除
            pDelTaskDt(aryDelTaskDt)

            aryDelTaskDt.Clear()
            aryDelTaskDt = Nothing
        End Sub

        ''' <summary>
        ''' 作業者グループデータの多言語化チェック
        ''' </summary>
        ''' <param name="v_acsTargetList">比較対象リスト</param>
        ''' <param name="v_lstInfoList">問題情報格納先</param>
        ''' <param name="v_mdlViewData">問題のあったモデルの上のデータ</param>
        ''' <returns>問題の数</returns>
        ''' <remarks></remarks>
        Public Overrides Function ChkModelDiffForMultiLang( _
                        ByVal v_acsTargetList As CBaseList,
                        ByVal v_lstInfoList As CComMdlViewInfoList,
                        ByVal v_mdlViewData As CBaseElm) As Integer

            ' The result counts three kinds of problems. First, records here with no record for
            ' the same pair in the target. Second, target records with no pair here, each reported
            ' as "Odd Element". Third, whatever the per-record check returns for pairs present on
            ' both sides. For example, (A,B),(A,C) compared with (A,B),(B,C) counts 2, plus the
            ' result for (A,B).
            Dim intNum As Integer = 0

            ' The target list must be a CWorkerGroupDtList, or CType throws InvalidCastException.
            Dim oTargetLst As CWorkerGroupDtList = CType(v_acsTargetList, CWorkerGroupDtList)
            Dim oWgdt As CWorkerGroupDt
            Dim target As CWorkerGroupDt
            Dim elm As CBaseElm

            ''----------------------------------------------------------
            '' 存在を確認する
            ''----------------------------------------------------------

            '' 参照元に存在するか
            For i As Integer = 0 To Count - 1
                oWgdt = CType(GetElm(i), CWorkerGroupDt)

                With oWgdt
                    target = oTargetLst.GetTaskDtListInfo(.TaskFr, .TaskTo)
                    '対象が存在しない場合
                    If (IsNothing(target)) Then
                        '不要なエレメント
                        v_lstInfoList.AddInfo(oWgdt, "Odd Element", v_mdlViewData)
                        intNum = intNum + 1
                    End If
                End With
            Next

            '' 相手側に存在するか
            For i As Integer = 0 To v_acsTargetList.Count - 1

                ' The reverse pass reads the target list through the base reference, and each
                ' element must be a CWorkerGroupDt.
                elm = v_acsTargetList.GetElm(i)
                oWgdt = CType(elm, CWorkerGroupDt)

                With oWgdt
                    elm = GetTaskDtListInfo(.TaskFr, .TaskTo)
                    '対象が存在しない場合
                    If (IsNothing(elm)) Then
                        '不要なエレメント
                        v_lstInfoList.AddInfo(oWgdt, "Odd Element", v_mdlViewData)
                        intNum = intNum + 1
                    End If
                End With
            Next

            ''----------------------------------------------------------
            '' 要素ごとのチェック処理に移る
            ''----------------------------------------------------------
            For i As Integer = 0 To Count - 1

                oWgdt = CType(GetElm(i), CWorkerGroupDt)
                ' Pairs missing on either side were already counted above, so only matched pairs
                ' reach the per-record check.
                elm = oTargetLst.GetTaskDtListInfo(oWgdt.TaskFr, oWgdt.TaskTo)
                If (Not IsNothing(elm)) Then
                    '要素としては存在する
                    target = CType(elm, CWorkerGroupDt)

                    '要素個別のチェック
                    intNum = intNum + oWgdt.ChkModelDiffForMultiLang(target, v_lstInfoList, v_mdlViewData)
                End If

            Next
            Return intNum
        End Function

        ''/////////////////////////////////////////////////////////////////////
        '' 画面制御関連
        ''/////////////////////////////////////////////////////////////////////

        ''' <summary>
        ''' 新型スプレッドの方を消すことでWorkerGroupDtに変更が連動する
        ''' </summary>
        ''' <param name="v_lstTaskDtList">削除する作業者グループ</param>
        ''' <remarks></remarks>
        Private Sub pDelTaskDt(ByVal v_lstTaskDtList As CList)
            Throw New Exception("未対応")
        End Sub

    End Class
End Namespace
