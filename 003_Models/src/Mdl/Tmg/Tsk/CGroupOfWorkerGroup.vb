' Keeps the layout of one diagram: a list of rectangles, one per worker group, and a list of lines
' for the connections between them. Both lists are written to and read back from XML as child
' nodes, compared, copied and turned into display items. AddTask adds boxes in a single row, and
' AddTaskDt attaches each new line to the out-list of its source box and the in-list of its target
' box. RemoveTask uses those lists to unhook every connected line from the box at its other end
' before the box itself is removed. Nested classes supply the record factory and the display text
' for boxes and lines. The view-item creator at the end builds the boxes and the dotted arrows.
Option Explicit On 
Option Strict On

Imports Models.Mdl.Pos
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Dt
Imports BoxView
Imports Util
Imports Util.CLogMgr
Imports Util.CXml
Imports Util.CDic
Namespace Mdl.Tmg.Tsk

    ''' <summary>
    ''' タスク定義書
    ''' </summary>
    Public Class CGroupOfWorkerGroup
        Inherits CNode

        ''' <summary>
        ''' Tags the trace entry and exit records written by serialisation, copy and the
        ''' diagram-building methods.
        ''' </summary>
        Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Ex.Task.Dfd.Rec")

        ''' <summary>
        ''' タスクの空間情報入れ物
        ''' </summary>
        Private m_acsTaskPosList As CTaskDfdAreaAcs = New CTaskDfdAreaAcs()

        ''' <summary>
        ''' タスク繋がりの空間情報入れ物
        ''' </summary>
        Private m_acsTaskDtPosList As CLineList = New CLineList()

        ''' <summary>
        ''' 関連する作業者グループが削除されたか？
        ''' </summary>
        ''' <remarks></remarks>
        Private m_bTaskRemoved As Boolean = False

        ''' <summary>
        ''' 表示名称
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared ms_ItemViewMgr As CTaskDfdViewItem

        ''////////////////////////////////////////////////////////////////////////
        ''/ Implementation(CMdlElm)
        ''////////////////////////////////////////////////////////////////////////

        ''' <summary>
        '''  表示名称アクセス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemCreator() As CComBoxviewMakeItem
            Get
                ' The item creator is Shared, so it is built on the first access by any instance.
                ' From then on, every instance passes the same creator to MakeViewItem.
                If ((IsNothing(ms_ItemViewMgr))) Then
                    ms_ItemViewMgr = New CTaskDfdViewItem()
                End If
                Return (ms_ItemViewMgr)
            End Get
        End Property

        ''' <summary>
        ''' タスク空間情報アクセス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TaskPosList() As CTaskDfdAreaAcs
            Get
                ' Returns the live list rather than a copy, so AddTask's and AddTaskDt's AddRec
                ' calls through these properties change this instance.
                Return m_acsTaskPosList
            End Get
        End Property
        ''' <summary>
        ''' タスク繋がり空間情報アクセス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TaskDtPosList() As CLineList
            Get
                Return m_acsTaskDtPosList
            End Get
        End Property

        ''' <summary>
        ''' タイトルは無効
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TitleIsInvalid() As Boolean
            Get
                ' Returns True for every instance, whatever its data.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' ノードに値をセット
        ''' </summary>
        ''' <param name="v_ndGroup"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
            m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
            ' The base writes its own fields first, then the two lists are appended as children
            ' named TASK_LIST and DT_LIST. GetInfoByNode looks children up by these same names, so
            ' both sides must change together.
            MyBase.SetInfoToNode(v_ndGroup)

            Dim ndList As NodeTree = Nothing

            ''' タスク空間情報
            ndList = m_acsTaskPosList.MakeXmlNode("TASK_LIST")
            v_ndGroup.AddChild(ndList)

            ''' タスク繋がりの空間情報
            ndList = m_acsTaskDtPosList.MakeXmlNode("DT_LIST")
            v_ndGroup.AddChild(ndList)
            m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' ノード情報をセット
        ''' </summary>
        ''' <param name="v_ndGroup"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            Dim ndNowLst As NodeTree

            With (v_ndGroup)

                ''----- タスク空間情報
                ndNowLst = CType(.GetChild("TASK_LIST"), NodeTree)
                ' The rectangles are loaded before the lines, matching the order in which
                ' SetInfoToNode wrote them.
                m_acsTaskPosList.GetInfoByNode(ndNowLst)

                ndNowLst = CType(.GetChild("DT_LIST"), NodeTree)
                m_acsTaskDtPosList.GetInfoByNode(ndNowLst)

            End With
            ' Runs after both lists are loaded, so the default memo position check covers every
            ' line just read.
            m_acsTaskDtPosList.SetDefMemoPosIfNotExist()
        End Sub

        ''' <summary>
        ''' 関連データのメモリ上のリンクを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetMdlLink()
            m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
            m_acsTaskPosList.SetPosDataLink(m_acsTaskDtPosList)
            Throw New Exception("未対応")
        End Sub

        ''' <summary>
        ''' 業務フローからタスク定義書を作成する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub MakeTaskDfd()
            m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

            '' タスク
            Throw New Exception("未対応")

        End Sub

        ''' <summary>
        ''' タスクを追加
        ''' </summary>
        ''' <param name="v_recTask"></param>
        ''' <remarks></remarks>
        Public Function AddTask(ByVal v_recTask As CWorkerGroup) As CRect

            ''' 新規作成
            Dim recTaskPos As CRect = CType(m_acsTaskPosList.GetNewRec(), CRect)

            ''' リストに追加
            TaskPosList.AddRec(recTaskPos)

            ''' 位置情報設定
            Dim idx As Integer = m_acsTaskPosList.GetIdx(recTaskPos)

            ' The index is read after AddRec, so the new box's own slot fixes its place.
            With recTaskPos
                ' Each box is 100x100 at y=50, with x stepping by 130, which leaves a 30-pixel
                ' gap. For example, idx 0 gives x=20 and idx 2 gives x=280.
                .Area = New Rectangle(20 + (130 * idx), 50, 100, 100)
                ' RemoveTask finds this box again through LinkData, and
                ' CTaskDfdArea.ReflectToDispObj casts it back to CWorkerGroup.
                .LinkData = v_recTask
            End With

            Return recTaskPos
        End Function

        ''' <summary>
        ''' タスク繋がりを追加
        ''' </summary>
        ''' <param name="v_recTaskDt">タスク繋がり</param>
        ''' <remarks></remarks>
        Public Function AddTaskDt(ByVal v_recTaskDt As CWorkerGroupDt, ByVal v_recPosFr As CRect, ByVal v_recPosTo As CRect) As CLine

            ' Line ends sit 20 pixels below the top of their box.
            Const CNS_PIT_POS As Integer = 20

            ' Line ends are inset 15 pixels from the box edge. An end with no box uses x=15 on the
            ' left or x=750 on the right.
            Const CNS_START_X As Integer = 15
            Const CNS_END_X As Integer = 750

            ''' 新規作成
            Dim recTaskDtPos As CLine = CType(m_acsTaskDtPosList.GetNewRec(), CLine)

            With recTaskDtPos

                ''' 繋がりの業務フローを設定
                .LinkData = v_recTaskDt

                ''' 繋がりリストに設定
                TaskDtPosList.AddRec(recTaskDtPos)

                If (Not IsNothing(v_recPosFr)) Then
                    Dim recWkArea As Rectangle = v_recPosFr.Area
                    ' The start point is 15 pixels inside the source box's right edge. A box at
                    ' (20,50,100,100) gives (105,70).
                    .PointFrom = New Point((recWkArea.X + recWkArea.Width) - CNS_START_X, recWkArea.Y + CNS_PIT_POS)

                    ''' 片方NOTHINGなら、同じ垂直位置にエリアの幅を設定
                    If (IsNothing(v_recPosTo)) Then
                        ' With no target, the line runs level to x=750. For the box above, that is
                        ' (750,70).
                        .PointTo = New Point(CNS_END_X, recWkArea.Y + CNS_PIT_POS)
                    End If
                    ' Registering the line in the source box's out-list is what lets RemoveTask
                    ' find and unhook it later.
                    v_recPosFr.PosDirOutList.AddRec(recTaskDtPos)
                    .PosAreaFrom = v_recPosFr
                End If

                If (Not IsNothing(v_recPosTo)) Then
                    Dim recWkArea As Rectangle = v_recPosTo.Area
                    ' The end point is 15 pixels inside the target box's left edge. A box at
                    ' (150,50) gives (165,70).
                    .PointTo = New Point(recWkArea.X + CNS_START_X, recWkArea.Y + CNS_PIT_POS)

                    If (IsNothing(v_recPosFr)) Then
                        ' With no source, the line starts at x=15, level with the target. If both
                        ' boxes are Nothing, neither point is set here.
                        .PointFrom = New Point(CNS_START_X, recWkArea.Y + CNS_PIT_POS)
                    End If
                    v_recPosTo.PosDirInList.AddRec(recTaskDtPos)
                    .PosAreaTo = v_recPosTo

                End If

                ' The memo is enabled and given its default placement only after both end points
                ' are known.
                .HasMemoAnyPos() = True
                .SetDefMemoPos()
            End With

            Return recTaskDtPos
        End Function

        ''' <summary>
        ''' タスクを廃止する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RemoveTask(ByVal v_recTask As CWorkerGroup)

            Dim posList As CTaskDfdAreaAcs = m_acsTaskPosList
            ' Precondition: v_recTask must have a box in this list. Otherwise recTaskPos is
            ' Nothing and reading PosDirInList fails.
            Dim recTaskPos As CRect = CType(posList.GetRecByLinkData(v_recTask), CRect)

            ''' 繋がりの処理
            Dim aryDirLinesToMe As CLineList

            ''' タスク繋がり削除
            aryDirLinesToMe = recTaskPos.PosDirInList

            ''' 関連するタスク繋がりを削除する
            Dim recLine As CLine
            Dim cntLoop As Integer
            ' Handles lines coming into this box. Each line is taken off its source box's
            ' out-list, its link record is removed from its parent node, and the line is removed
            ' from the line list.
            For cntLoop = 0 To aryDirLinesToMe.Count - 1

                recLine = CType(aryDirLinesToMe.GetElm(cntLoop), CLine)

                '' 繋がりを持つエレメントがNOTHINGでないならば、リストから削除する
                If (Not IsNothing(recLine.PosAreaFrom)) Then
                    Dim linksTo As CLineList = recLine.PosAreaFrom.PosDirOutList
                    ' Tries the ElmExists/RemoveRec pair first and falls back to the ByObj pair,
                    ' so each line is removed from the other box's list at most once.
                    If (linksTo.ElmExists(recLine)) Then
                        linksTo.RemoveRec(recLine)
                    ElseIf (linksTo.ElmExistsByObj(recLine)) Then
                        linksTo.RemoveRecByObj(recLine)
                    End If
                End If

                '' 繋がりに対応するtaskdelを削除
                Dim recTaskDt As CWorkerGroupDt = CType(recLine.LinkData, CWorkerGroupDt)
                ' LinkData must be a CWorkerGroupDt that has a ParentNode. Removing it from the
                ' parent's children drops the connection from the model data, not only from the
                ' diagram.
                recTaskDt.ParentNode.ChildNodes.RemoveRecByObj(recTaskDt)

                '' 業務繋がり空間削除(表示オブジェクトの削除も行う）
                TaskDtPosList.RemoveRec(recLine)

            Next

            ''' 繋がり元にあるデータの処理
            Dim linksFromMe As CLineList = recTaskPos.PosDirOutList

            ''' 関連する業務繋がりを削除する
            For cntLoop = 0 To linksFromMe.Count - 1

                ' Handles lines leaving this box. They mirror the incoming case, but each line is
                ' taken off its target box's in-list.
                recLine = CType(linksFromMe.GetElm(cntLoop), CLine)

                ''' 繋がり先のタスク空間より繋がり情報削除
                If (Not IsNothing(recLine.PosAreaTo)) Then
                    Dim linksTo As CLineList = recLine.PosAreaTo.PosDirInList
                    If (linksTo.ElmExists(recLine)) Then
                        linksTo.RemoveRec(recLine)
                    ElseIf (linksTo.ElmExistsByObj(recLine)) Then
                        linksTo.RemoveRecByObj(recLine)
                    End If
                End If

                ''' 繋がりに対応するtaskdeLを削除
                Dim recTaskDt As CWorkerGroupDt = CType(recLine.LinkData, CWorkerGroupDt)
                recTaskDt.ParentNode.ChildNodes.RemoveRecByObj(recTaskDt)

                '' タスク繋がり空間削除(表示オブジェクトの削除も行う）
                TaskDtPosList.RemoveRec(recLine)

            Next

            ''' 最後にタスク自身を削除
            m_acsTaskPosList.RemoveByLinkData(v_recTask)

            ''' 関連するタスクが変更されたのを、自分に通知
            m_bTaskRemoved = True

        End Sub

        ''' <summary>
        ''' 変更判定
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean

            ''' 親クラスで異常ならば、異常を返す
            If (MyBase.HasDiff(v_mdlData)) Then
                ' A difference found by the base class decides the result before the position
                ' lists are looked at.
                Return True
            End If

            ' v_mdlData must be a CGroupOfWorkerGroup, or CType throws InvalidCastException.
            Dim target As CGroupOfWorkerGroup = CType(v_mdlData, CGroupOfWorkerGroup)

            ''------------ 空間情報
            If (m_acsTaskPosList.ChkDiff(target.m_acsTaskPosList)) Then
                ' The rectangles are compared before the lines, and the first difference found
                ' returns True.
                Return True
            End If

            ''------------ タスク繋がり空間情報
            If (m_acsTaskDtPosList.ChkDiff(target.m_acsTaskDtPosList)) Then
                Return True
            End If
            target = Nothing

            Return False
        End Function

        ''' <summary>
        ''' わざわざ自分のリスト使って比較するなんて信じられない
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ChkDiff2(ByVal v_mdlData As CBaseElm) As Boolean

            ' Compares only the linked records, pairwise by index with Equals, after checking
            ' counts; positions are ignored. The same groups in a different order therefore count
            ' as a difference.
            Dim target As CGroupOfWorkerGroup = CType(v_mdlData, CGroupOfWorkerGroup)

            ''------------ 空間情報
            Dim posList As CTaskDfdAreaAcs = target.m_acsTaskPosList

            ''' 数が違う
            If (posList.Count <> m_acsTaskPosList.Count) Then
                ' A different number of boxes is a difference, without comparing any contents.
                Return True
            End If

            ''' 要素が持つデータが違う
            Dim idx As Integer
            For idx = 0 To (posList.Count - 1)
                ' Each box's linked CWorkerGroup is compared with the one at the same index in the
                ' other instance.
                If (Not CType(m_acsTaskPosList.GetLinkRec(idx), CWorkerGroup).Equals(CType(posList.GetLinkRec(idx), CWorkerGroup))) Then
                    Return True
                End If
            Next

            ''------------ 作業者グループ繋がり空間情報
            Dim lineList As CLineList = target.m_acsTaskDtPosList

            ''' 数が違う
            If (lineList.Count <> m_acsTaskDtPosList.Count) Then
                ' A different number of lines is likewise a difference on its own.
                Return True
            End If

            ''' 要素が持つデータが違う
            For idx = 0 To (lineList.Count - 1)
                ' Each line's linked CWorkerGroupDt is compared with the one at the same index.
                If (Not CType(m_acsTaskDtPosList.GetLinkRec(idx), CWorkerGroupDt).Equals(CType(lineList.GetLinkRec(idx), CWorkerGroupDt))) Then
                    Return True
                End If
            Next
            lineList = Nothing

            Return False
        End Function

        ''' <summary>
        ''' データの内容をコピー
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
            ' The base fields are copied first. Both lists are then copied in the direction given
            ' by the inherited ReverseCopyFlg, and links are rebuilt on the source's task list
            ' from its line list.
            MyBase.Copy(v_mdlData)

            ''-------------- 長いので変数に取り込む
            Dim target As CGroupOfWorkerGroup = CType(v_mdlData, CGroupOfWorkerGroup)

            ''------------- 空間情報

            ''' タスク
            m_acsTaskPosList.Copy(target.m_acsTaskPosList, ReverseCopyFlg)

            ''' タスク繋がり
            m_acsTaskDtPosList.Copy(target.m_acsTaskDtPosList, ReverseCopyFlg)

            ''' コピーしたタスクに繋がり情報をセット
            target.m_acsTaskPosList.SetCloneDataLink(target.m_acsTaskDtPosList, ReverseCopyFlg)

            target = Nothing
            m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' リンクデータの更新
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
            ' タスク
            m_acsTaskPosList.SetCloneDataLink(v_bReverse)

        End Sub

        ''' <summary>
        ''' デバッグデータ取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function DbgGetDumpData() As String
            ' The dump has a "(TaskDfd)" header. Under "(Task)", each box shows its worker group's
            ' dump followed by the box's dump, indented two tabs. Under "(TaskDt)", each line
            ' shows its link record's dump, and the line list's own dump follows with one tab.
            Dim stbTmp As String = ""
            stbTmp = stbTmp & "(TaskDfd)" & vbCrLf
            Dim cntLoop As Integer

            ' タスク
            Dim listTaskPos As CTaskDfdAreaAcs = TaskPosList
            stbTmp = stbTmp & vbTab & "(Task) = " & vbCrLf
            Dim recArea As CRect
            Dim recTaskInfo As CWorkerGroup
            Dim wkDmpInfo As String
            For cntLoop = 0 To listTaskPos.Count - 1
                recArea = CType(listTaskPos.GetElm(cntLoop), CRect)
                ' Every box's LinkData must be a CWorkerGroup for this cast and the dump call to
                ' succeed.
                recTaskInfo = CType(recArea.LinkData, CWorkerGroup)
                wkDmpInfo = recTaskInfo.DbgGetDumpData()
                wkDmpInfo = wkDmpInfo & recArea.DbgGetDumpData()

                wkDmpInfo = CSrchRep.AddIndent(wkDmpInfo, vbTab & vbTab)
                stbTmp = stbTmp & wkDmpInfo & vbCrLf
            Next
            stbTmp = stbTmp & vbCrLf

            ' タスク繋がり
            Dim listTaskDtPos As CLineList = TaskDtPosList
            stbTmp = stbTmp & vbTab & "(TaskDt) = " & vbCrLf

            For cntLoop = 0 To listTaskDtPos.Count - 1
                wkDmpInfo = listTaskDtPos.GetLinkRec(cntLoop).DbgGetDumpData()
                wkDmpInfo = CSrchRep.AddIndent(wkDmpInfo, vbTab & vbTab)
                stbTmp = stbTmp & wkDmpInfo & vbCrLf

            Next

            ''' スペース情報も出力
            stbTmp = stbTmp & CSrchRep.AddIndent(TaskDtPosList.DbgGetDumpData(), vbTab)
            stbTmp = stbTmp & vbCrLf

            Return stbTmp
        End Function

        ''' <summary>
        ''' 編集フォームを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Function CreateEditForm() As FBaseEdit
            ' No edit form exists for this element, so callers receive Nothing.
            Return Nothing
        End Function

        ''////////////////////////////////////////////////////////////////////////
        ''/ Implementation(CMdlDispNode)
        ''////////////////////////////////////////////////////////////////////////

        ''' <summary>
        ''' 表示オブジェクト再作成
        ''' </summary>
        ''' <param name="v_oItemMgr"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As CElmMgr)

            '' 空間情報を使いメモリを作る
            TaskPosList.MakeViewItem(v_oItemMgr, ItemCreator)
            ' Boxes and lines use the same shared creator. The boxes are built first.
            TaskDtPosList.MakeViewItem(v_oItemMgr, ItemCreator)

        End Sub

        ''' <summary>
        ''' データが更新された場合、表示用エリアを更新する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub pCleanUpPosList()
            ''' 関連するタスクが変更になった場合
            ''' 　変更されたタスク（P_C_LIST.EVENT_CHANGE_RELATED_TASK])のイベント
            ''' 　タスク定義書の更新
            Throw New Exception("未対応")
        End Sub

#Region "コピー"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Friend Shared Function GetNewRec() As CBaseElm
            ' The only way to get an instance, since the constructor is Private. pCreateClone also
            ' uses it, so a clone starts with empty lists.
            Return New CGroupOfWorkerGroup()
        End Function

        ''' <summary>
        ''' キー更新
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overrides Sub ResetChildKey()
            ' The element's own keys are reset first, then the keys in both position lists.
            MyBase.ResetChildKey()
            m_acsTaskPosList.ResetKey()
            m_acsTaskDtPosList.ResetKey()
        End Sub

        ''' <summary>
        ''' クローン作成
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New()
            ' The display description comes from the word resource.
            m_sMdlDscn = CWordRes.Inst.ELM_NM_TASK_DFD()
        End Sub
#End Region

#Region "各種アクセスクラス"
        ''' <summary>
        ''' タスクエリアアクセスクラス
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CTaskDfdAreaAcs
            Inherits CRectList

            ''/////////////////////////////////////////////////////////////////////
            '' コピー関連
            ''/////////////////////////////////////////////////////////////////////

            ''' <summary>
            ''' レコードを生成
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Protected Overrides Function pGetNewRec() As CBaseElm
                ' Each new record gets this list as its ParentList and the list's own ParentRec as
                ' its ParentRec, so every box knows its owning list and element.
                Dim pos As CTaskDfdArea
                pos = CType(CTaskDfdArea.GetNewRec(), CTaskDfdArea)

                ''' 親のノードと列情報をセット
                pos.ParentList = Me
                pos.ParentRec = ParentRec
                Return (pos)
            End Function

        End Class

        ''' <summary>
        ''' タスクエリア
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CTaskDfdArea
            Inherits CRect

            ''/////////////////////////////////////////////////////////////////////
            '' Implementation(表示制御用)
            ''/////////////////////////////////////////////////////////////////////
            ''' <summary>
            ''' 表示データに変換
            ''' </summary>
            ''' <remarks></remarks>
            Public Overrides Sub ReflectToDispObj()
                ' The base reflection runs first. Then the box gets a fixed background, the group
                ' title, a label from MakeViewDscn, and one indented line per worker.
                MyBase.ReflectToDispObj()

                Dim recBox As CElmBox = Me.DispItemAsBox
                ' LinkData must be a CWorkerGroup.
                Dim recTask As CWorkerGroup = CType(Me.LinkData, CWorkerGroup)

                With recBox
                    .BgColor = Color.LightGoldenrodYellow
                    .Txt = recTask.Title
                    .LabelTxt = recTask.MakeViewDscn()

                    Dim aryPrcList As CRectList = recTask.PrcList
                    ' Starts with one line break and adds another before each worker. Title "A"
                    ' with workers "x" and "y" therefore ends as "A", a blank line, then "x" and
                    ' "y" each indented by eight spaces. With no workers, only a single break is
                    ' added.
                    Dim wstr As String = vbCrLf

                    '' ループして説明、タイトルをくっつける
                    Dim recPrc As CWorker

                    Dim cntLoop As Integer

                    For cntLoop = 0 To aryPrcList.Count - 1
                        recPrc = CType(aryPrcList.GetLinkRec(cntLoop), CWorker)

                        wstr = wstr & vbCrLf
                        wstr = wstr & "        "
                        wstr = wstr & recPrc.Title

                    Next

                    aryPrcList = Nothing

                    .Txt &= wstr

                End With

            End Sub

            ''/////////////////////////////////////////////////////////////////////
            '' コピー関連
            ''/////////////////////////////////////////////////////////////////////

            ''' <summary>
            ''' クローン作成
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Protected Overrides Function pCreateClone() As CBaseElm
                Return (GetNewRec())
            End Function

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <remarks></remarks>
            Friend Shared Function GetNewRec() As CBaseElm
                Return (New CTaskDfdArea())
            End Function

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub New()

            End Sub

        End Class

        ''' <summary>
        ''' タスクエリア繋がり
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CTaskDfdDir
            Inherits CLine

            ''/////////////////////////////////////////////////////////////////////
            '' Implementation(表示制御用)
            ''/////////////////////////////////////////////////////////////////////

            ''' <summary>
            ''' 表示データに変換
            ''' </summary>
            ''' <remarks></remarks>
            Public Overrides Sub ReflectToDispObj()
                ' Builds the memo text by joining each GroupDt's Dt title with line breaks. For
                ' titles "a" and "b", the text is "a" CRLF "b", with no separator before the first
                ' title.
                MyBase.ReflectToDispObj()

                Dim wstrTkDt As String = ""
                ' LinkData must be a CWorkerGroupDt.
                Dim recTaskDt As CWorkerGroupDt = CType(LinkData, CWorkerGroupDt)
                Dim aryInfo As CWorkerGroupDt.GroupDtList = recTaskDt.TaskDtInfoList

                Dim cntLoop As Integer
                Dim recTaskDtInfo As CWorkerGroupDt.GroupDt

                For cntLoop = 0 To aryInfo.Count - 1
                    recTaskDtInfo = CType(aryInfo.GetElm(cntLoop), CWorkerGroupDt.GroupDt)

                    ' A separator is added only once text exists, so there is no leading break.
                    If (wstrTkDt.Length > 0) Then
                        wstrTkDt = wstrTkDt & vbCrLf
                    End If

                    wstrTkDt = wstrTkDt & recTaskDtInfo.Dt.Title

                Next
                aryInfo = Nothing

                Dim RelMemo As CComBoxviewItemRelMemo = GetRelMemo()

                ' The memo text and tooltip are set only when the line has a related memo.
                ' Otherwise the joined text is discarded.
                If (Not IsNothing(RelMemo)) Then
                    RelMemo.Txt = wstrTkDt

                    ' DispItemAsLine must be a CElmLine for the tooltip to be set.
                    CType(DispItemAsLine, CElmLine).ToolTipText = recTaskDt.MakeFormatedDscn()
                End If

            End Sub

            ''/////////////////////////////////////////////////////////////////////
            '' コピー関連
            ''/////////////////////////////////////////////////////////////////////

            ''' <summary>
            ''' クローン作成
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Protected Overrides Function pCreateClone() As CBaseElm
                Return (GetNewRec())
            End Function

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <remarks></remarks>
            Friend Shared Function GetNewRec() As CBaseElm
                Return (New CTaskDfdDir())
            End Function

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub New()

            End Sub

        End Class

#End Region

#Region "モデル更新通知"
        ''////////////////////////////////////////////////////
        ''// イベント定義
        ''////////////////////////////////////////////////////
        ''' <summary>更新された場合</summary>
        Public Delegate Sub TaskDfdChangedEventHandler()
        Public Event TaskDfdChanged As TaskDfdChangedEventHandler
#End Region
    End Class

    ''' <summary>
    ''' タスク定義書
    '''
    ''' 表示名称、座標情報を持つ
    ''' </summary>
    Public Class CTaskDfdViewItem
        Inherits CComBoxviewMakeItem

        Public Sub New()
        End Sub

        ''' <summary>
        ''' 四角の表示エリアを作成する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
            ' Every box built by this creator is a CItemTask.
            Return (New CItemTask())
        End Function

        ''' <summary>
        ''' 矢印の表示エリアを作成する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
            ' Every arrow built by this creator is a CItemTaskDt.
            Return (New CItemTaskDt())
        End Function

        ''' <summary>
        ''' タスクボックス
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CItemTask
            Inherits CComBoxviewItemBox

        End Class

        ''' <summary>
        ''' タスク繋がり
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CItemTaskDt
            Inherits CComBoxviewItemArrow

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub New()
                ' Connection arrows are drawn dotted, which sets them apart from the creator's
                ' other items.
                LineStyle = CElmLine.ELineStyle.Dotted

            End Sub

        End Class

    End Class

End Namespace
