' Models a state-transition chart that belongs to a behavior. CLogicState owns the drawn states
' (CElmState), the transitions between them (CElmTrans) and free memos. MakeStdElm regroups these
' into state groups (CStateGrp): MyStdElm holds the top level, and one group exists per state that
' contains child states. Each group becomes a state variable, a set of constants and a switch in
' the generated code. When a state or transition is added, its process or condition expression is
' registered with the parent behavior info, and it is unregistered on delete. Saved data is read
' by GetInfoByNode, and SetMdlLink then rebuilds the parent and position links that loading leaves
' unset.
Option Strict Off

Imports Util
Imports BoxView
Imports Models.Mdl
Imports Models.Mdl.Pos
Imports Models.Mdl.Def
Imports Models.Mdl.Behavior
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Op
Imports Models.Mdl.Worker.Ctrl
Imports Models.Mdl.Worker.Act
Imports Models.Mdl.Worker.Val
Imports Models.Mdl.Worker.Sb
Imports Models.Mdl.Worker.Dt
Imports Models.CodeGen
Imports Models.CodeGen.CCom.MakeBlock
Imports CodeStruct.SimpleCode

Namespace Logics.Exp
    '---------------------------------------------------------------------------
    'ファイル名: CLogicStateModel.vb
    '
    '機能: バーチャルモデルのメッセージやオペレーションに記述されている状態遷移モデル情報
    '概要:
    '
    '注意:
    '参照:
    '---------------------------------------------------------------------------
    Public Class CLogicState
        Inherits CActionBase

        'Log出力
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Std.Acs.Std")

        '副状態遷移図についての情報
        Private m_acsStatePosList As New CElmStateList '状態一覧を保持する配列

        ''' <summary>
        ''' Transitions of the chart; each CElmTrans points at its source and target states through
        ''' PosAreaFrom and PosAreaTo, which must be states held in StatePosList for grouping and
        ''' code generation to work.
        ''' </summary>
        Private m_acsTransPosList As New CElmTransList '遷移一覧を保持する配列

        ''' <summary>
        ''' Free memo boxes drawn on the chart; they are saved, copied, compared and drawn, but no
        ''' code is generated from them and they are not registered with the behavior.
        ''' </summary>
        Private m_acsMemoList As New CSubChrtMemoAcs

        '自身を定義上の単位とする標準要素
        Private m_recMyStdElm As CStateGrp = CType(CStateGrp.GetNewRec(), CStateGrp)

        '参照している標準要素の集合
        Private m_acsStdElmList As New CStateGrpList

        '画面表示関係
        Private Shared ms_ItemViewMgr As CLogicStdViewItem

        ''' <summary>
        ''' The view-item factory is Shared, so it is created lazily on first use and reused by
        ''' every state chart instance afterwards.
        ''' </summary>
        Public ReadOnly Property ItemCreator() As CLogicStdViewItem
            Get
                If IsNothing(ms_ItemViewMgr) Then
                    ms_ItemViewMgr = New CLogicStdViewItem
                End If
                Return ms_ItemViewMgr
            End Get
        End Property

        '自身を定義上の単位とする標準要素
        Public ReadOnly Property MyStdElm() As CStateGrp
            Get
                Return m_recMyStdElm
            End Get
        End Property

        '状態遷移図を使用する際の,状態一覧を格納するRectList
        Public ReadOnly Property StatePosList() As CElmStateList
            Get
                Return m_acsStatePosList
            End Get
        End Property

        '状態遷移図を使用する際の,遷移一覧を格納するLineList
        Public ReadOnly Property TransPosList() As CElmTransList
            Get
                Return m_acsTransPosList
            End Get
        End Property

        '状態遷移図の定義を構成する標準要素を格納するリスト
        Public ReadOnly Property StdElmList() As CStateGrpList
            Get
                ' Holds only the nested groups, one per state that has child states; the top-level
                ' group is kept separately in MyStdElm, so every lookup below checks MyStdElm
                ' first and then this list.
                Return m_acsStdElmList
            End Get
        End Property

        'メモリスト
        Public ReadOnly Property MemoList() As CSubChrtMemoAcs
            Get
                Return m_acsMemoList
            End Get
        End Property

        '条件部の各制約の処理を区切るデリミタ
        Public Const COND_PRC_DELIMITER As String = "/"

        '画面表示のための抽象を作成する
        Public Overrides Property IconImage() As Icon
            Get
                Return My.Resources.ResMdlIcon.behavior
            End Get
            Set(ByVal Value As Icon)
            End Set
        End Property

        Public Overrides ReadOnly Property IconImageKey() As String
            Get
                ' Option Strict is off, so the integer key is implicitly converted to its string
                ' form here.
                Return 4
            End Get
        End Property

        Public Overrides ReadOnly Property IsImgItem() As Boolean
            Get
                Return True
            End Get
        End Property

        '操作名称
        Public Overrides ReadOnly Property ExpSymbol() As String
            Get
                Return "State"
            End Get
        End Property

        ''' <summary>
        ''' Builds the starter diagram: a start marker, one normal state and one transition joining
        ''' them. The marker spans x 10..40 and y 20..50, so the line start (35,45) lies inside it.
        ''' The end (101,101) lies just inside the normal state's top-left corner at (100,100).
        ''' </summary>
        Public Overrides Sub SetDefaultInfo()
            MyBase.SetDefaultInfo()
            ' The group's ParentRec must be this chart, because CStateGrp.Nm and MakeStateVarNm
            ' cast ParentRec to CLogicState to read the chart and behavior names.
            Me.MyStdElm.ParentRec = Me

            Dim recStatePos1 As CElmState = StatePosList.GetNewRecAndInit
            recStatePos1.Area = New Rectangle(10, 20, 30, 30)
            ' A start marker's name is not used in generated names, because pMakeParentMargeNmSub
            ' substitutes a fixed suffix for ORIGIN and RESTART kinds.
            recStatePos1.Nm = ""
            recStatePos1.StateKind = CLogicState.CElmState.EStateKind.ORIGIN
            Dim recStatePos2 As CElmState = StatePosList.GetNewRecAndInit
            recStatePos2.Area = New Rectangle(100, 100, 70, 50)
            recStatePos2.StateKind = CLogicState.CElmState.EStateKind.NORMAL

            ' AddState and AddTrans dereference ParentBehaviorInfo to register the expressions, so
            ' the behavior info must already be set when SetDefaultInfo runs.
            AddState(recStatePos1)
            AddState(recStatePos2)

            '遷移の追加
            Dim recTransPos As CElmTrans = TransPosList.GetNewRecAndInit
            Dim aptPoint(1) As Point
            aptPoint(0).X = 35
            aptPoint(0).Y = 45
            aptPoint(1).X = 101
            aptPoint(1).Y = 101

            ' With HasMemoAnyPos set, the condition memo keeps the explicit 20x20 box at (55,50).
            ' When the flag is false after loading, GetInfoByNode places the memo at a default
            ' position instead.
            recTransPos.HasMemoAnyPos = True
            recTransPos.MemoPos = New Rectangle(55, 50, 20, 20)
            recTransPos.UpdatePos(aptPoint)

            AddTrans(recTransPos)

            ' Links are kept in both directions: the states' out and in lists and the line's
            ' endpoints. ChkForGen, MakeCode and pMakeTransOprt read both sides, so both must be
            ' set together.
            recStatePos1.PosDirOutList.AddRec(recTransPos)
            recTransPos.PosAreaFrom = recStatePos1
            recStatePos2.PosDirInList.AddRec(recTransPos)
            recTransPos.PosAreaTo = recStatePos2

        End Sub

        ''' <summary>
        ''' Pushes the chart's behavior info down to each state's entry process and each
        ''' transition's condition/process. This lets those expressions resolve the behavior's local
        ''' variables.
        ''' </summary>
        Public Overrides Sub SetParentBehaviorInfoToChild()
            MyBase.SetParentBehaviorInfoToChild()
            For Each recState As CElmState In Me.StatePosList
                recState.ProcExp.SetParentBehaviorInfoWithChild(Me.ParentBehaviorInfo)
            Next
            For Each recTrans As CElmTrans In Me.TransPosList
                recTrans.CondProcElm.SetParentBehaviorInfoWithChild(Me.ParentBehaviorInfo)
            Next
        End Sub

        ''' <summary>
        ''' Attaches the state to this chart and registers its entry process as an action of the
        ''' behavior. DelState undoes both steps.
        ''' </summary>
        Public Sub AddState(ByVal v_recStatePos As CElmState)
            v_recStatePos.ParentRec = Me
            v_recStatePos.ParentList = Me.StatePosList
            StatePosList.AddRec(v_recStatePos)

            ParentBehaviorInfo.AddAction(v_recStatePos.ProcExp)
        End Sub

        ''' <summary>
        ''' Memos carry no code, so unlike states and transitions they are not registered with
        ''' ParentBehaviorInfo.
        ''' </summary>
        Public Sub AddMemo(ByVal v_recMemoPos As CSubChrtMemoInf)
            v_recMemoPos.ParentRec = Me
            v_recMemoPos.ParentList = Me.MemoList
            MemoList.AddRec(v_recMemoPos)
        End Sub

        Public Sub AddTrans(ByVal v_recTransPos As CElmTrans)
            v_recTransPos.ParentRec = Me
            v_recTransPos.ParentList = Me.TransPosList
            TransPosList.AddRec(v_recTransPos)
            ParentBehaviorInfo.AddAction(v_recTransPos.CondProcElm)
        End Sub

        ''' <summary>
        ''' Removes only the state and its process action. Transitions linked to the state, and any
        ''' states nested inside it, are not touched here.
        ''' </summary>
        Public Sub DelState(ByVal v_recStatePos As CElmState)
            StatePosList.RemoveRec(v_recStatePos)
            ParentBehaviorInfo.RemoveAction(v_recStatePos.ProcExp)
        End Sub
        Public Sub DelTrans(ByVal v_recTransPos As CElmTrans)
            TransPosList.RemoveRec(v_recTransPos)
            ParentBehaviorInfo.RemoveAction(v_recTransPos.CondProcElm)
        End Sub

        ''' <summary>
        ''' Appends every state's process and nested elements first, then every transition's
        ''' condition/process and its nested elements, in list order.
        ''' </summary>
        Public Overrides Sub GetExpElmList(ByVal v_acsElmList As CBaseList)
            Dim recState As CElmState
            For Each recState In StatePosList
                v_acsElmList.AddRec(recState.ProcExp)
                recState.ProcExp.GetExpElmList(v_acsElmList)
            Next

            For Each recTrans As CElmTrans In TransPosList
                v_acsElmList.AddRec(recTrans.CondProcElm)
                recTrans.CondProcElm.GetExpElmList(v_acsElmList)

            Next
        End Sub

        ''' <summary>
        ''' Turns a state into a marker. It becomes RESTART (end point) when a sibling with the same
        ''' ParentPosArea is already an ORIGIN, and ORIGIN otherwise. Example: adding a second
        ''' marker at the top level next to an existing start marker makes it an end point. The
        ''' StateKind setter then overwrites the description with the fixed marker text.
        ''' </summary>
        Public Sub SetOriginAttr(ByVal v_recState As CElmState)
            With v_recState
                .Nm = ""
                .Dscn = ""

                Dim acsStateList As New CElmStateList
                ' Passing the state's ParentPosArea, which may be Nothing for top-level states,
                ' collects its siblings including the state itself; HasOtherStartState then
                ' excludes the state.
                Me.StatePosList.GetChildList(.ParentPosArea, acsStateList)

                If acsStateList.HasOtherStartState(v_recState) Then
                    .StateKind = CLogicState.CElmState.EStateKind.RESTART
                Else
                    .StateKind = CLogicState.CElmState.EStateKind.ORIGIN
                End If
            End With
        End Sub

        ''' <summary>
        ''' Rebuilds all group membership from the drawing. Example: top-level state A contains B
        ''' and C, and a start marker S points at A. The loop over states gives A an InStdElm
        ''' holding B and C. A transition B-&gt;C goes to A's group because B's parent is A. A, S
        ''' and the transition S-&gt;A land in MyStdElm. Code generation, menus and the origin
        ''' checks in ChkForGen all read these groups, so this must run before them.
        ''' </summary>
        Public Sub MakeStdElm(ByVal v_bIsJavaLike As Boolean)
            Me.MyStdElm.StatePosList.ClearRec()
            Me.MyStdElm.TransPosList.ClearRec()
            Me.StdElmList.ClearRec()
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    Dim recState As CElmState = CType(.GetElm(i), CElmState)
                    ' Group back-references are reset first, so the later IsNothing(ParentStdElm)
                    ' passes see only assignments made in this run.
                    recState.ParentStdElm = Nothing
                    If Not IsNothing(recState.InStdElm) Then
                        With recState.InStdElm
                            ' The previous nested group is emptied and dropped; a fresh group is
                            ' created on demand in the loop below only if the state still has
                            ' children.
                            .StatePosList.ClearRec()
                            .TransPosList.ClearRec()
                        End With
                        recState.InStdElm = Nothing
                    End If
                Next
            End With
            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    CType(.GetElm(i), CElmTrans).ParentStdElm = Nothing
                Next
            End With

            Me.MyStdElm.ParentRec = Me
            With Me.StatePosList
                ' A state's own group is created lazily the first time one of its children is met,
                ' then added to StdElmList with the parent state recorded. If an iteration throws,
                ' the exception is swallowed and that child keeps ParentStdElm Nothing, so the
                ' top-level pass below puts it in MyStdElm.
                For i As Integer = 0 To .Count - 1
                    Try
                        Dim recState As CElmState = CType(.GetElm(i), CElmState)
                        If Not IsNothing(recState.ParentPosArea) Then
                            Dim recParentState As CElmState = CType(recState.ParentPosArea, CElmState)
                            If IsNothing(recParentState.InStdElm) Then
                                recParentState.InStdElm = CType(CStateGrp.GetNewRec(), CStateGrp)
                                Me.StdElmList.AddRec(recParentState.InStdElm)
                                With recParentState.InStdElm
                                    .ParentRec = Me
                                    .ParentState = recParentState
                                End With
                            End If
                            recParentState.InStdElm.AddPos(recState)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End With

            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    Dim recTrans As CElmTrans = CType(.GetElm(i), CElmTrans)
                    ' A transition belongs to the group of its source state's parent. The parent's
                    ' InStdElm exists because the source state is a child of it and was handled in
                    ' the loop above.
                    If Not IsNothing(recTrans.PosAreaFrom) Then
                        Dim recParentState As CElmState = CType(recTrans.PosAreaFrom.ParentPosArea, CElmState)
                        If Not IsNothing(recParentState) Then
                            recParentState.InStdElm.AddPos(recTrans)
                        End If
                    End If
                Next
            End With

            ' States not claimed by a nested group, which are the top-level ones, become members
            ' of MyStdElm; the same rule applies to transitions next.
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    Dim recState As CElmState = CType(.GetElm(i), CElmState)
                    If IsNothing(recState.ParentStdElm) Then
                        Me.MyStdElm.AddPos(recState)
                    End If
                Next
            End With

            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    Dim recTrans As CElmTrans = CType(.GetElm(i), CElmTrans)
                    If IsNothing(recTrans.ParentStdElm) Then
                        Me.MyStdElm.AddPos(recTrans)
                    End If
                Next
            End With
            ' SetStateOriginLink recurses into nested groups through each state's InStdElm, so
            ' calling it on MyStdElm sets the origin of every group.
            Me.MyStdElm.SetStateOriginLink()

            '状態を表す変数名作成
            Me.MyStdElm.MakeStateVarNm(v_bIsJavaLike)
            For Each recStdElm As CStateGrp In Me.StdElmList
                recStdElm.MakeStateVarNm(v_bIsJavaLike)
            Next
        End Sub

        ''' <summary>
        ''' The chart's own name selects MyStdElm. For nested groups, CStateGrp.Nm returns the
        ''' parent state's name, so passing a state name finds the group of that state's children.
        ''' </summary>
        Public Function GetStdElmByStdElmNm(ByVal v_sStdElmNm As String) As CStateGrp
            If Me.Nm = v_sStdElmNm Then
                Return Me.MyStdElm
            End If
            If Me.StdElmList.ElmExistsByNm(v_sStdElmNm) Then
                Return CType(Me.StdElmList.GetElmByNm(v_sStdElmNm), CStateGrp)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Rebuilds the groups, then adds one menu entry per group under v_sParentKey. Example:
        ''' with parent key "K", behavior "Beh" and chart "Chart", the top-level entry's key is
        ''' "KBeh.Chart.stat" and its title is the behavior title, a dot, and the chart title.
        ''' </summary>
        Public Sub SetStdVarMenu(ByVal v_mnuTargetMenu As CMnu, ByVal v_sParentKey As String, ByVal v_bIsJavaLike As Boolean)
            Me.MakeStdElm(v_bIsJavaLike)
            With Me.MyStdElm
                Dim sStdKey As String = v_sParentKey & .StateVarNmForMdl
                Dim sStdTitle As String = Me.ParentBehaviorInfo.Behavior.Title & "." & .StateVarTitle
                v_mnuTargetMenu.AddMenu(v_sParentKey, sStdTitle, sStdKey, Me.MyStdElm)
            End With
            With Me.StdElmList
                For i As Integer = 0 To .Count - 1
                    Dim recStdElm As CStateGrp = CType(.GetElm(i), CStateGrp)
                    With recStdElm
                        Dim sStdKey As String = v_sParentKey & .StateVarNmForMdl
                        Dim sStdTitle As String = Me.ParentBehaviorInfo.Behavior.Title & "." & .StateVarTitle
                        v_mnuTargetMenu.AddMenu(v_sParentKey, sStdTitle, sStdKey, recStdElm)
                    End With
                Next
            End With
        End Sub

        '状態名から状態変数を検索
        Public Function GetStdElmByStateNm(ByVal v_sStateNm As String) As CStateGrp
            ' Exact match against the model-side variable name, such as "Beh.Chart.stat". These
            ' names are empty until MakeStdElm has run.
            If v_sStateNm = Me.MyStdElm.StateVarNmForMdl Then
                Return Me.MyStdElm
            End If
            With Me.StdElmList
                For i As Integer = 0 To .Count - 1
                    Dim recStdElm As CStateGrp = CType(.GetElm(i), CStateGrp)
                    If v_sStateNm = recStdElm.StateVarNmForMdl Then
                        Return recStdElm
                    End If
                Next
            End With
            Return Nothing
        End Function
        '状態名から状態変数を検索
        Public Function GetStdElmByStateVarNm(ByVal v_sStateVarNm As String) As CStateGrp
            ' Uses substring containment of the group name, and the first hit wins with MyStdElm
            ' tested first. Example: "Beh.Chart.stat" contains the chart name "Chart" and returns
            ' MyStdElm.
            If v_sStateVarNm.IndexOf(Me.MyStdElm.Nm) >= 0 Then
                Return Me.MyStdElm
            End If
            With Me.StdElmList
                For i As Integer = 0 To .Count - 1
                    Dim recStdElm As CStateGrp = CType(.GetElm(i), CStateGrp)
                    If v_sStateVarNm.IndexOf(recStdElm.Nm) >= 0 Then
                        Return recStdElm
                    End If
                Next
            End With
            Return Nothing
        End Function

        'ソースコードにする
        Public Overrides Function MakeCode() As String
            ' The top-level switch embeds nested groups' switches through each state's InStdElm,
            ' so MakeStdElm must have been run for the groups and names to be current.
            Return Me.MyStdElm.MakeCode()
        End Function

        Public Overrides Sub SetVarConstCodeForBehavior(v_oFunc As CFunc)
            Me.MyStdElm.SetVarConstCodeForStateModel(v_oFunc)
        End Sub
        ''' <summary>
        ''' Each state gets fresh counter information; CElmState.MakeCode and
        ''' SetVarConstCodeForStateModel later read it.
        ''' </summary>
        Public Overrides Sub MakeCounterInfo(ByVal v_oMdlCtrl As CCtlr, ByVal v_bIsJavaLike As Boolean)
            For Each recState As CElmState In Me.StatePosList
                recState.MakeCounterInfo(v_oMdlCtrl, v_bIsJavaLike)
            Next
        End Sub
        'ソースコードを取り込む
        Public Overrides Sub ImportCode(ByVal v_sCode As String)
            ' Charts with fewer than two states are skipped. Otherwise the code goes into the
            ' process of the first NORMAL state in list order, which in the default diagram is the
            ' state after the start marker.
            If Me.StatePosList.Count < 2 Then
                Exit Sub
            End If
            For Each recState As CElmState In Me.StatePosList
                If recState.StateKind <> CLogicState.CElmState.EStateKind.NORMAL Then
                    Continue For
                End If
                recState.ProcExp.ImportCode(v_sCode)
                Exit For
            Next
        End Sub

        ''' <summary>
        ''' After the base items, adds state, transition and memo items, then labels branching
        ''' points. For each state with more than one outgoing transition, a 20x20 memo near each
        ''' line's start shows CondOrder + 1, so the order 0 is displayed as 1.
        ''' </summary>
        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
            MyBase.pMakeViewItem(v_oItemMgr)

            Me.MakeViewItemForEditor(v_oItemMgr)
            '線終端に生成順を表示
            Me.StatePosList.ReflectItemContainLink()
            Me.TransPosList.ReflectItemContainLink()
            For Each oState As CElmState In Me.StatePosList
                With oState.PosDirOutList
                    If .Count > 1 Then
                        For i As Integer = 0 To .Count - 1
                            Dim recPosDir As CElmTrans = CType(.GetElm(i), CElmTrans)
                            Dim itemMemo As CComBoxviewItemMemo = CType(Me.ItemCreator.GetNewMemo, CComBoxviewItemMemo)
                            itemMemo.Txt = recPosDir.CondOrder + 1
                            itemMemo.Location = Me.pCalcOrderPos(recPosDir)
                            itemMemo.Size = New Size(20, 20)
                            v_oItemMgr.AddMemo(itemMemo)
                        Next
                    End If
                End With
            Next
            ' Reflection to the view runs last, after all items have been created and assigned to
            ' their records.
            Me.StatePosList.ReflectItemView()
            Me.TransPosList.ReflectItemView()
        End Sub

        ''' <summary>
        ''' Offsets the label from the line start by 20 px horizontally and 10 px vertically toward
        ''' the target, using only the sign of each direction. Example: from (35,45) to (101,101)
        ''' gives dx 66 -&gt; 20 and dy 56 -&gt; 10, so the label sits at (55,55). On a vertical
        ''' line dx stays 0 and the label keeps the start X.
        ''' </summary>
        Private Function pCalcOrderPos(ByVal v_recPosDir As CLine) As Point
            With v_recPosDir
                Dim iSizeX As Integer = .PointTo.X - .PointFrom.X
                Dim iSizeY As Integer = .PointTo.Y - .PointFrom.Y
                If iSizeX <> 0 Then
                    iSizeX = CInt(iSizeX / Math.Abs(iSizeX) * 20)
                End If
                If iSizeY <> 0 Then
                    iSizeY = CInt(iSizeY / Math.Abs(iSizeY) * 10)
                End If
                Return New Point(.PointFrom.X + iSizeX, .PointFrom.Y + iSizeY)
            End With
        End Function

        ''' <summary>
        ''' Creates one display item per state and transition through the shared factory, and a
        ''' fresh memo item per chart memo, binding each record to its item before InitDispObj.
        ''' </summary>
        Public Sub MakeViewItemForEditor(ByVal v_oItemMgr As BoxView.CElmMgr)

            Me.StatePosList.MakeViewItem(v_oItemMgr, Me.ItemCreator)
            Me.TransPosList.MakeViewItem(v_oItemMgr, Me.ItemCreator)

            For Each recPos As CFigure In Me.MemoList
                Dim itemMemo As BoxView.CElm = New CLogicStdViewItem.CItemMemo()
                recPos.DispItem = itemMemo
                recPos.InitDispObj()
                v_oItemMgr.AddItem(itemMemo)
            Next

        End Sub
        ''' <summary>
        ''' Plain substring test for the chart name followed by a dot, as in the model name
        ''' "Beh.Chart.stat". Other text containing "Chart." also matches.
        ''' </summary>
        Public Function HasStateVarNmForMdl(ByVal v_sCode As String) As Boolean
            If v_sCode.IndexOf(Me.Nm & ".") < 0 Then
                Return False
            End If
            Return True
        End Function
        Public Overrides Sub ExchangeExpInf(v_eTypeFr As EElmType, v_recExpFr As CActionBase)
            ' Forwards to the element at index 1 in StatePosList, which in the default diagram is
            ' the normal state. Charts with fewer than two states ignore the call.
            If Me.StatePosList.Count >= 2 Then
                CType(Me.StatePosList.GetElm(1), CElmState).ProcExp.ExchangeExpInf(v_eTypeFr, v_recExpFr)
            End If
        End Sub
        '変数や定数名をコードで実際に使用している名前に置き換える
        Public Function ExchangeMdlNmToCodeNm(ByVal v_sCode As String) As String
            ' Returns the input unchanged when the chart name with a dot is absent. Otherwise the
            ' top-level group and then each nested group replace their model names. Example:
            ' "Beh.Chart.stat" becomes the type prefix followed by "Beh_Chart_stat".
            If v_sCode.IndexOf(Me.Nm & ".") < 0 Then
                Return v_sCode
            End If
            Dim sCode As String = v_sCode
            sCode = Me.MyStdElm.ExchangeMdlNmToCodeNm(sCode)
            sCode = Me.StdElmList.ExchangeMdlNmToCodeNm(sCode)
            Return sCode

        End Function

        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
            ' The result is the total number of hits from the chart itself, its states and its
            ' transitions; memos are not searched.
            Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                Me.m_acsStatePosList.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                Me.m_acsTransPosList.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
        End Function

        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                Me.m_acsStatePosList.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                Me.m_acsTransPosList.ReplaceMdlInfo(v_sSearch, v_sReplace)
        End Function

        ''' <summary>
        ''' Groups are not saved because MakeStdElm rebuilds them. The three lists are written under
        ''' fixed tags that GetInfoByNode reads back.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            v_ndGroup.AddChild(Me.m_acsStatePosList.MakeXmlNode("STATE_POS_LIST"))
            v_ndGroup.AddChild(Me.m_acsTransPosList.MakeXmlNode("TRANS_POS_LIST"))
            v_ndGroup.AddChild(Me.m_acsMemoList.MakeXmlNode("CHRT_MEMO"))
        End Sub

        ''' <summary>
        ''' Appends to the current lists without clearing them. The records are created directly
        ''' rather than through the lists' pGetNewRec, so parent links and behavior info are set
        ''' later by SetMdlLink. STATE_POS_LIST and TRANS_POS_LIST must exist; CHRT_MEMO is
        ''' optional.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            Dim ndTarget As CXml.NodeTree
            With v_ndGroup
                ndTarget = CType(.GetChild("STATE_POS_LIST"), CXml.NodeTree)
                For Each ndElm As CXml.NodeGroup In ndTarget.ChildNodes
                    Dim stateElm As CElmState = CElmState.GetNewRec
                    stateElm.GetInfoByNode(ndElm)
                    Me.m_acsStatePosList.AddRec(stateElm)
                Next
                ndTarget = CType(.GetChild("TRANS_POS_LIST"), CXml.NodeTree)
                For Each ndElm As CXml.NodeGroup In ndTarget.ChildNodes
                    Dim transElm As CElmTrans = CType(CElmTrans.GetNewRec, CElmTrans)
                    transElm.GetInfoByNode(ndElm)
                    Me.m_acsTransPosList.AddRec(transElm)
                Next

                ndTarget = CType(.GetChild("CHRT_MEMO"), CXml.NodeTree)
                If Not (ndTarget Is Nothing) Then
                    For Each ndElm As CXml.NodeGroup In ndTarget.ChildNodes
                        Dim recMemo As CSubChrtMemoInf = CType(CSubChrtMemoInf.GetNewRec, CSubChrtMemoInf)
                        recMemo.GetInfoByNode(ndElm)
                        Me.m_acsMemoList.AddRec(recMemo)
                    Next
                End If

            End With

            ' States get z-orders from 0. Transitions start at the state count, so with 3 states
            ' the first transition gets 3 and is drawn in front of every state.
            If Me.m_acsStatePosList.SetZOrerBySequence(False, 0) Then
                '状態番号+遷移番号を遷移のz-Ordar(coutOffset+遷移が生成された順番)にし,
                ' 状態より遷移の表示が前になるようにする
                Me.m_acsTransPosList.SetZOrerBySequence(False, Me.m_acsStatePosList.Count)
            End If
        End Sub

        ''' <summary>
        ''' The order matters: parents are set first, because each element's SetMdlLink casts
        ''' ParentRec to CLogicState. Next, SetPosDataLink reconnects transitions to states, and
        ''' only then are the expressions linked.
        ''' </summary>
        Public Overrides Sub SetMdlLink()
            MyBase.SetMdlLink()
            '関連要素を追加
            Me.m_acsStatePosList.SetParent(Me)
            Me.m_acsTransPosList.SetParent(Me)
            Me.m_acsMemoList.SetParent(Me)

            '要素間のリンクを追加
            Me.m_acsStatePosList.SetPosDataLink(Me.m_acsTransPosList)

            Me.m_acsStatePosList.SetMdlLink()
            Me.m_acsTransPosList.SetMdlLink()

            '状態の型を判定(旧サンプル対応処理)
            With Me.m_acsStatePosList
                For i As Integer = 0 To .Count - 1
                    With CType(.GetElm(i), CElmState)
                        ' Older data stored markers as unnamed NORMAL states. An unnamed NORMAL
                        ' state with outgoing lines becomes a start marker; one without outgoing
                        ' lines becomes an end marker.
                        If .Nm.Length = 0 AndAlso .StateKind = CElmState.EStateKind.NORMAL Then
                            If .PosDirOutList.Count > 0 Then
                                '出線あり
                                .StateKind = CElmState.EStateKind.ORIGIN
                            Else
                                .StateKind = CElmState.EStateKind.RESTART
                            End If
                        End If
                    End With
                Next
            End With
        End Sub

        '他要(更新途中セーブデータ)と比較して異なっているか判定する
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            ' Returns at the first difference found, checking the base data, then states,
            ' transitions and memos. The argument is assumed to be a CLogicState.
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            With CType(v_mdlData, CLogicState)
                If Me.m_acsStatePosList.ChkDiff(.m_acsStatePosList) Then
                    Return True
                End If
                If Me.m_acsTransPosList.ChkDiff(.m_acsTransPosList) Then
                    Return True
                End If
                If Me.m_acsMemoList.ChkDiff(.m_acsMemoList) Then
                    Return True
                End If
            End With
            Return False
        End Function

        'データを同じにする
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            ' Copies from this chart into the argument. It then reparents the target's lists to
            ' the target and relinks the copied transitions to the copied states, so the copy does
            ' not point back into this chart.
            MyBase.Copy(v_mdlData)
            With CType(v_mdlData, CLogicState)
                Me.m_acsStatePosList.Copy(.m_acsStatePosList, Me.ReverseCopyFlg)
                Me.m_acsTransPosList.Copy(.m_acsTransPosList, Me.ReverseCopyFlg)
                Me.m_acsMemoList.Copy(.m_acsMemoList, Me.ReverseCopyFlg)
                .m_acsStatePosList.SetParent(v_mdlData)
                .m_acsTransPosList.SetParent(v_mdlData)
                .m_acsMemoList.SetParent(v_mdlData)

                .m_acsStatePosList.SetCloneDataLink(.m_acsTransPosList, Me.ReverseCopyFlg)
            End With
        End Sub

        '有効な自要素リストをにセットする
        Public Overrides Sub DeleteOprt()

            ' Actions are unregistered while the state and transition records still exist, before
            ' the lists are deleted.
            For Each oState As CElmState In Me.StatePosList
                ParentBehaviorInfo.RemoveAction(oState.ProcExp)
            Next
            For Each oTrans As CElmTrans In Me.TransPosList
                ParentBehaviorInfo.RemoveAction(oTrans.CondProcElm)
            Next
            Me.m_acsStatePosList.DeleteRec()
            Me.m_acsTransPosList.DeleteRec()
            Me.m_acsStdElmList.DeleteRec()
            Me.m_acsMemoList.DeleteRec()

            MyBase.DeleteOprt()
        End Sub

        '指定された変数が使用されているかチェックする
        Public Overrides Function ChkElmUsedOnCode(ByVal v_sCode As String) As Boolean
            ' Besides the base check, each state's uppercase constant name, such as
            ' "BEH_CHART_IDLE", is searched as a C word at offset 0. Any hit means the chart is in
            ' use.
            If MyBase.ChkElmUsedOnCode(v_sCode) Then
                Return True
            End If

            '自身の状態名一覧に変数名が含まれているか検証する
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    With CType(.GetElm(i), CElmState)
                        If CSrchRep.SearchWordOnCCode(v_sCode, .StateNmForMdlCode, 0, False) >= 0 Then
                            Return True
                        End If
                    End With
                Next
            End With
            Return False
        End Function

        '指定された関数が使用されているかチェックする
        Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
            ' When the chart name hits, each NORMAL state whose name hits gets its own title
            ' replacement. Its constant name is then replaced by its title before the base
            ' replacement runs. Markers are skipped.
            If Not Me.ChkNmHit(v_sCode) Then
                Return v_sCode
            End If

            Dim sCode As String = v_sCode
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    With CType(.GetElm(i), CElmState)
                        If .StateKind = CElmState.EStateKind.NORMAL AndAlso .ChkNmHit(sCode) Then
                            sCode = .ReplaceTitleOnCode(sCode)
                            Dim sHoldCode As String = .StateNmForMdlCode
                            sCode = CSrchRep.ReplaceWord(sCode, .StateNmForMdlCode, .Title)
                        End If
                    End With
                Next
            End With

            Return MyBase.ReplaceTitleOnCode(sCode)
        End Function

        ''' <summary>
        ''' A chart rename changes every state constant, because the chart name is part of each one.
        ''' For example, chart "Chart" renamed to "Main" turns "BEH_CHART_IDLE" into
        ''' "BEH_MAIN_IDLE", so all states, markers included, are rewritten. Without a chart rename,
        ''' only renamed NORMAL states are rewritten.
        ''' </summary>
        Public Overrides Sub CodeRefactoring(v_acsLogicList As CBehaviorList)
            MyBase.CodeRefactoring(v_acsLogicList)
            '状態変数,状態の変更に伴い,コードを変換する
            If Me.Nm <> Me.BefNm Then
                For Each oState As CElmState In Me.StatePosList
                    v_acsLogicList.ReplaceNmOnCode(oState.BefStateNm, oState.StateNmForMdlCode)
                Next
            Else
                For Each oState As CElmState In Me.StatePosList
                    If oState.StateKind <> CElmState.EStateKind.NORMAL OrElse oState.Nm = oState.BefNm Then
                        Continue For
                    End If
                    v_acsLogicList.ReplaceNmOnCode(oState.BefStateNm, oState.StateNmForMdlCode)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Runs the structural checks first and returns before the origin checks if any of them
        ''' failed. The origin checks read StateOrigin, so MakeStdElm must have run before this.
        ''' </summary>
        Public Overrides Function ChkForGen(ByVal v_oChkCtrl As CChk) As Boolean
            Dim bIsOK As Boolean = MyBase.ChkForGen(v_oChkCtrl)

            '状態の遷移確認
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    Dim oState As CElmState = CType(.GetElm(i), CElmState)
                    ' A state with no lines is accepted only when it contains child states that
                    ' some transition enters from outside.
                    If oState.PosDirInList.Count + oState.PosDirOutList.Count = 0 Then
                        If Not oState.ChkTransFromOuterToChildState Then
                            v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.STD_NO_TRANS_STATE)
                            bIsOK = False
                        End If
                    End If
                Next
            End With

            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    Dim oTrans As CLine = CType(.GetElm(i), CLine)
                    ' Transitions missing either endpoint are reported. Self-loops pass. A
                    ' transition where either endpoint reports the other through
                    ' ChkPosExistInParent is rejected as illegal.
                    If IsNothing(oTrans.PosAreaFrom) Or IsNothing(oTrans.PosAreaTo) Then
                        v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.STD_NO_TRANS_LINK)
                        bIsOK = False
                    Else
                        If Not oTrans.PosAreaFrom.Equals(oTrans.PosAreaTo) Then
                            If oTrans.PosAreaFrom.ChkPosExistInParent(oTrans.PosAreaTo) Then
                                v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.ILLEGAL_TRANS)
                                bIsOK = False
                            ElseIf oTrans.PosAreaTo.ChkPosExistInParent(oTrans.PosAreaFrom) Then
                                v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.ILLEGAL_TRANS)
                                bIsOK = False
                            End If
                        End If
                    End If
                Next
            End With
            '原点が複数定義されている状態がないかを確認
            If Not bIsOK Then
                Return bIsOK
            End If
            ' Checks marker rules in every group recursively; ChkOriginDup reports its errors
            ' itself and only returns the result.
            If Not Me.MyStdElm.ChkOriginDup(v_oChkCtrl) Then
                bIsOK = False
            End If
            ' The top level must have a start marker, as found by SetStateOriginLink during
            ' MakeStdElm.
            If IsNothing(Me.MyStdElm.StateOrigin) Then
                v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.STD_NO_ORIGIN)
                bIsOK = False
            End If

            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    Dim recState As CElmState = CType(.GetElm(i), CElmState)
                    ' A nested group with no states is reported as a system error. A nested group
                    ' without a start marker is an error only when its parent state is entered by
                    ' a transition from another state.
                    If Not IsNothing(recState.InStdElm) Then
                        If recState.InStdElm.StatePosList.Count = 0 Then
                            'シークエンス定義が無い
                            v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.SYS_ERR)
                            bIsOK = False
                        End If

                        If IsNothing(recState.InStdElm.StateOrigin) AndAlso recState.ChkTransFromOuter() Then
                            '原点がない
                            v_oChkCtrl.AddErrMsg(CCodeGenMsgRes.INPRC_STD_NO_ORIGIN)
                            bIsOK = False
                        End If
                    End If
                Next
            End With
            Return bIsOK
        End Function
        ''' <summary>
        ''' Resets keys in all three child lists after the base keys; groups are not reset because
        ''' they are rebuilt and not saved.
        ''' </summary>
        Friend Overrides Sub ResetChildKey()
            MyBase.ResetChildKey()
            Me.m_acsStatePosList.ResetKey()
            Me.m_acsTransPosList.ResetKey()
            Me.m_acsMemoList.ResetKey()
        End Sub

        ''' <summary>
        ''' Does not stop at the first hit: every state and transition is processed, and the result
        ''' is True when at least one replaced something.
        ''' </summary>
        Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim bIsReplaced As Boolean = False
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    If CType(.GetElm(i), CElmState).ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) Then
                        bIsReplaced = True
                    End If
                Next
            End With

            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    If CType(.GetElm(i), CElmTrans).ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) Then
                        bIsReplaced = True
                    End If
                Next
            End With
            Return bIsReplaced
        End Function

        ''' <summary>
        ''' Same pattern as the name replacement: value-group changes are applied to every state and
        ''' transition, and True is returned when any of them changed.
        ''' </summary>
        Protected Overrides Function pReplaceValGrpOnDt(ByVal v_recDt As CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
            Dim bIsReplaced As Boolean = False
            With Me.StatePosList
                For i As Integer = 0 To .Count - 1
                    If CType(.GetElm(i), CElmState).ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) Then
                        bIsReplaced = True
                    End If
                Next
            End With

            With Me.TransPosList
                For i As Integer = 0 To .Count - 1
                    If CType(.GetElm(i), CElmTrans).ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) Then
                        bIsReplaced = True
                    End If
                Next
            End With
            Return bIsReplaced
        End Function

        ''' <summary>
        ''' Adds the element-type heading and a blank row before the base entries.
        ''' </summary>
        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As CTreeNode)
            v_oRootNode.AddChild(CWordResLogics.Inst.ELM_NM_LOGIC_STATE, "")
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        ''' <summary>
        ''' States are listed by name, but transitions by key, since transitions have no meaningful
        ''' name. The group dumps follow, and CStateGrp returns an empty dump.
        ''' </summary>
        Public Overrides Function DbgGetDumpData() As String
            Dim sData As String = ""
            sData &= "------------------------------------" + vbNewLine
            sData &= "(Std) = [" & Me.Nm & "]" + vbNewLine
            With Me.StatePosList
                sData &= vbTab & "(State) = "
                For i As Integer = 0 To .Count - 1
                    Dim recMdl As CBaseElm = .GetElm(i)
                    If i > 0 Then
                        sData &= ","
                    End If
                    sData &= "[" & recMdl.Nm & "]"
                Next
            End With
            sData &= vbNewLine
            With Me.TransPosList
                sData &= vbTab & "(Trans) = "
                For i As Integer = 0 To .Count - 1
                    Dim recMdl As CBaseElm = .GetElm(i)
                    If i > 0 Then
                        sData &= ","
                    End If
                    sData &= "[" & recMdl.Key & "]"
                Next
            End With
            sData &= vbNewLine

            sData &= Me.MyStdElm.DbgGetDumpData()
            For i As Integer = 0 To Me.StdElmList.Count - 1
                Dim recStd As CStateGrp = Me.StdElmList.GetElm(i)
                sData &= recStd.DbgGetDumpData()
            Next

            sData &= "------------------------------------" + vbNewLine
            Return sData
        End Function

        Public Overrides Function CreateEditCtrl() As TActionBase
            Return New TLogicStateFrame
        End Function

        ''' <summary>
        ''' The constructor is private, so instances come only from this factory and from cloning.
        ''' </summary>
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CLogicState
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
            Return CApConf.ELogicExpColor.STATE_LOGIC
        End Function

        ''' <summary>
        ''' The lists get their parent here because their pGetNewRec overrides cast ParentRec to
        ''' CLogicState. The memo list gets its parent later, in SetMdlLink.
        ''' </summary>
        Private Sub New()
            MyBase.New()
            m_eElmType = EElmType.STATE
            m_sMdlDscn = "State"

            '副状態遷移図で使用する情報の要素をセットしておく
            StatePosList.ParentRec = Me
            TransPosList.ParentRec = Me
            StdElmList.ParentRec = Me
        End Sub

        Public Class CStateGrpList
            Inherits CSubElmList

            ''' <summary>
            ''' Each group's replacement is applied to the result of the previous one, in list
            ''' order.
            ''' </summary>
            Public Function ExchangeMdlNmToCodeNm(ByVal v_sCode As String) As String
                Dim sCode As String = v_sCode
                For i As Integer = 0 To Me.Count - 1
                    sCode = CType(Me.GetElm(i), CStateGrp).ExchangeMdlNmToCodeNm(sCode)
                Next
                Return sCode
            End Function

            Protected Overrides Function pGetNewRec() As CBaseElm
                Return CStateGrp.GetNewRec()
            End Function
        End Class


        '標準要素
        Public Class CStateGrp
            Inherits CSubElm

            '自身を定義上の単位とする標準要素を保持する副状態遷移図
            Private m_acsStatePosList As New CElmStateList '状態一覧を保持する配列

            ''' <summary>
            ''' Transitions whose source state lies directly in this group, filled by AddPos during
            ''' MakeStdElm.
            ''' </summary>
            Private m_acsTransPosList As New CElmTransList '遷移一覧を保持する配列

            '自身が属する上位状態
            Private m_recStateOrigin As CElmState

            '自身が属する上位状態
            Private m_recParentState As CElmState

            '状態を表す変数の名前
            Private m_sStateVarNmForMdl As String = ""

            '状態を表す変数の名前(コード生成用)
            Private m_sStateVarNmForCode As String = ""

            '状態を表す変数の名前(コード生成用)
            Private m_sStateVarTitle As String = ""

            '自身が属する上位状態
            Public Property ParentState() As CElmState
                Get
                    Return Me.m_recParentState
                End Get
                Set(ByVal v_recState As CElmState)
                    Me.m_recParentState = v_recState
                End Set
            End Property

            '標準要素に含む状態
            Public ReadOnly Property StatePosList() As CElmStateList
                Get
                    Return Me.m_acsStatePosList
                End Get
            End Property
            '標準要素を構成する遷移一覧
            Public ReadOnly Property TransPosList() As CElmTransList
                Get
                    Return Me.m_acsTransPosList
                End Get
            End Property

            '自身が属する上位状態
            Public Property StateOrigin() As CElmState
                Get
                    Return Me.m_recStateOrigin
                End Get
                Set(ByVal v_recState As CElmState)
                    Me.m_recStateOrigin = v_recState
                End Set
            End Property

            'メッセージ名
            Public Overrides Property Nm() As String
                Get
                    ' The top-level group takes its name from the chart, and a nested group from
                    ' its parent state. The stored name is returned only when neither parent is
                    ' set.
                    If Me.ParentState Is Nothing Then
                        Dim recState As CLogicState = CType(Me.ParentRec, CLogicState)
                        If recState IsNot Nothing Then
                            Return recState.Nm
                        End If
                        Return MyBase.Nm
                    Else
                        Return Me.ParentState.Nm
                    End If
                End Get
                Set(ByVal v_sNm As String)
                    MyBase.Nm = v_sNm
                End Set
            End Property

            '状態を表す変数の名前
            Public ReadOnly Property StateVarTitle() As String
                Get
                    Return Me.m_sStateVarTitle
                End Get
            End Property

            '状態を表す変数の名前
            Public ReadOnly Property StateVarNmForMdl() As String
                Get
                    ' The model-side name, e.g. "Beh.Chart.stat"; it stays empty until MakeStdElm
                    ' calls MakeStateVarNm.
                    Return Me.m_sStateVarNmForMdl
                End Get
            End Property

            '状態を表す変数の名前
            Public ReadOnly Property StateVarNmForCode() As String
                Get
                    Return Me.m_sStateVarNmForCode
                End Get
            End Property

            'シミュレーション時の現状態
            Private m_recSimuCurState As CElmState = Nothing
            ''' <summary>
            ''' Holds the current state during simulation; this class only stores it.
            ''' </summary>
            Public Property SimuCurState() As CElmState
                Get
                    Return Me.m_recSimuCurState
                End Get
                Set(ByVal v_recVal As CElmState)
                    Me.m_recSimuCurState = v_recVal
                End Set
            End Property
            '標準要素にメンバを追加する
            Public Sub AddPos(ByVal v_recPos As CFigure)
                ' States are Area figures and everything else is treated as a transition. The
                ' member also gets a back-reference that MakeStdElm and pMakeTransOprt rely on.
                If v_recPos.PosKind = CFigure.EPosKind.Area Then
                    Me.StatePosList.AddRec(v_recPos)
                    CType(v_recPos, CElmState).ParentStdElm = Me
                Else
                    Me.TransPosList.AddRec(v_recPos)
                    CType(v_recPos, CElmTrans).ParentStdElm = Me
                End If
            End Sub
            '標準要素にメンバを削除する
            Public Sub RemovePos(ByVal v_recPos As CFigure)
                ' Reverse of AddPos: drops the member and clears its back-reference.
                If v_recPos.PosKind = CFigure.EPosKind.Area Then
                    Me.StatePosList.RemoveRec(v_recPos)
                    CType(v_recPos, CElmState).ParentStdElm = Nothing

                Else
                    Me.TransPosList.RemoveRec(v_recPos)
                    CType(v_recPos, CElmTrans).ParentStdElm = Nothing
                End If
            End Sub


            Public Sub MakeStateVarNm(ByVal v_bIsJavaLike As Boolean)
                ' The type prefix depends on how many states the group has, and on the Java-like
                ' flag.
                Dim sPrefixDataType As String = CComFmt.Com2.GetDataPrefixNm(Me.StatePosList.Count, v_bIsJavaLike)

                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)

                ' Example for the top level: behavior "Beh" and chart "Chart" give
                ' "Beh_Chart_stat" with the prefix as the code name, and "Beh.Chart.stat" as the
                ' model name. For a group nested in state Idle, the code name is the prefix plus
                ' "Beh_Chart_Idle_stat", and the model name is "Beh.Chart.Idle.stat".
                If IsNothing(Me.m_recParentState) Then
                    With recMdl
                        Me.m_sStateVarNmForCode = sPrefixDataType & .ParentBehaviorInfo.Behavior.Nm & "_" & .Nm & "_stat"
                        Me.m_sStateVarNmForMdl = .ParentBehaviorInfo.Behavior.Nm & "." & .Nm & ".stat"
                        Me.m_sStateVarTitle = .Title
                    End With
                Else
                    With Me.m_recParentState
                        Me.m_sStateVarNmForCode = sPrefixDataType & .StateVarNmForCode & "_stat"
                        Me.m_sStateVarNmForMdl = .StateVarNmForMdl & ".stat"
                        Me.m_sStateVarTitle = .StateVarTitle
                    End With
                End If
            End Sub

            ''' <summary>
            ''' True as soon as any state directly in this group is a start marker; nested groups
            ''' are not searched.
            ''' </summary>
            Public Function HasOriginState() As Boolean
                For i As Integer = 0 To Me.StatePosList.Count - 1
                    With CType(Me.StatePosList.GetElm(i), CElmState)
                        If .StateKind = CElmState.EStateKind.ORIGIN Then
                            Return True
                        End If
                    End With
                Next
                Return False
            End Function

            ''' <summary>
            ''' The link is cleared first. If several start markers exist, the last one in list
            ''' order wins; duplicates are reported separately by ChkOriginDup. Only non-marker
            ''' states with a nested group are recursed into.
            ''' </summary>
            Public Sub SetStateOriginLink()
                Me.m_recStateOrigin = Nothing
                With Me.StatePosList
                    For i As Integer = 0 To .Count - 1
                        Dim recState As CElmState = CType(.GetElm(i), CElmState)
                        If recState.StateKind = CElmState.EStateKind.ORIGIN Then
                            Me.m_recStateOrigin = recState
                        ElseIf Not (recState.InStdElm Is Nothing) Then
                            recState.InStdElm.SetStateOriginLink()
                        End If
                    Next
                End With
            End Sub


            ''' <summary>
            ''' Builds the assignment of the given state's constant to this group's variable, then a
            ''' semicolon, a tab, and a comment "-&gt; Title" naming the target state.
            ''' </summary>
            Public Function GetStateToCode(ByVal v_recState As CLogicState.CElmState) As String
                Dim sCode As String = CComFmt.Com2.SetOprt(Me.StateVarNmForCode, v_recState.StateNmForGenCode) & ";" _
                    & vbTab & CComFmt.Com2.ToComment("-> " & v_recState.Title)
                Return sCode
            End Function

            ''' <summary>
            ''' Matches the uppercase constant name among the states directly in this group only.
            ''' </summary>
            Public Function GetStateByStateNm(ByVal v_sStateNm As String) As CElmState
                For Each recState As CElmState In Me.StatePosList
                    If recState.StateNmForMdlCode = v_sStateNm Then
                        Return recState
                    End If
                Next

                Return Nothing
            End Function

            '変数や定数名をコードで実際に使用している名前に置き換える
            Public Function ExchangeMdlNmToCodeNm(ByVal v_sCode As String) As String
                ' Replaces every occurrence of the model name with the code name, using a plain
                ' text replace.
                If v_sCode.IndexOf(Me.StateVarNmForMdl) < 0 Then
                    Return v_sCode
                End If
                Return v_sCode.Replace(Me.StateVarNmForMdl, Me.StateVarNmForCode)
            End Function


            '同じ状態が標準要素に複数含まれていないかを確認する
            Public Function ChkOriginDup(ByVal v_oChkCtrl As CChk) As Boolean
                ' The origin slot is shared by all states of this group, so a second start marker
                ' here is flagged. Nested groups start with their own empty slot through the
                ' recursive call.
                Dim bIsOK As Boolean = True
                Dim recPosOrigin As Pos.CRect = Nothing
                With Me.StatePosList
                    For i As Integer = 0 To .Count - 1
                        With CType(.GetElm(i), CLogicState.CElmState)
                            If Not .ChkOriginState(recPosOrigin, v_oChkCtrl) Then
                                bIsOK = False
                            End If
                            If Not IsNothing(.InStdElm) Then
                                If Not .InStdElm.ChkOriginDup(v_oChkCtrl) Then
                                    bIsOK = False
                                End If
                            End If
                        End With
                    Next
                End With
                Return bIsOK
            End Function

            Public Function MakeCode() As String
                ' Generates a switch on the group's variable. Each start marker and normal state
                ' gets a case labeled with its constant, and its body is CElmState.MakeCode, which
                ' may embed a nested switch. End markers get no case, because a transition into
                ' one assigns the group's origin instead.
                Dim oSwitch As SwitchModule = SwitchBlock(Me.StateVarNmForCode)

                With Me.StatePosList
                    For i As Integer = 0 To .Count - 1
                        '遷移を表す各状態ごとに,コードを生成する
                        With CType(.GetElm(i), CElmState)
                            If .StateKind = CElmState.EStateKind.RESTART Then
                                Continue For
                            End If
                            Dim sData As String = ""
                            Dim sTitle As String = ""
                            sData = .StateNmForGenCode
                            sTitle = .MakeCode()
                            oSwitch.AddCase(sData, sTitle, True, .Dscn)
                        End With
                    Next
                End With
                oSwitch.AddDefault("")
                Return oSwitch.GetCode()
            End Function

            Public Sub SetVarConstCodeForStateModel(v_oFunc As CFunc)

                ' Without a file to add declarations to, nothing is emitted.
                If IsNothing(v_oFunc.Parent) Then
                    Return
                End If

                Dim oFile As CFile = v_oFunc.Parent
                Dim bIsJavaLike As Boolean = CCtrl.IsJava
                With CodeGen.CWordRes.Inst
                    With Mdl.CWordRes.Inst
                    End With
                    oFile.AddConst(Dscn & " " & .STD_STATE_DEF).IsComment = True

                    Dim sDefVal As String = ""
                    ' The start marker's constant is 0, and the variable starts at that constant.
                    ' Without a start marker, the variable's default value is an empty string.
                    If Not IsNothing(StateOrigin) Then
                        With StateOrigin
                            oFile.AddConst(.StateNmForGenCode, 0, .Dscn)
                            sDefVal = .StateNmForGenCode
                        End With
                    End If
                    ' The variable's type is chosen from the number of states in the group, the
                    ' same count used for the name prefix.
                    Dim sDataTypeNm As String = CComFmt.Com2.GetDataTypeNm(Me.StatePosList.Count, bIsJavaLike)
                    oFile.AddVar(Me.StateVarNmForCode, sDataTypeNm, sDefVal, Dscn & " " & .STD_STATE_DECLARE)

                    ' Normal states are numbered from 1 in list order, and end markers get no
                    ' constant. Example: [start, Idle, end, Run] yields the start constant 0, IDLE
                    ' 1 and RUN 2.
                    Dim iCount As Integer = 1
                    With Me.StatePosList
                        For i As Integer = 0 To .Count - 1
                            With CType(.GetElm(i), CElmState)
                                If .StateKind = CElmState.EStateKind.NORMAL Then
                                    oFile.AddConst(.StateNmForMdlCode, iCount, .Dscn)
                                    iCount += 1
                                End If
                                ' A delay-counter variable is declared for each start marker or
                                ' normal state whose counter info has counter operations.
                                ' MakeCounterInfo must have run first, or CntrInfo is Nothing
                                ' here.
                                If .StateKind <> CElmState.EStateKind.RESTART Then
                                    Dim oCntrInfo As CMdlEffector.CntrInfo = .CntrInfo
                                    If oCntrInfo.HasCntrOprt Then
                                        Dim sDataType As String = oCntrInfo.DecideDataType(v_oFunc.RepStack, bIsJavaLike)
                                        oFile.AddVar(oCntrInfo.CounterName, sDataType, 0, CodeGen.CWordRes.Inst.DELAY_COUNTER)
                                    End If
                                End If
                            End With
                        Next
                    End With
                    ' Nested groups add their declarations after all of this group's own
                    ' declarations.
                    With Me.StatePosList
                        For i As Integer = 0 To .Count - 1
                            With CType(.GetElm(i), CElmState)
                                If Not IsNothing(.InStdElm) Then
                                    .InStdElm.SetVarConstCodeForStateModel(v_oFunc)
                                End If
                            End With
                        Next
                    End With
                End With

            End Sub

            Public Overrides Function CreateEditForm() As FBaseEdit
                Return Nothing
            End Function

            ''' <summary>
            ''' Groups are rebuilt by MakeStdElm rather than loaded, so there is nothing to relink.
            ''' </summary>
            Public Overrides Sub SetMdlLink()
            End Sub

            Public Overrides Function DbgGetDumpData() As String
                Return ""
            End Function

            Friend Shared Function GetNewRec() As CBaseElm
                Return New CStateGrp
            End Function

            Protected Overrides Function pCreateClone() As CBaseElm
                Return GetNewRec()
            End Function

            Private Sub New()
                MyBase.New()
            End Sub
        End Class

        '標準要素内の状態一覧
        Public Class CElmStateList
            Inherits CRectList

            'Log出力
            Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Std.Acs.State.Acs")

            ''' <summary>
            ''' True when any state in the list is a start marker.
            ''' </summary>
            Public Function HasStartState() As Boolean
                With Me
                    For i As Integer = 0 To .Count - 1
                        With CType(.GetElm(i), CElmState)
                            If .StateKind = CElmState.EStateKind.ORIGIN Then
                                Return True
                            End If
                        End With
                    Next
                End With
                Return False
            End Function

            ''' <summary>
            ''' Like HasStartState, but ignores the given state, so SetOriginAttr can ask whether a
            ''' different start marker already exists.
            ''' </summary>
            Public Function HasOtherStartState(ByVal v_recChkState As CElmState) As Boolean
                With Me
                    For i As Integer = 0 To .Count - 1
                        With CType(.GetElm(i), CElmState)
                            If .StateKind = CElmState.EStateKind.ORIGIN AndAlso Not .Equals(v_recChkState) Then
                                Return True
                            End If
                        End With
                    Next
                End With
                Return False
            End Function

            ''' <summary>
            ''' Appends to the given list without clearing it. Passing Nothing collects top-level
            ''' states; otherwise it collects direct children of the given state.
            ''' </summary>
            Public Sub GetChildList(ByVal v_recParentState As CElmState, ByVal v_acsStateList As CElmStateList)
                For i As Integer = 0 To Me.Count - 1
                    Dim recState As CElmState = CType(Me.GetElm(i), CElmState)
                    If IsNothing(v_recParentState) Then
                        If IsNothing(recState.ParentPosArea) Then
                            v_acsStateList.AddRec(recState)
                        End If
                    Else
                        If v_recParentState.Equals(recState.ParentPosArea) Then
                            v_acsStateList.AddRec(recState)
                        End If
                    End If
                Next
            End Sub

            Protected Overrides Function pGetNewRec() As CBaseElm
                ' The list's ParentRec must already be a CLogicState. The process gets the
                ' behavior info before SetDefaultInfo so that its defaults can see the behavior's
                ' variables.
                Dim recState As CElmState = CType(CElmState.GetNewRec, CElmState)
                recState.ParentList = Me
                recState.ParentRec = Me.ParentRec()

                Dim recMdl As CLogicState = CType(recState.ParentRec, CLogicState)
                recState.ProcExp.SetParentBehaviorInfoWithChild(recMdl.ParentBehaviorInfo)
                recState.ProcExp.SetDefaultInfo()

                Return recState
            End Function

            Public Sub New()
                MyBase.New()
                ' Prefix used when the base list generates default names for new states.
                Me.m_sNmPrefix = "STATE"
            End Sub
        End Class

        '状態要素
        Public Class CElmState
            Inherits Pos.CRect

            'Log出力
            Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Std.Acs.State")

            '状態の種別
            Private m_eStateKind As EStateKind = CElmState.EStateKind.NORMAL

            ''' <summary>
            ''' These values are saved as integers under STATE_KIND, so renumbering them would
            ''' change how saved charts load.
            ''' </summary>
            Enum EStateKind
                ORIGIN = 0
                NORMAL = 1
                RESTART = 2
            End Enum

            '事後条件
            Private m_recProcExp As CLogicElement

            ''' <summary>
            ''' A single editing wrapper per state, reused on each edit; GetExpForEdit refreshes its
            ''' links before returning it.
            ''' </summary>
            Private m_recExpForEdit As CStateExp

            '所属先の副状態遷移図
            Private m_recInStdElm As CStateGrp = Nothing
            '所属先の標準要素
            Private m_recParentStdElm As CStateGrp = Nothing

            '状態毎カウンタ情報
            Private m_oCntrInfo As CMdlEffector.CntrInfo

            ''' <summary>
            ''' Markers report fixed localized text for start or end, whatever description is
            ''' stored; only normal states return the stored one.
            ''' </summary>
            Public Overrides Property Dscn() As String
                Get
                    Dim sDscn As String = ""
                    Select Case Me.StateKind
                        Case CElmState.EStateKind.NORMAL

                            sDscn = MyBase.Dscn

                        Case CElmState.EStateKind.ORIGIN
                            sDscn = Mdl.CWordRes.Inst.PR_ATTR_ORIG_PNT()
                        Case CElmState.EStateKind.RESTART
                            sDscn = Mdl.CWordRes.Inst.PR_ATTR_END_PNT
                    End Select

                    Return sDscn
                End Get
                Set(ByVal v_sProp As String)
                    MyBase.Dscn = v_sProp
                End Set
            End Property

            '状態の種別
            Public Property StateKind() As EStateKind
                Get
                    Return m_eStateKind
                End Get
                Set(ByVal v_eVal As EStateKind)
                    ' For markers, reading Dscn yields the fixed text and writing it back stores
                    ' that text in the base description. The stored description therefore matches
                    ' the marker kind.
                    m_eStateKind = v_eVal
                    If Me.StateKind <> EStateKind.NORMAL Then
                        Me.Dscn = Me.Dscn
                    End If
                End Set
            End Property

            '状態に入った際に実行するプロセス式
            Public ReadOnly Property ProcExp() As CLogicElement
                Get
                    Return Me.m_recProcExp
                End Get
            End Property

            '自身が所属する標準要素
            Public Property ParentStdElm() As CStateGrp
                Get
                    Return Me.m_recParentStdElm
                End Get
                Set(ByVal v_recParent As CStateGrp)
                    Me.m_recParentStdElm = v_recParent
                End Set
            End Property

            '自身を含む定義上の単位とする標準要素
            Public Property InStdElm() As CStateGrp
                Get
                    Return Me.m_recInStdElm
                End Get
                Set(ByVal v_recInStdElm As CStateGrp)
                    Me.m_recInStdElm = v_recInStdElm
                End Set
            End Property

            '自身の属する振る舞い情報を取得する
            Public ReadOnly Property ParentStd() As CLogicState
                Get
                    Return CType(Me.ParentRec, CLogicState)
                End Get
            End Property

            ''' <summary>
            ''' Ten slots are allocated, but pGetBgColor fills and uses only the first five; the
            ''' array is Shared, so it is initialized once for all states.
            ''' </summary>
            Private Shared ms_oaBgColors(9) As Color
            Private Shared ms_bColorInit As Boolean = False
            ''' <summary>
            ''' Example: behavior "Beh", chart "Chart" and top-level state "Idle" give
            ''' "BEH_CHART_IDLE". A child "Sub" of Idle gives "BEH_CHART_IDLE_SUB". A top-level
            ''' start marker gives "BEH_CHART__INI", with two underscores: the delimiter plus the
            ''' suffix.
            ''' </summary>
            Public ReadOnly Property StateNmForMdlCode() As String
                Get
                    'Stateの中で大文字で表す
                    Return UCase(Me.MakeParentMargeNm("_"))
                End Get
            End Property

            Public ReadOnly Property StateNmForGenCode() As String
                Get
                    'Stateの中で大文字で表す
                    Return Me.StateNmForMdlCode
                End Get
            End Property

            ''' <summary>
            ''' Same joined path but not uppercased. It is used in nested group variable names and
            ''' passed to the counter info as its base name.
            ''' </summary>
            Public ReadOnly Property StateVarNmForCode() As String
                Get
                    Return Me.MakeParentMargeNm("_")
                End Get
            End Property

            Public ReadOnly Property StateVarNmForMdl() As String
                Get
                    Return Me.MakeParentMargeNm(".")
                End Get
            End Property

            Public ReadOnly Property StateVarTitle() As String
                Get
                    Return Me.MakeParentMargeTitle(".")
                End Get
            End Property

            ''' <summary>
            ''' Built from the previous names (BefNm) of the behavior, chart and states, so
            ''' CodeRefactoring can find the old constant to replace.
            ''' </summary>
            Public ReadOnly Property BefStateNm() As String
                Get
                    Return UCase(Me.pMakeParentMargeNmSub("_", True))
                End Get
            End Property

            Public ReadOnly Property CntrInfo() As CMdlEffector.CntrInfo
                Get
                    Return Me.m_oCntrInfo
                End Get
            End Property

            'ParentStateを含めた名称
            Public Function MakeParentMargeNm(ByVal v_sDlmt As String) As String
                Return pMakeParentMargeNmSub(v_sDlmt, False)
            End Function
            'ParentStateを含めた名称
            Public Function pMakeParentMargeNmSub(ByVal v_sDlmt As String, ByVal v_bBef As Boolean) As String
                Dim sDot As String = ""
                Select Case Me.StateKind
                    Case CElmState.EStateKind.NORMAL
                        If v_bBef Then
                            sDot = Me.BefNm
                        Else
                            sDot = Me.Nm
                        End If
                    Case CElmState.EStateKind.ORIGIN
                        sDot = "_INI"
                    Case CElmState.EStateKind.RESTART
                        sDot = "_END"
                End Select
                If IsNothing(Me.ParentPosArea) Then
                    Dim recMdl As CLogicState = Me.ParentStd
                    If v_bBef Then
                        Return recMdl.ParentBehaviorInfo.Behavior.BefNm & v_sDlmt & recMdl.BefNm & v_sDlmt & sDot
                    Else
                        Return recMdl.ParentBehaviorInfo.Behavior.Nm & v_sDlmt & recMdl.Nm & v_sDlmt & sDot
                    End If
                Else
                    Return CType(Me.ParentPosArea, CElmState).pMakeParentMargeNmSub(v_sDlmt, v_bBef) & v_sDlmt & sDot
                End If
            End Function

            'ParentStateを含めた名称
            Public Function MakeParentMargeTitle(ByVal v_sDlmt As String) As String
                ' Title path for menus and comments: the chart title, then each ancestor state's
                ' title and this state's title, joined by the delimiter.
                If IsNothing(Me.ParentPosArea) Then
                    Return Me.ParentRec.Title & v_sDlmt & Me.Title
                Else
                    Return CType(Me.ParentPosArea, CElmState).MakeParentMargeTitle(v_sDlmt) & v_sDlmt & Me.Title
                End If
            End Function

            Public Overrides ReadOnly Property TitleIsInvalid() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' True when some transition of the chart ends at this state and its source is not this
            ''' same state.
            ''' </summary>
            Public Function ChkTransFromOuter() As Boolean
                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)
                With recMdl.TransPosList
                    For i As Integer = 0 To .Count - 1
                        Dim recPosDir As CLine = CType(.GetElm(i), CLine)
                        If Me.Equals(recPosDir.PosAreaTo) AndAlso Not recPosDir.PosAreaFrom.Equals(recPosDir.PosAreaTo) Then
                            Return True
                        End If
                    Next
                End With
                Return False
            End Function

            ''' <summary>
            ''' True when this state has a non-empty nested group and some transition ends at a
            ''' state that reports this state through ChkPosExistInParent, while its source does
            ''' not.
            ''' </summary>
            Public Function ChkTransFromOuterToChildState() As Boolean
                If IsNothing(Me.InStdElm) Then
                    Return False
                End If
                If Me.InStdElm.StatePosList.Count = 0 Then
                    Return False
                End If

                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)
                With recMdl.TransPosList
                    For i As Integer = 0 To .Count - 1
                        Dim recPosDir As CLine = CType(.GetElm(i), CLine)

                        If Not IsNothing(recPosDir.PosAreaFrom) And Not IsNothing(recPosDir.PosAreaTo) Then
                            If Not recPosDir.PosAreaTo.Equals(Me) Then
                                If recPosDir.PosAreaTo.ChkPosExistInParent(Me) AndAlso Not recPosDir.PosAreaFrom.ChkPosExistInParent(Me) Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End With
                Return False
            End Function
            ''' <summary>
            ''' Applies only to markers; normal states pass at once. A marker may not have both
            ''' incoming and outgoing lines. A start marker, which has no incoming lines, may have
            ''' at most one outgoing line and must be the first in its group. An end marker inside a
            ''' parent state must be entered only from sources that report that parent through
            ''' ChkPosExistInParent. All errors are recorded before returning.
            ''' </summary>
            Friend Function ChkOriginState(ByRef r_recPosOrigin As CElmState, ByVal v_oChkCtrl As CChk) As Boolean
                Dim bIsOk As Boolean = True
                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)
                If Me.StateKind = CElmState.EStateKind.NORMAL Then
                    Return True
                End If
                If Me.PosDirInList.Count > 0 And Me.PosDirOutList.Count > 0 Then
                    v_oChkCtrl.AddErrMsg(recMdl, CCodeGenMsgRes.INPUT_ORIGIN_AND_OUTPUT_END_PNT)
                    bIsOk = False
                End If
                If Me.PosDirInList.Count = 0 Then
                    If (Me.PosDirOutList.Count > 1) Then
                        '遷移数の多い状態:, :状態からの遷移が2以上含まれる場合
                        v_oChkCtrl.AddErrMsg(recMdl, CCodeGenMsgRes.TOO_MANY_TRANS_FROM_ORIGIN)
                        bIsOk = False
                    Else
                        '始点がある場合
                        If IsNothing(r_recPosOrigin) Then
                            r_recPosOrigin = Me
                        Else
                            '複数の始点表記:, :複数の始点表記がある状態名称:
                            v_oChkCtrl.AddErrMsg(recMdl, CCodeGenMsgRes.TOO_MANY_ORIGIN)
                            bIsOk = False
                        End If
                    End If
                ElseIf Not IsNothing(Me.ParentPosArea) Then
                    For i As Integer = 0 To Me.PosDirInList.Count - 1
                        If Not CType(Me.PosDirInList.GetElm(i), CLine).PosAreaFrom.ChkPosExistInParent(Me.ParentPosArea) Then
                            v_oChkCtrl.AddErrMsg(recMdl, CCodeGenMsgRes.ILLEGAL_END_PNT)
                            bIsOk = False
                        End If
                    Next
                End If
                Return bIsOk
            End Function

            ''' <summary>
            ''' Normal states show their process as an image, plus the title and a tooltip. Markers
            ''' show "S" or "E" in a double-framed shape, and the model Area is resized to the
            ''' display item's size, so their saved size follows the view.
            ''' </summary>
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()
                With CType(Me.DispItem, CLogicStdViewItem.CItemState)
                    Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)
                    .LabelTxt = ""
                    Select Case Me.StateKind
                        Case CElmState.EStateKind.NORMAL
                            '状態内容
                            .ExpClear()
                            If Me.ProcExp.HasValidElm Then
                                Dim oExpViewItem As New CActionBase.CViewItem
                                Me.ProcExp.SetExpImgToBlkItem(oExpViewItem, False)
                                .ExpSet(oExpViewItem)
                            End If

                            .Txt = Me.Title
                            .ToolTipText = Me.MakeFormatedDscn() & .LabelTxt
                        Case CElmState.EStateKind.ORIGIN
                            .Txt = "S"
                        Case CElmState.EStateKind.RESTART
                            .Txt = "E"
                    End Select

                    If Me.StateKind = CElmState.EStateKind.NORMAL Then
                        .Shape = BoxView.CElmBox.ShapeMode.Oval
                        .BgColor = Me.pGetBgColor()
                    Else
                        .Shape = BoxView.CElmBox.ShapeMode.SIDE_ARC
                        .IsDoubleFrame = True
                        If Me.StateKind = CElmState.EStateKind.ORIGIN Then
                            .BgColor = CCommon.GetColor("d1e8ff")
                        Else
                            .BgColor = CCommon.GetColor("ffe8d1")
                        End If
                        Me.Area = New Rectangle(Me.Area.Location, .Size)

                    End If
                End With
            End Sub

            ''' <summary>
            ''' The palette is filled lazily once. The color is chosen by nesting level and wraps
            ''' every five levels, so level 7 uses slot 2.
            ''' </summary>
            Private Function pGetBgColor() As Color
                If Not ms_bColorInit Then
                    ms_oaBgColors(0) = CCommon.GetColor("ffffbc")
                    ms_oaBgColors(1) = CCommon.GetColor("ffd6d6")
                    ms_oaBgColors(2) = CCommon.GetColor("ccffcc")
                    ms_oaBgColors(3) = CCommon.GetColor("eddbff")
                    ms_oaBgColors(4) = CCommon.GetColor("e5ffff")
                    ms_bColorInit = True
                End If
                Dim iNestedLevel As Integer = pGetNestedLevel()
                If iNestedLevel >= 5 Then
                    iNestedLevel = iNestedLevel Mod 5
                End If
                Return ms_oaBgColors(iNestedLevel)
            End Function


            ''' <summary>
            ''' The kind is saved as its integer value, and the entry process as a child group.
            ''' </summary>
            Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
                MyBase.SetInfoToNode(v_ndGroup)
                With v_ndGroup
                    .AddData("STATE_KIND", CInt(Me.m_eStateKind))
                    Me.m_recProcExp.SetInfoToNode(.AddGroup("PROC_EXP"))
                End With
            End Sub

            ''' <summary>
            ''' A missing STATE_KIND keeps the NORMAL default. Data without a PROC_EXP group is read
            ''' as plain code from CODE. Marker descriptions are then reset to the fixed text.
            ''' </summary>
            Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
                MyBase.GetInfoByNode(v_ndGroup)
                With v_ndGroup
                    If .ChildExists("STATE_KIND") Then
                        Me.m_eStateKind = CType(CInt(.GetChildVal("STATE_KIND")), CElmState.EStateKind)
                    End If
                    If .ChildExists("PROC_EXP") Then
                        'v1.7.0.0 から
                        Me.m_recProcExp.GetInfoByNode(CType(.GetChild("PROC_EXP"), CXml.NodeTree))
                    Else
                        Me.m_recProcExp.ImportCode(.GetChildVal("CODE"))
                    End If
                End With
                If Me.StateKind <> EStateKind.NORMAL Then
                    Me.Dscn = Me.Dscn
                End If
            End Sub

            ''' <summary>
            ''' Needs ParentRec to be the owning chart, which CLogicState.SetMdlLink sets through
            ''' SetParent before calling this.
            ''' </summary>
            Public Overrides Sub SetMdlLink()
                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)

                With Me.m_recProcExp
                    .SetMdlLink()
                    .SetParentBehaviorInfoWithChild(recMdl.ParentBehaviorInfo)
                End With
            End Sub

            '他要(更新途中セーブデータ)と比較して異なっているか判定する
            Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
                If MyBase.HasDiff(v_mdlData) Then
                    Return True
                End If
                With CType(v_mdlData, CElmState)
                    ' Besides the base data, a change of kind or of the entry process counts as a
                    ' difference.
                    If Me.m_eStateKind <> .m_eStateKind Then
                        Return True
                    End If
                    If Me.m_recProcExp.HasDiff(.m_recProcExp) Then
                        Return True
                    End If
                End With
                Return False
            End Function

            'データを同じにする
            Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
                ' Copies into the argument, cloning the process so the two states do not share one
                ' expression. Group links and counter info are not copied, because MakeStdElm and
                ' MakeCounterInfo derive them.
                MyBase.Copy(v_mdlData)
                With CType(v_mdlData, CElmState)
                    .m_eStateKind = Me.m_eStateKind
                    .m_recProcExp = CType(Me.m_recProcExp.Clone, CLogicElement)
                End With
            End Sub

            '自身の出線一覧から条件判定用の遷移順序で並べた要素を返す
            Public Function GetTransByCondOrder(ByVal v_iOrder As Integer) As CElmTrans
                ' With one outgoing line, the order number is ignored, since new transitions start
                ' at -1. Otherwise an exact CondOrder match is required, and Nothing is returned
                ' when none matches.
                With Me.PosDirOutList
                    If .Count = 1 Then
                        '出線が１つの場合は順序判定は行わない
                        Return CType(.GetElm(0), CElmTrans)
                    End If
                    For i As Integer = 0 To .Count - 1
                        Dim oTrans As CElmTrans = CType(.GetElm(i), CElmTrans)
                        If oTrans.CondOrder = v_iOrder Then
                            Return oTrans
                        End If
                    Next
                End With
                Return Nothing
            End Function

            Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
                Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                    Me.m_recProcExp.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            End Function

            Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
                Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                    Me.m_recProcExp.ReplaceMdlInfo(v_sSearch, v_sReplace)
            End Function

            '変数や定数などの名称置換を行う
            Public Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
                Return Me.m_recProcExp.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep)
            End Function
            Public Function ReplaceValGrpOnDt(ByVal v_recDt As CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
                Return Me.m_recProcExp.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf)
            End Function


            'ソースコードにする
            Public Function MakeCode() As String
                ' The case body runs in this order: counter increment, entry process, an
                ' if/else-if chain over outgoing transitions by CondOrder 0, 1, 2, and so on,
                ' counter-judgement rewriting, and finally the nested group's switch.
                Dim sCode As String = ""

                If Not (Me.m_oCntrInfo Is Nothing) Then
                    With Me.m_oCntrInfo
                        If .HasCntrOprt Then
                            sCode = .CntUpOprt & vbCrLf
                        End If
                    End With
                End If
                Dim sProc As String = Me.m_recProcExp.MakeCode()
                If sProc.Length > 0 Then
                    sCode &= sProc & vbCrLf
                End If

                Dim oIf As New IfModule

                For j As Integer = 0 To Me.PosDirOutList.Count - 1
                    Dim oTrans As CElmTrans = Me.GetTransByCondOrder(j)
                    If Not IsNothing(oTrans.PosAreaTo) Then
                        Dim sCntrInit As String = ""
                        ' The counter reset is passed into each transition's code. Self-loops drop
                        ' it, because CElmTrans.MakeCode returns before appending it.
                        If Not (Me.m_oCntrInfo Is Nothing) AndAlso Me.m_oCntrInfo.HasCntrOprt Then
                            sCntrInit = Me.m_oCntrInfo.CntrInitOprt
                        End If
                        Dim sTransProc As String = ""
                        Dim sCond As String = ""
                        sTransProc = oTrans.MakeCode(sCntrInit)
                        sCond = oTrans.CondProcElm.Cond.MakeCode()

                        'v2.1.0.0 コード拡張対応処理;最後の条件がelseとなるようif-else生成に変更　1/2
                        oIf.AddIfElse(sCond, sTransProc)
                        ' An empty condition becomes the final else, and later orders are not
                        ' emitted. Example: order 0 "x > 0" and order 1 with no condition yield
                        ' one if branch and one else branch.
                        If sCond.Trim.Length = 0 Then
                            'elseを書く
                            Exit For
                        End If
                    End If
                Next

                sCode &= oIf.GetCode()

                If Not (Me.m_oCntrInfo Is Nothing) AndAlso Me.m_oCntrInfo.HasCntrOprt Then
                    ' Counter-judgement operators are rewritten over the whole case body,
                    ' including the transition conditions just added.
                    sCode = Me.m_oCntrInfo.ReplaceCntJudgeOprt(sCode)
                End If

                ' The nested switch follows the transition checks, so the child states are
                ' evaluated in the same pass as the parent's transitions.
                If Not (Me.InStdElm Is Nothing) Then
                    If sCode.Length > 0 Then
                        sCode &= vbCrLf
                    End If
                    sCode &= Me.InStdElm.MakeCode()
                End If

                Return sCode
            End Function
            ''' <summary>
            ''' Counter usage is detected from the entry process and from each outgoing transition's
            ''' condition and process. MakeInfo runs only when a counter is found, using the state's
            ''' unuppercased joined name as its base.
            ''' </summary>
            Public Sub MakeCounterInfo(ByVal v_oMdlCtrl As CCtlr, ByVal v_bIsJavaLike As Boolean)
                Me.m_oCntrInfo = New CMdlEffector.CntrInfo
                With Me.m_oCntrInfo
                    .AddCode(Me.ProcExp.MakeCode)
                    For Each rec As CElmTrans In Me.PosDirOutList
                        .AddCode(rec.CondProcElm.Cond.MakeCode)
                        .AddCode(rec.CondProcElm.ProcExp.MakeCode)
                    Next
                    If .ChkCounterExists Then
                        .MakeInfo(Me.StateVarNmForCode, v_oMdlCtrl, v_bIsJavaLike)
                    End If
                End With
            End Sub

            Public Overrides Function CreateEditForm() As FBaseEdit
                Return Nothing
            End Function

            Friend Shared Function GetNewRec() As CBaseElm
                Return New CElmState
            End Function

            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As CTreeNode)
                v_oRootNode.AddChild(CWordResLogics.Inst.ELM_NM_LOGIC_STATE_STATE, "")
                v_oRootNode.AddChild("", "")
                MyBase.pSetDscnTree(v_oRootNode)
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return GetNewRec()
            End Function

            Private Sub New()
                MyBase.New()
                m_sMdlDscn = CWordResLogics.Inst.ELM_NM_LOGIC_STATE_STATE
                m_recProcExp = CType(CLogicElement.GetNewRec, CLogicElement)
                m_recExpForEdit = New CStateExp
                Me.EditAreaIsMaxized = False
            End Sub

            ''' <summary>
            ''' Editing wrapper that lets a state be opened in the expression editor; MyState points
            ''' back to the edited state.
            ''' </summary>
            Public Class CStateExp
                Inherits CActionBase

                Private m_recMyState As CElmState

                Public Property MyState() As CElmState
                    Get
                        Return Me.m_recMyState
                    End Get
                    Set(ByVal v_recState As CElmState)
                        Me.m_recMyState = v_recState
                    End Set
                End Property

                Public Overrides Function CreateEditCtrl() As TActionBase
                    Return New TExpStateElm
                End Function
                Public Overrides ReadOnly Property ExpSymbol() As String
                    Get
                        Return "State"
                    End Get
                End Property

                Protected Overrides Function pCreateClone() As CBaseElm
                    Return New CStateExp
                End Function

            End Class

            ''' <summary>
            ''' The back-reference and behavior info are refreshed on each call, so the shared
            ''' wrapper reflects the current state and behavior.
            ''' </summary>
            Public Function GetExpForEdit() As CActionBase
                With Me.m_recExpForEdit
                    .MyState = Me
                    .ParentBehaviorInfo = Me.m_recProcExp.ParentBehaviorInfo
                End With
                Return Me.m_recExpForEdit
            End Function
        End Class

        '状態遷移図内で用いる遷移一覧
        Public Class CElmTransList
            Inherits CLineList
            'Log出力
            Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Std.Acs.State.Trans.Acs")

            Public Overrides Function ChkModelDiffForMultiLang(ByVal v_acsTargetList As Mdl.CBaseList, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
                '別言語モデルとの差分を判定する
                Dim iErrs As Integer = 0

                With v_acsTargetList
                    ' A different number of transitions counts as one difference and stops the
                    ' comparison. Otherwise transitions are compared pairwise by index, adding one
                    ' difference per mismatch. Example: 3 against 4 transitions returns 1.
                    If Me.m_lstMdlList.Count <> .Count Then
                        v_lstInfoList.AddInfo(v_mdlViewData, "Diff in Transition List", v_mdlViewData)
                        iErrs += 1
                        Return iErrs
                    End If
                    For i As Integer = 0 To Me.Count - 1
                        Dim recWork As CBaseElm = Me.GetElm(i)
                        Dim recTarget As CBaseElm = .GetElm(i)
                        If recWork.HasDiff(recTarget) Then
                            v_lstInfoList.AddInfo(recWork, "Diff", v_mdlViewData)
                            iErrs += 1
                        End If
                    Next
                End With
                Return iErrs
            End Function

            'データ追加用の関数をオーバーライドする
            Protected Overrides Function pGetNewRec() As CBaseElm
                ' As with states, the list's parent must be the chart. The behavior info is set
                ' before the defaults so the condition can use the behavior's local variables.
                Dim recTrans As CElmTrans = CType(CElmTrans.GetNewRec, CElmTrans)
                recTrans.ParentList = Me
                recTrans.ParentRec = Me.ParentRec()

                Dim recMdl As CLogicState = CType(recTrans.ParentRec, CLogicState)
                '条件用処理も親のローカル変数を使用するため,ローカル変数を使用するための要素を設定
                recTrans.CondProcElm.SetParentBehaviorInfoWithChild(recMdl.ParentBehaviorInfo)
                recTrans.CondProcElm.SetDefaultInfo()
                Return recTrans
            End Function
        End Class

        '状態遷移要素
        Public Class CElmTrans
            Inherits CLine
            'Log出力
            Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.Std.Acs.State.Trans")

            '遷移順序
            Private m_iCondOrder As Integer = -1

            '遷移条件と処理
            Private m_recCondProc As CTransExp

            Public ReadOnly Property CondProcElm() As CTransExp
                Get
                    Return Me.m_recCondProc
                End Get
            End Property

            '条件判定順序
            Public Property CondOrder() As Integer
                Get
                    ' Zero-based order in which the state's outgoing transitions are tested. A new
                    ' transition starts at -1, and the view shows the order plus one.
                    Return m_iCondOrder
                End Get
                Set(ByVal value As Integer)
                    m_iCondOrder = value
                End Set
            End Property

            '自身が所属する標準要素
            Private m_recParentStdElm As CStateGrp = Nothing
            ''' <summary>
            ''' Group of the transition's source state, set by CStateGrp.AddPos during MakeStdElm
            ''' and read when building code.
            ''' </summary>
            Public Property ParentStdElm() As CStateGrp
                Get
                    Return Me.m_recParentStdElm
                End Get
                Set(ByVal v_recParent As CStateGrp)
                    Me.m_recParentStdElm = v_recParent
                End Set
            End Property

            Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
                Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                    Me.m_recCondProc.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            End Function

            Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
                Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                    Me.m_recCondProc.ReplaceMdlInfo(v_sSearch, v_sReplace)
            End Function

            '変数や定数などの名称置換を行う
            Public Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
                Return Me.m_recCondProc.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep)
            End Function
            Public Function ReplaceValGrpOnDt(ByVal v_recDt As CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
                Return Me.m_recCondProc.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf)
            End Function

            ''' <summary>
            ''' Refreshes the code memo first, then the line style and finally the endpoint
            ''' geometry.
            ''' </summary>
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()
                Me.CodeUpdate()
                Me.ReflectLineKind()
                Me.DispItemAsLine.PointUpdate()
            End Sub

            ''' <summary>
            ''' The related memo must be a transition-code item. It shows the condition/process as a
            ''' table, and NoHitCheck is set when the transition generates no code.
            ''' </summary>
            Public Sub CodeUpdate()
                Dim itemTransCode As CLogicStdViewItem.CItemTransCode = CType(Me.GetRelMemo(), CLogicStdViewItem.CItemTransCode)
                With Me.CondProcElm
                    itemTransCode.TblItem = .MakeTblItemIfTbl
                    If .MakeCode().Length > 0 Then
                        itemTransCode.NoHitCheck = False
                    Else
                        itemTransCode.NoHitCheck = True
                    End If
                End With
            End Sub

            'ソースコードにする
            Public Function MakeCode(ByVal v_sAddCode As String) As String
                ' Without a target, no code is produced. A self-loop emits only its process,
                ' without the counter reset or a state assignment. Otherwise the result is the
                ' process, the extra code and then the state assignments, joined by line breaks.
                If IsNothing(Me.PosAreaTo) Then
                    Return ""
                End If

                Dim sCode As String = ""
                sCode = Me.m_recCondProc.ProcExp.MakeCode()
                If Me.HasSameFromTo() Then
                    '同じ状態へのトランジションの場合
                    Return sCode
                End If
                If v_sAddCode.Length > 0 Then
                    If sCode.Length > 0 Then
                        sCode &= vbCrLf
                    End If
                    sCode &= v_sAddCode
                End If
                If sCode.Length > 0 Then
                    sCode &= vbCrLf
                End If

                sCode &= Me.pMakeTransOprt()
                Return sCode
            End Function

            Private Function pMakeTransOprt() As String
                If IsNothing(Me.PosAreaTo) Then
                    Return ""
                End If

                ' Both endpoints are turned into ancestor chains, root first. The first depth at
                ' which they differ is the first group whose variable must change. When no
                ' difference is found, iSameParentPos ends at the target chain's length.
                Dim aclsBfStateList As CList = Me.pMakeUprStateList(Me.PosAreaFrom)
                Dim aclsAfStateList As CList = Me.pMakeUprStateList(Me.PosAreaTo)
                Dim iSameParentPos As Integer
                With aclsAfStateList
                    For iSameParentPos = 0 To .Count - 1
                        Dim recBefPosArea As CElmState = CType(aclsBfStateList.Item(iSameParentPos), CElmState)
                        Dim recAftPosArea As CElmState = CType(aclsAfStateList.Item(iSameParentPos), CElmState)
                        If Not recBefPosArea.Equals(recAftPosArea) Then
                            Exit For
                        End If
                    Next
                End With
                Dim sNextState As String = ""

                With aclsAfStateList
                    ' Assigns each level of the target chain from the first differing depth down,
                    ' so entering a nested state also sets every enclosing group variable on the
                    ' way. Example: from B inside A to top-level C yields only the top-level
                    ' assignment to C. From B to D, both inside A, yields only A's group
                    ' assignment to D.
                    For i As Integer = iSameParentPos To .Count - 1
                        If i > iSameParentPos Then
                            sNextState &= vbCrLf
                        End If
                        Dim recAftPosArea As CElmState = CType(aclsAfStateList.Item(i), CElmState)
                        With recAftPosArea.ParentStdElm
                            ' A transition into an end marker sets its group back to that group's
                            ' start marker instead of to the marker itself.
                            If recAftPosArea.StateKind = CElmState.EStateKind.RESTART Then
                                sNextState &= .GetStateToCode(.StateOrigin)
                            Else
                                sNextState &= .GetStateToCode(recAftPosArea)
                            End If
                        End With
                    Next
                    Dim recToState As CElmState = CType(Me.PosAreaTo, CElmState)
                    ' If the target contains child states, their group also starts at its start
                    ' marker. Example: entering state E also assigns E's nested variable its start
                    ' constant.
                    If Not (recToState.InStdElm Is Nothing) Then
                        With recToState.InStdElm
                            If Not (.StateOrigin Is Nothing) Then
                                If sNextState.Length > 0 Then
                                    sNextState &= vbCrLf
                                End If
                                sNextState &= .GetStateToCode(.StateOrigin)
                            End If
                        End With
                    End If
                End With

                Return sNextState
            End Function

            ''' <summary>
            ''' Walks ParentPosArea upward, inserting each level at the front, so index 0 is the
            ''' top-level ancestor and the last item is the given state.
            ''' </summary>
            Private Function pMakeUprStateList(ByVal v_recState As Pos.CRect) As CList
                Dim aclsState As New CList
                Dim recState As Pos.CRect = v_recState
                While Not IsNothing(recState)
                    aclsState.InsertFirst(recState)
                    recState = recState.ParentPosArea
                End While
                Return aclsState
            End Function

            ''' <summary>
            ''' Saves the order number and the condition/process group; the line geometry is written
            ''' by the base class.
            ''' </summary>
            Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
                MyBase.SetInfoToNode(v_ndGroup)
                With v_ndGroup
                    .AddData("COND_ORDER", m_iCondOrder)
                    CType(Me.m_recCondProc, CActionCondProc).SetInfoToNode(.AddGroup("COND_PROC_ELM"))
                End With
            End Sub

            Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
                MyBase.GetInfoByNode(v_ndGroup)
                With v_ndGroup
                    ' Older data has no COND_PROC_ELM group and stores the condition and process
                    ' as plain code under COND_CODE and PROC_CODE.
                    Me.m_iCondOrder = Me.pChgInt(.GetChildVal("COND_ORDER"))
                    If .ChildExists("COND_PROC_ELM") Then
                        'v1.7.0.0以降
                        CType(Me.m_recCondProc, CActionCondProc).GetInfoByNode(CType(.GetChild("COND_PROC_ELM"), CXml.NodeTree))
                    Else
                        'v1.7.0.0より前 互換用
                        Me.m_recCondProc.Cond.CondExp.ImportCode(.GetChildVal("COND_CODE"))
                        Me.m_recCondProc.ProcExp.ImportCode(.GetChildVal("PROC_CODE"))
                    End If
                    ' When the loaded flag is false, the memo is moved to its default position and
                    ' then treated as explicitly placed.
                    If Not Me.HasMemoAnyPos Then
                        Me.SetDefMemoPos()
                        Me.HasMemoAnyPos = True
                    End If
                End With
            End Sub

            ''' <summary>
            ''' Needs the chart as ParentRec so the condition/process can be linked to the chart's
            ''' behavior info.
            ''' </summary>
            Public Overrides Sub SetMdlLink()
                Dim recMdl As CLogicState = CType(Me.ParentRec, CLogicState)
                With Me.m_recCondProc
                    .SetMdlLink()
                    .SetParentBehaviorInfoWithChild(recMdl.ParentBehaviorInfo)
                End With
            End Sub

            '他要(更新途中セーブデータ)と比較して異なっているか判定する
            Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
                If MyBase.HasDiff(v_mdlData) Then
                    Return True
                End If
                With CType(v_mdlData, CElmTrans)
                    ' Condition/process differences are ignored while CMainCtrl.NoCodeDiffChk is
                    ' set, but an order change is still a difference.
                    If Not CMainCtrl.NoCodeDiffChk AndAlso .m_recCondProc.HasDiff(Me.m_recCondProc) Then
                        Return True
                    End If
                    If .m_iCondOrder <> Me.m_iCondOrder Then
                        Return True
                    End If
                End With
                Return False
            End Function

            'データを同じにする
            Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
                ' Copies into the argument and clones the condition/process so the two transitions
                ' do not share it.
                MyBase.Copy(v_mdlData)
                With CType(v_mdlData, CElmTrans)
                    .m_iCondOrder = Me.m_iCondOrder
                    .m_recCondProc = CType(Me.m_recCondProc.Clone, CTransExp)
                End With
            End Sub

            Public Overrides Function CreateEditForm() As FBaseEdit
                Return Nothing
            End Function

            Friend Shared Function GetNewRec() As CBaseElm
                Return New CElmTrans
            End Function

            ''' <summary>
            ''' Lists the element type, then "From -&gt; To" using state titles; a missing endpoint
            ''' shows as an empty title.
            ''' </summary>
            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As CTreeNode)
                v_oRootNode.AddChild(CWordResLogics.Inst.ELM_NM_LOGIC_STATE_TRANS, "")
                Dim sPosAreaFromNm As String = ""
                Dim sPosAreaToNm As String = ""
                If Not IsNothing(PosAreaFrom) Then
                    sPosAreaFromNm = PosAreaFrom.Title
                End If
                If Not IsNothing(PosAreaTo) Then
                    sPosAreaToNm = PosAreaTo.Title
                End If
                Dim sTransNm As String = sPosAreaFromNm & " -> " & sPosAreaToNm
                v_oRootNode.AddChild("", sTransNm)
                v_oRootNode.AddChild("", "")
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return GetNewRec()
            End Function

            Private Sub New()
                MyBase.New()
                m_sMdlDscn = CWordResLogics.Inst.ELM_NM_LOGIC_STATE_TRANS
                m_recCondProc = New CTransExp
                Me.HasMemoAnyPos = True
                Me.EditAreaIsMaxized = False
            End Sub

            ''' <summary>
            ''' Condition-and-process expression of a transition. It is drawn on a white background,
            ''' and its symbol is hidden.
            ''' </summary>
            Public Class CTransExp
                Inherits CActionCondProc

                Public Overrides ReadOnly Property ExpSymbol() As String
                    Get
                        Return "Transition"
                    End Get
                End Property

                Public Overrides Function GetViewBgColor() As System.Drawing.Color
                    Return Color.White
                End Function

                ''' <summary>
                ''' Uses the transition-chart font and makes the first cell of each of the two rows
                ''' semi-transparent with value 128, so the line stays visible under the table.
                ''' </summary>
                Public Overrides Function MakeTblItem(ByVal v_oModTblSize As Mdl.Sb.CTblSize) As BoxView.CElmTableImg
                    Dim oTblItem As CElmTableImg = MyBase.MakeTblItem(v_oModTblSize)
                    oTblItem.Font = CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.CHRT_STATE_TRANS)
                    Dim avBgColor(,) As Object = {{CCommon.GetColorWithTP(oTblItem.GetCellColor(0, 0), 128)}, _
                                                  {CCommon.GetColorWithTP(oTblItem.GetCellColor(1, 0), 128)}}
                    oTblItem.SetColorTbl(avBgColor)
                    Return oTblItem
                End Function
                Protected Overrides Function pCreateClone() As CBaseElm
                    Return New CTransExp
                End Function

                Public Sub New()
                    MyBase.New()
                    Me.m_bNoSymbolView = True
                End Sub
            End Class
        End Class

    End Class
End Namespace
