' Holds a list of CFigure elements and answers questions about the link data each figure points
' to: lookup by key, name or equality, counting, removal, and collecting the distinct link data
' into another list. Most methods walk the list by index through GetElm and cast each element to
' CFigure, so every element is expected to be a CFigure; SearchDtAndDelPos further expects CLine.
' Other methods push state out to the figures: parents, ZOrder numbering, group moves, display
' reflection, and rebinding links after cloning by looking up each figure's LinkDataKey. Sorting
' copies m_lstMdlList into an array and builds a fresh list, so this list keeps its own order.
Imports System.Drawing
Imports Util

Namespace Mdl.Pos

    ''' <summary>
    ''' 形の操作をまとめたクラス
    ''' </summary>
    ''' <remarks>
    ''' 座標を持たない図形も含める
    ''' </remarks>
    Public Class CFigureList
        Inherits CSubElmList

#Region "データクラス実装"

#Region "メンバ変数"
        ''' <summary>ログクラス</summary>
        Private m_oLogger As CLogMgr.Logger

#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Base construction runs first, then the logger used by the IN/OUT trace calls in the
            ' lookup and removal methods is fetched under a fixed category name.
            MyBase.New()
            'ロガー
            m_oLogger = CMainCtrl.GetLogger("MdlAcs.Pos.Acs")
        End Sub
#End Region

#Region "機能"
        ''' <summary>
        ''' リンクデータの取得
        ''' </summary>
        ''' <param name="v_iIndex">要素インデックス</param>
        ''' <returns>リンクデータ</returns>
        Public Overridable Overloads Function GetLinkRec(ByVal v_iIndex As Integer) As CBaseElm

            ' Casts the element at v_iIndex to CFigure and returns its LinkData, which can be
            ' Nothing for a figure without a link; LinkRecExistsByKey and ReplaceMdlInfo check for
            ' that before using it.
            Return (CType(GetElm(v_iIndex), CFigure)).LinkData

        End Function
        ''' <summary>
        ''' 指定のキーを持っているリンクデータをリストより取得する。
        ''' </summary>
        ''' <param name="v_sKey">キー</param>
        ''' <returns>存していた場合はそのリンクデータを,無ければNothng</returns>
        Public Overridable Overloads Function GetLinkRecByKey(ByVal v_sKey As String) As CBaseElm

            ' Linear scan in list order; the first figure whose link data Key equals v_sKey wins,
            ' so when several figures share a key the later ones are never returned.
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim rec As CFigure = CType(GetElm(iRecIdx), CFigure)
                ' Figures without link data are skipped before their Key is read.
                If IsNothing(rec.LinkData) = False AndAlso _
                    rec.LinkData.Key = v_sKey Then
                    ' The OUT trace is written on both the found and the not-found exit, so every
                    ' IN has a matching OUT.
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                    Return rec.LinkData
                End If
            Next
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            Return Nothing
        End Function
        ''' <summary>
        ''' 指定のNmを持っているリンクデータをリストより取得する。
        ''' </summary>
        ''' <param name="v_sNm">Nm</param>
        ''' <returns>存していた場合はそのリンクデータを,無ければNothng</returns>
        Public Overridable Overloads Function GetLinkRecByNm(ByVal v_sNm As String) As CBaseElm

            ' Same first-match scan as GetLinkRecByKey, but it compares Nm instead of Key and
            ' writes no trace.
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recItem As CFigure = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recItem.LinkData) = False AndAlso _
                    recItem.LinkData.Nm = v_sNm Then
                    Return recItem.LinkData
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' 指定のリンクデータを示す要素が存在するかをチェック
        ''' </summary>
        ''' <param name="v_oLinkData">リンクデータ</param>
        ''' <returns>存在するか?</returns>
        Public Function LinkRecExists(ByVal v_oLinkData As CBaseElm) As Boolean

            ' Equals is called on the argument, so v_oLinkData must not be Nothing; a figure with
            ' no link data is passed to Equals as Nothing.
            For iRecIdx As Integer = 0 To Me.Count - 1
                'リンクデータの取得
                Dim recLinkData As CBaseElm = GetLinkRec(iRecIdx)
                'クラスチェック付きデータの比較
                If v_oLinkData.Equals(recLinkData) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' 指定された図形リンクの数を返す
        ''' </summary>
        ''' <param name="v_oLinkData">リンクデータ</param>
        ''' <returns>数</returns>
        Public Function LinkRecCount(ByVal v_oLinkData As CBaseElm) As Integer
            ' Counts every figure whose link data equals v_oLinkData instead of stopping at the
            ' first match, e.g. three figures linked to the same element give 3 and an empty list
            ' gives 0.
            LinkRecCount = 0
            For iRecIdx As Integer = 0 To Me.Count - 1
                'リンクデータの取得
                Dim recLinkData As CBaseElm = GetLinkRec(iRecIdx)
                'クラスチェック付きデータの比較
                If v_oLinkData.Equals(recLinkData) Then
                    LinkRecCount += 1
                End If
            Next
        End Function
        ''' <summary>
        ''' 指定のキーのリンクデータを示す位置情報が存在するかをチェック
        ''' </summary>
        ''' <param name="v_oLinkData">確認したいキーを持つデータ</param>
        ''' <returns>存在するか?</returns>
        Public Function LinkRecExistsByKey(ByVal v_oLinkData As CBaseElm) As Boolean

            ' Matches by the Key string, not by Equals, so a different object carrying the same
            ' Key still counts as present; figures with no link data are skipped.
            For iRecIdx As Integer = 0 To Me.Count - 1
                'リンクデータの取得
                Dim recLinkData As CBaseElm = GetLinkRec(iRecIdx)
                'キーによってデータの比較
                If IsNothing(recLinkData) = False AndAlso _
                    v_oLinkData.Key = recLinkData.Key Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' リンクデータより図形を取得
        ''' </summary>
        ''' <param name="v_oLinkData">リンクデータ</param>
        ''' <returns>図形</returns>
        Public Function GetRecByLinkData(ByVal v_oLinkData As CBaseElm) As CFigure

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            Dim recItem As CFigure = Nothing
            ' Returns the figure itself, not its link data, for the first figure whose LinkData
            ' equals v_oLinkData, or Nothing when none does.
            For iRecIdx As Integer = 0 To Me.Count - 1
                recItem = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recItem.LinkData) = False AndAlso _
                    recItem.LinkData.Equals(v_oLinkData) Then
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                    Return recItem
                End If
            Next
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            Return Nothing
        End Function
        ''' <summary>
        ''' リストよりデータを消して消した要素名を返す
        ''' </summary>
        ''' <param name="v_oLinkData">削除されるデータ</param>
        ''' <returns>削除された要素(複数)が帰る場合には最後に削除した要素名</returns>
        ''' <remarks>
        ''' NOTE LINQは現在利用できず条件指定の要素一斉削除が出来ないため
        ''' なかんずく通常版で突き通す
        ''' </remarks>
        Public Function RemoveByLinkData(ByVal v_oLinkData As Object) As CFigure

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            ' Matches are collected first and removed in a second pass, because removing inside
            ' this For loop, whose bound is fixed at Me.Count when it starts, would shift later
            ' elements down and skip them.
            Dim recRemoveList As New CList()
            Dim recPosRec As CFigure = Nothing
            For iRecIdx As Integer = 0 To Me.Count - 1
                recPosRec = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recPosRec.LinkData) = False AndAlso _
                    (recPosRec.LinkData.Equals(v_oLinkData) = True) Then
                    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
                    'リストに追加
                    recRemoveList.Add(recPosRec, Nothing)
                End If
            Next
            ' With no match the method returns Nothing and leaves the list untouched.
            Dim iResult As Integer = recRemoveList.Count
            If iResult = 0 Then
                recRemoveList = Nothing
                Return Nothing
            End If
            With recRemoveList
                ' Each collected figure is removed by object reference; afterwards recPosRec holds
                ' the last one removed, which is the return value, e.g. matches at indices 2 and 5
                ' return the figure that was at index 5.
                For iRemoveIdx As Integer = 0 To .Count - 1
                    recPosRec = CType(.Item(iRemoveIdx), CFigure)
                    Me.RemoveRecByObj(recPosRec)
                Next
            End With
            recRemoveList.Clear()
            recRemoveList = Nothing
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
            Return recPosRec
        End Function
        ''' <summary>
        ''' リンク先の無い要素を削除
        ''' </summary>
        ''' <remarks>
        ''' リンク先が削除されていて一緒に整理し忘れた要素が無いかをチェックし削除する.
        ''' </remarks>
        Public Function RemoveNoLinkPos() As Boolean
            Dim iRecIdx As Integer = 0
            ' A Do While re-reads Me.Count on every pass, and the index advances only when nothing
            ' was removed, because RemoveRec moves the next element into slot iRecIdx.
            Do While iRecIdx < Me.Count
                Dim recPosRec As CFigure = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recPosRec.LinkData) = True Then
                    Me.RemoveRec(iRecIdx)
                Else
                    ' A figure that keeps its link is asked to prune its own unlinked entries
                    ' through CFigure.RemoveNoLinkPos.
                    recPosRec.RemoveNoLinkPos()
                    iRecIdx += 1
                End If
            Loop
        End Function
        ''' <summary>
        ''' データ要素名置換
        ''' </summary>
        ''' <param name="v_sSearch">検索テキスト</param>
        ''' <param name="v_sReplace">置換テキスト</param>
        ''' <returns>置換箇所数</returns>
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer

            ' Starts from the base class's replacement count and then adds the count each figure's
            ' link data reports for its own names.
            ReplaceMdlInfo = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recLinkData As CBaseElm = GetLinkRec(iRecIdx)
                If IsNothing(recLinkData) = False Then
                    Dim iTmpResult As Integer = recLinkData.ReplaceMdlInfo(v_sSearch, v_sReplace)
                    ' Only positive counts are added, so a negative result from a link element
                    ' cannot lower the total.
                    If iTmpResult > 0 Then
                        ReplaceMdlInfo += iTmpResult
                    End If
                End If
            Next
        End Function
        ''' <summary>
        ''' リンクデータのを一覧化する
        ''' </summary>
        ''' <param name="v_acsMdl">一覧リスト</param>
        Public Sub MakeLinkDtList(ByVal v_acsMdl As CBaseList)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            ' The target list is cleared first, so its old contents are dropped; ElmExists then
            ' keeps each link data in it once even when several figures share it, in the order of
            ' the first figure that refers to each.
            v_acsMdl.ClearRec()
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recPosRec As CFigure = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recPosRec.LinkData) = False AndAlso _
                    v_acsMdl.ElmExists(recPosRec.LinkData) = False Then

                    v_acsMdl.AddRec(recPosRec.LinkData)
                End If
            Next
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        ''' <summary>
        ''' 親とリンクデータを一通り設定する
        ''' </summary>
        ''' <param name="v_recParent">親</param>
        Public Sub SetParentWithLinkData(ByVal v_recParent As CBaseElm)

            ' Sets this list's parent, then gives each figure and its link data the same parent
            ' element and this list as ParentList; the link data is cast to CSubElm, so every
            ' figure here is expected to carry CSubElm link data that is not Nothing.
            ParentRec = v_recParent
            Dim recSubElm As CSubElm
            For iRecIdx As Integer = 0 To Count - 1
                Dim recFig As CFigure = CType(GetElm(iRecIdx), CFigure)
                recSubElm = CType(recFig.LinkData, CSubElm)
                recFig.ParentRec = v_recParent
                recFig.ParentList = Me
                recSubElm.ParentRec = v_recParent
                recSubElm.ParentList = Me
            Next
        End Sub
        ''' <summary>
        ''' 表示しているモデル情報に現在保持している図形及びデータリンクを反映
        ''' </summary>
        ''' <remarks>
        ''' <para>保持している図形及びデータリンクはそのものを参照していることとする</para>
        ''' </remarks>
        Public Sub ReflectItemView()

            ' Each figure copies its own state to its display object through ReflectToDispObj.
            For Each recPosRec As CFigure In Me
                recPosRec.ReflectToDispObj()
            Next
        End Sub
        ''' <summary>
        ''' 表示している図形情報に現在保持しているリンクを反映
        ''' </summary>
        Public Sub ReflectItemLink()
            For Each recPosRect As CFigure In Me
                ' Only AREA figures are handled, and they are cast to CRect, so a figure of kind
                ' AREA is expected to be a CRect.
                If recPosRect.PosKind = CFigure.EPosKind.AREA Then
                    CType(recPosRect, CRect).ReflectItemLink()
                End If
            Next
        End Sub
        ''' <summary>
        ''' 表示上のコンテナコントローラに登録されている図形と現在保持している図形の
        ''' リンクを一致させる
        ''' </summary>
        Public Sub ReflectItemContainLink()

            For Each recPos As CFigure In Me
                ' A figure placed inside an area is registered with that area's box display item;
                ' figures with no ParentPosArea are left as they are.
                If IsNothing(recPos.ParentPosArea) = False Then
                    recPos.ParentPosArea.DispItemAsBox.ContainItem(recPos.DispItem)
                End If
            Next
        End Sub
        ''' <summary>
        ''' リンクデータのノード名によるソート済みリストを作成
        ''' </summary>
        ''' <returns>リスト</returns>
        Public Function MakeLinkDtNmSortedList() As CBaseList

            ' Sorting works on an array copy of m_lstMdlList, so this list keeps its order, and
            ' GetNewAcs supplies the new list that receives the sorted elements.
            Dim recLinkDtAry As Object() = m_lstMdlList.MakeAry()
            'クイックソート
            Array.Sort(recLinkDtAry, New CompareNm())
            Dim recLinkDtList As CBaseList = GetNewAcs()
            recLinkDtList.AddAry(recLinkDtAry)
            Return recLinkDtList
        End Function
        ''' <summary>
        ''' ZOrderでソートしたリストを返す
        ''' </summary>
        ''' <returns>ソートされたリスト</returns>
        Public Function SortByZOrder() As CBaseList

            ' Same copy, sort and rebuild as MakeLinkDtNmSortedList, ordered by ascending ZOrder.
            Dim recLinkDtAry As Object() = Me.m_lstMdlList.MakeAry()
            'クイックソート
            Array.Sort(recLinkDtAry, New CompareZOrder())
            Dim recLinkDtList As CBaseList = GetNewAcs()
            recLinkDtList.AddAry(recLinkDtAry)
            Return recLinkDtList
        End Function
        ''' <summary>
        ''' ZOrderを全てリセット
        ''' </summary>
        Public Sub ClearZOrder()

            For iRecIdx As Integer = 0 To Me.Count - 1
                ' -1 marks every figure as unnumbered; SetZOrerBySequence with v_bMust False
                ' treats only values above 0 as already set.
                CType(GetElm(iRecIdx), CFigure).ZOrder = -1
            Next
        End Sub
        ''' <summary>
        ''' 位置情報一覧全体の移動
        ''' </summary>
        ''' <param name="v_pntFrom">移動元座標</param>
        ''' <param name="v_pntTo">移動先座標</param>
        Public Sub MoveItemGrp(ByVal v_pntFrom As Point, ByVal v_pntTo As Point)
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recPosRec As CFigure = CType(GetElm(iRecIdx), CFigure)
                'グループ内座標
                Dim pntInGrp As New Point(recPosRec.Location.X - v_pntFrom.X, recPosRec.Location.Y - v_pntFrom.Y)
                'グループ移動に伴う移動
                Dim pntMove As New Point(v_pntTo.X + pntInGrp.X, v_pntTo.Y + pntInGrp.Y)
                ' Each figure keeps its offset from v_pntFrom and gets it back relative to
                ' v_pntTo, e.g. moving the group from (10,10) to (50,20) takes a figure at (15,30)
                ' to offset (5,20) and then to (55,40).
                recPosRec.MoveTo(pntMove)
            Next
        End Sub
        ''' <summary>
        ''' データフローとそれに付随する位置情報をモデルより削除
        ''' </summary>
        ''' <param name="v_recFlow">データフロー</param>
        ''' <returns>削除位置情報一覧</returns>
        Public Function SearchDtAndDelPos(ByVal v_recFlow As Models.Mdl.Worker.Dt.CFlow) As CList

            ' Every element is cast to CLine, so this list is expected to hold only lines; each
            ' line linked to v_recFlow is removed from the list, has DeleteOprt called, and is
            ' added to the returned CList.
            SearchDtAndDelPos = New CList()
            Dim iRecIdx As Integer = 0

            Do While iRecIdx < Me.Count
                Dim recLine As CLine = CType(GetElm(iRecIdx), CLine)
                If v_recFlow.Equals(recLine.LinkData) = True Then
                    '位置情報のうちデータフローに一致する場合消去
                    RemoveRecByObj(recLine)
                    recLine.DeleteOprt()
                    SearchDtAndDelPos.Add(recLine, Nothing)
                Else
                    ' The index advances only on a non-match, because a removal moves the next
                    ' line into the current slot.
                    iRecIdx += 1
                End If
            Loop
        End Function
        ''' <summary>
        ''' コピー元の位置情報一覧を参照にし
        ''' コピー作業後も残っている位置情報の親要素が正しいリンク先要素に向くように補正
        ''' </summary>
        ''' <param name="v_acsPosList">コピー元の位置情報一覧</param>
        ''' <param name="v_bReverse">逆コピーかどうか</param>
        Public Sub UpdateParentFromCloneLink(ByVal v_acsPosList As CFigureList, ByVal v_bReverse As Boolean)
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recFigure As CFigure = CType(GetElm(iRecIdx), CFigure)
                If IsNothing(recFigure.ParentPosArea) = False Then
                    ' Only parent areas that are not found in the source list v_acsPosList are
                    ' redirected, through the figure's GetCloneLink with the reverse flag; parents
                    ' that are in the source list are kept.
                    If v_acsPosList.ElmExistsByObj(recFigure.ParentPosArea) = False Then
                        recFigure.ParentPosArea = CType(recFigure.GetCloneLink(recFigure.ParentPosArea, v_bReverse), CRect)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' リストよりリンクデータを設定(クローン用)
        ''' </summary>
        ''' <param name="v_acsList">リンクデータ一覧</param>
        Public Sub SetPosLinkDataFromAcs(ByVal v_acsList As CBaseList)

            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recPosRec As CFigure = CType(GetElm(iRecIdx), CFigure)
                ' A figure with an empty LinkDataKey gets Nothing as link data; otherwise it gets
                ' whatever v_acsList.GetRecByKey returns for that key.
                If recPosRec.LinkDataKey.Length > 0 Then
                    'キーが存在していれば,
                    recPosRec.LinkData = v_acsList.GetRecByKey(recPosRec.LinkDataKey)
                Else
                    recPosRec.LinkData = Nothing
                End If
            Next
        End Sub
        ''' <summary>
        ''' リンク元の子要素を指している場合リンクを消す
        ''' </summary>
        Public Sub CutLinkByItself()

            For iRecIdx As Integer = 0 To Me.Count - 1
                ' Delegates to each figure's own CutLinkByItself in list order.
                CType(Me.GetElm(iRecIdx), CFigure).CutLinkByItself()
            Next
        End Sub
        ''' <summary>
        ''' 上下IDX+1に入れ替え
        ''' </summary>
        ''' <param name="v_recPos1">ターゲット位置</param>
        ''' <remarks>
        ''' <para>
        ''' 表示上のOrderとリストデータのIDXの入れ替えのそれぞれの機能
        ''' となる。
        ''' </para>
        ''' </remarks>
        Public Overridable Sub SwapPos(ByVal v_recPos1 As CFigure, ByVal v_recPos2 As CFigure)
        End Sub
        ''' <summary>
        ''' ZOrderを順番通りに
        ''' </summary>
        ''' <param name="v_bMust">強制的に設定するか否か(ジェネレータ精査際はfalseで呼ぶ)</param>
        ''' <param name="v_iStart">開始番号</param>
        Public Function SetZOrerBySequence(ByVal v_bMust As Boolean, ByVal v_iStart As Integer) As Boolean
            ' Numbers figures in list order from v_iStart, e.g. start 1 over three figures gives
            ' 1, 2, 3; with v_bMust False the method returns False at the first figure whose
            ' ZOrder is already above 0, and figures before it keep their new numbers.
            Dim iSetZOrder As Integer = v_iStart
            For iRecIdx As Integer = 0 To Me.Count - 1
                Dim recPosRec As CFigure = CType(GetElm(iRecIdx), CFigure)
                If v_bMust = False AndAlso recPosRec.ZOrder > 0 Then
                    Return False
                End If
                recPosRec.ZOrder = iSetZOrder
                iSetZOrder += 1
            Next
            ' True means every figure in the list received a new number.
            Return True
        End Function

#Region "内部クラス"
        ''' <summary>
        ''' リンクデータノード名昇順ソートのためのクラス
        ''' </summary>
        Private Class CompareNm
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                                                  Implements IComparer.Compare
                Dim recDataX As CFigure = CType(x, CFigure)
                Dim recDataY As CFigure = CType(y, CFigure)
                ' Figures without link data sort before linked ones and tie with each other;
                ' linked figures are ordered by link data Nm using String.Compare, which is
                ' culture-sensitive.
                If IsNothing(recDataX.LinkData) = True Then
                    If IsNothing(recDataY.LinkData) = True Then
                        Return 0
                    Else
                        Return -1
                    End If
                End If
                If IsNothing(recDataY.LinkData) = True Then
                    Return 1
                End If
                Return String.Compare(recDataX.LinkData.Nm, recDataY.LinkData.Nm)
            End Function
        End Class
        ''' <summary>
        ''' リンクデータZOrder昇順のためのクラス
        ''' </summary>
        Private Class CompareZOrder
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                                                  Implements IComparer.Compare
                Dim recDataX As CFigure = CType(x, CFigure)
                Dim recDataY As CFigure = CType(y, CFigure)
                ' Plain ascending ZOrder comparison; figures with equal ZOrder, such as several
                ' left at -1 by ClearZOrder, compare equal, and Array.Sort does not keep their
                ' original relative order.
                If recDataX.ZOrder > recDataY.ZOrder Then
                    Return 1
                ElseIf recDataX.ZOrder < recDataY.ZOrder Then
                    Return -1
                Else
                    Return 0
                End If
            End Function
        End Class
#End Region

#End Region

#End Region

    End Class

End Namespace
