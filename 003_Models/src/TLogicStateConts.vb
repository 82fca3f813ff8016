' Chart editor panel for a logic state diagram, built on TPnlComChart's box view: states are
' blocks, transitions are arrows, and memo boxes can sit alongside them. Base-class events such as
' block and arrow add, double-click, right-click, move, delete and clipboard keys go to handlers
' that update three things together: the CLogicState model in DataInfo, the view items in
' pnlBoxView, and the undo history. When a state has two or more outgoing transitions, each of
' them gets a small numbered combo box whose selection is the transition's CondOrder; these combos
' are rebuilt or moved whenever links, scale or transitions change. Edit panels and memo forms
' open through the parent control given to SetParentCtrl, and closing them writes panel geometry
' and code changes back into the model.
Imports Util
Imports System.Windows.Forms
Imports BoxView
Imports Models.Logics.Exp
Imports Models.Logics.Exp.CLogicState
Imports Models.CMainCtrl

Partial Public Class TLogicStateConts
    Inherits TPnlComChart

    ''' <summary>
    ''' Undo/redo kinds. Each is stored as a key string holding its numeric value, via CStr or CInt
    ''' of the enum, and turned back with CInt in pUndoOprt and pRedoOprt.
    ''' </summary>
    Private Enum EUndoId
        ADD
        DEL
        MOVE
        ZORDER
        CODE
        COND_ORDER
    End Enum

    ''' <summary>
    ''' Undo payload for CODE and COND_ORDER entries. Pos is the live model item that gets changed
    ''' back. BefPos and NewPos hold clones for code undo. BefCondOrder and NewCondOrder hold the
    ''' 0-based condition order before and after a combo selection, with -1 meaning unset.
    ''' </summary>
    Private Class CUndoInfo
        Public Pos As Models.Mdl.Pos.CFigure

        Public Kind As EUndoId
        Public MoveInfo As Object

        Public BefCondOrder As Integer = -1
        Public BefPos As Models.Mdl.Pos.CFigure

        Public NewCondOrder As Integer = -1
        Public NewPos As Models.Mdl.Pos.CFigure

    End Class

    ''' <summary>
    ''' Keys for the transition context menu. ARW_SHAPE is the header of the shape submenu and is
    ''' added without an event; the other four set the arrow's LineKind in
    ''' m_mnuState_AddedMenuClick2.
    ''' </summary>
    Public Enum EArwShapeMenu
        ARW_SHAPE
        ARW_SHAPE_DEF
        ARW_SHAPE_STRAIGHT
        ARW_SHAPE_TWO_LINES
        ARW_SHAPE_THREE_LINES
    End Enum

    ''' <summary>
    ''' Chart tool modes. The EditMode setter maps them to the box view's modes, so State and Start
    ''' both draw blocks and differ only through ItemCreator.IsStartMaking.
    ''' </summary>
    Public Enum EChartEditMode
        Fix
        Move
        State
        Trans
        Start
        Memo
    End Enum

    ''' <summary>
    ''' Trace logger; the menu and combo handlers write TRACE_IN and TRACE_OUT entries through it.
    ''' </summary>
    Private m_oLogger As Util.CLogMgr.Logger = GetLogger("MdlMake.Worker.Logic.Std.Make")

    ''' <summary>
    ''' Context menus for a transition, a state, a selected group and the empty panel. Each handler
    ''' reads the clicked item back from LinkData, or the click point from RealPos; the right-click
    ''' handlers set both just before ShowMenu.
    ''' </summary>
    Private WithEvents m_mnuTrans As New CComMnu
    Private WithEvents m_mnuState As New CComMnu
    Private WithEvents m_mnuGrp As New CComMnu
    Private WithEvents m_mnuPanel As New CMnuStatePnl

    ''' <summary>
    ''' Starts in Fix. Change it through the EditMode property so the box view mode and
    ''' IsStartMaking stay in step.
    ''' </summary>
    Private m_eEditMode As EChartEditMode = EChartEditMode.Fix

    '親への呼び出しに使用
    Private m_oParentCtrl As TActionBase

    ''' <summary>
    ''' ItemAddedByMenu carries the new state after the panel menu or a state menu adds one;
    ''' EditModeChangedByMenu carries the mode after the panel menu switches it.
    ''' </summary>
    Public Event ItemAddedByMenu(ByVal v_recPos As Mdl.Pos.CFigure)
    Public Event EditModeChangedByMenu(ByVal v_eEditMode As EChartEditMode)

    ''' <summary>
    ''' Typed view of the base DataInfo. The EditMode setter checks it for Nothing; every other
    ''' member uses it without a check.
    ''' </summary>
    Private ReadOnly Property pDataInfo() As CLogicState
        Get
            Return DataInfo
        End Get
    End Property

    ''' <summary>
    ''' Stores the control that shows edit panels and memo forms. It must be set before
    ''' pViewItemEditForm or pViewItemEditFormMemo runs, because both dereference it without a
    ''' check.
    ''' </summary>
    Public Sub SetParentCtrl(ByVal v_oCtrl As TActionBase)
        m_oParentCtrl = v_oCtrl

    End Sub

    ''' <summary>
    ''' Keys for the state context menu. STATE_ADD is the parent entry; TO_RIGHT and TO_DOWN tell
    ''' pAddNewStateWithTrans which side of the clicked state gets the new one.
    ''' </summary>
    Public Enum EStateAddDir
        STATE_ADD       'デフォルト状態遷移を作ったことを意味する
        TO_RIGHT
        TO_DOWN
    End Enum

    Public Overloads Property EditMode() As EChartEditMode
        Get
            Return m_eEditMode

        End Get
        Set(ByVal value As EChartEditMode)
            ' Setting a mode sets IsStartMaking to True only for Start and to False for every
            ' other mode; with no model attached, that flag is skipped. Memo is reachable only by
            ' setting this property, since the panel menu offers no memo mode.
            m_eEditMode = value
            With pnlBoxView
                Select Case m_eEditMode
                    Case EChartEditMode.Fix
                        .EditMode = TField.EEditMode.Fix

                    Case EChartEditMode.Move
                        .EditMode = TField.EEditMode.Move

                    Case EChartEditMode.State
                        .EditMode = TField.EEditMode.Block

                    Case EChartEditMode.Start
                        .EditMode = TField.EEditMode.Block

                    Case EChartEditMode.Trans
                        .EditMode = TField.EEditMode.ArwLine

                    Case EChartEditMode.Memo
                        .EditMode = TField.EEditMode.Memo

                End Select
            End With

            If Not pDataInfo Is Nothing Then
                If m_eEditMode = EChartEditMode.Start Then
                    pDataInfo.ItemCreator.IsStartMaking = True

                Else
                    pDataInfo.ItemCreator.IsStartMaking = False

                End If
            End If
        End Set
    End Property

#Region "チャート操作に関する定数及び関数"
    ''' <summary>
    ''' Moves every existing condition-order combo next to its arrow and skips transitions without
    ''' one. It does the same work as the ScaleChanged handler, made public for callers outside the
    ''' panel.
    ''' </summary>
    Public Sub UpdateComboPos()
        With pDataInfo.TransPosList
            For ii_ As Integer = 0 To .Count - 1
                Dim lpos_ As CElmTrans = .GetElm(ii_)
                If Not IsNothing(lpos_.TmpCmb) Then
                    pUpdateComboPos(lpos_)
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Supplies the empty record the base class fills when a block is drawn; the panel's insert
    ''' menu uses it too. It returns a memo record in Memo mode and a new state from StatePosList
    ''' otherwise.
    ''' </summary>
    Protected Overrides Function pMakeNewPosArea() As Mdl.Pos.CRect
        If Me.EditMode = EChartEditMode.Memo Then
            Return Mdl.CSubChrtMemoInf.GetNewRec()

        Else
            Return pDataInfo.StatePosList.GetNewRec()

        End If
    End Function

    ''' <summary>
    ''' A transition drawn on the chart starts as a new record from TransPosList.
    ''' </summary>
    Protected Overrides Function pMakeNewPosDir() As Mdl.Pos.CLine
        Return pDataInfo.TransPosList.GetNewRec()
    End Function
#End Region

#Region "初期化および設定"
    ''' <summary>
    ''' Builds the three item menus. The state menu nests Right and Down under an "add state" entry.
    ''' The transition menu nests four line shapes under a header that raises no event. The group
    ''' menu has no Edit entry. Overlap checking on the view uses NO_CONTAIN mode.
    ''' </summary>
    Public Overrides Sub Init()
        MyBase.Init()

        Dim lResStMsg_ As CStdMsgRes = CStdMsgRes.Inst

        pnlBoxView.OverlapChkMode = TField.EOverlapChkMode.NO_CONTAIN

        Dim lResMemMsg_ As CComWordRes = CComWordRes.Inst
        Dim lResWrd_ As Mdl.CWordRes = Mdl.CWordRes.Inst

        With m_mnuState
            .HasCut = True
            .HasCopyPaste = True

            Dim lsMenu_ As String

            lsMenu_ = CMsgMgr.MakeMsg(lResMemMsg_.ADD_SOME, CWordResLogics.Inst.ELM_NM_LOGIC_STATE_STATE, "", "")
            .AddMenu("", lsMenu_, EStateAddDir.STATE_ADD)

            .AddMenu(EStateAddDir.STATE_ADD, lResMemMsg_.DIR_RIGHT, EStateAddDir.TO_RIGHT)
            .AddMenu(EStateAddDir.STATE_ADD, lResMemMsg_.DIR_DOWN, EStateAddDir.TO_DOWN)

            .HasFrontBack = True

        End With

        With m_mnuTrans
            .HasCut = True
            .HasCopyPaste = True
            .HasFrontBack = True

            .AddNoEventMenu("", Mdl.CWordRes.Inst.ARW_DEF_SHAPE_MODE, EArwShapeMenu.ARW_SHAPE)

            .AddMenu(EArwShapeMenu.ARW_SHAPE, lResMemMsg_.DEFAULT_, EArwShapeMenu.ARW_SHAPE_DEF)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, lResMemMsg_.LINE_STRAIGHT, EArwShapeMenu.ARW_SHAPE_STRAIGHT)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, lResMemMsg_.LINE_TWO_LINES, EArwShapeMenu.ARW_SHAPE_TWO_LINES)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, lResMemMsg_.LINE_THREE_LINES, EArwShapeMenu.ARW_SHAPE_THREE_LINES)

        End With

        With m_mnuGrp
            .HasEdit = False
            .HasCut = True
            .HasCopyPaste = True

        End With

    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        CStdMsgRes.InitRes()

    End Sub

    ''' <summary>
    ''' Attaches the model, which must be a CLogicState because it is assigned to one without a
    ''' check. Block and arrow fonts are set on ItemMgr before MakeViewItemForEditor creates the
    ''' view items. Model records are then linked to their display items, and each state's combos
    ''' are built with reset False, so saved CondOrder values are shown rather than renumbered.
    ''' </summary>
    Public Overrides Sub SetInfo(ByVal v_recDataInfo As Mdl.CBaseElm)
        MyBase.SetInfo(v_recDataInfo)

        With pnlBoxView.ItemMgr
            .BaseBlkFont = CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.CHRT_STATE_STATE)
            .BaseArwFont = CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.CHRT_STATE_TRANS)

        End With

        Dim lDataInfo_ As CLogicState = v_recDataInfo

        With lDataInfo_
            pSetNewUnitMethod(.ItemCreator)

            .MakeViewItemForEditor(pnlBoxView.ItemMgr)

            Me.pLinkDisplayItem(.StatePosList, .TransPosList)

        End With

        With lDataInfo_.StatePosList
            For ii_ As Integer = 0 To .Count - 1
                pMakeComboToPosArea(.GetElm(ii_), False)

            Next

        End With

    End Sub

    ''' <summary>
    ''' Writes view state back into the model in this order: z-order, then position order, then the
    ''' memo areas of the transitions.
    ''' </summary>
    Public Overrides Sub GetInfo(ByVal v_recDataInfo As Mdl.CBaseElm)
        MyBase.GetInfo(v_recDataInfo)

        With CType(v_recDataInfo, CLogicState)
            Me.pReflectZOrder(.StatePosList, .TransPosList)
            Me.pResetPosOrder(.StatePosList, .TransPosList)

            .TransPosList.GetMemoAreaOfItem()

        End With
    End Sub

    Public Overrides Function ChkValid() As Boolean
        Return MyBase.ChkValid()
    End Function

    ''' <summary>
    ''' After the base shutdown, AbortEdit is called on every state and then on every transition of
    ''' the model.
    ''' </summary>
    Public Overrides Sub Term()
        MyBase.Term()

        With pDataInfo.StatePosList
            For ii_ As Integer = 0 To .Count - 1
                .GetElm(ii_).AbortEdit()

            Next

        End With

        With pDataInfo.TransPosList
            For ii_ As Integer = 0 To .Count - 1
                .GetElm(ii_).AbortEdit()

            Next

        End With

    End Sub
#End Region

#Region "部品の更新処理"
    ''' <summary>
    ''' After description titles change, every state view and then every transition view is redrawn.
    ''' </summary>
    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()

        With pDataInfo.StatePosList
            For ii_ As Integer = 0 To .Count - 1
                pUpdateItemView(.GetElm(ii_))

            Next

        End With

        With pDataInfo.TransPosList
            For ii_ As Integer = 0 To .Count - 1
                pUpdateItemView(.GetElm(ii_))

            Next

        End With

    End Sub
#End Region

#Region "編集機能に関わる処理"
#Region "編集パネル呼出し"
    ''' <summary>
    ''' Opens the state's expression from GetExpForEdit, with the state's Area as the default panel
    ''' rectangle.
    ''' </summary>
    Private Sub pViewStateEditForm(ByVal v_recState As CElmState)
        pViewItemEditForm(v_recState.GetExpForEdit, v_recState, v_recState.Area)

    End Sub

    Private Sub pViewTransEditForm(ByVal v_recTrans As CElmTrans)
        With v_recTrans
            ' Syncs the memo position with the arrow before it serves as the default panel
            ' rectangle.
            .SetMemoPosToPosDir()
            ' A transition with no generated condition code and no maximized panel gets a 100x50
            ' memo box at the same location; pViewItemEditForm then widens its own copy of that
            ' rectangle to at least 200x100.
            If .CondProcElm.MakeCode.Length = 0 AndAlso _
                    Not .EditAreaIsMaxized Then
                .MemoPos = New Rectangle(.MemoPos.Location, New Size(100, 50))

            End If

            pViewItemEditForm(.CondProcElm, v_recTrans, .MemoPos)

        End With
    End Sub

    ''' <summary>
    ''' Rectangle is a value type passed ByVal, so the 200x100 minimum applied here changes only the
    ''' local copy, not the item's Area or MemoPos. Example: a 100x50 memo box opens as a 200x100
    ''' panel while MemoPos stays 100x50.
    ''' </summary>
    Private Sub pViewItemEditForm(ByVal v_recExpElm As CActionBase, ByVal v_recPos As Mdl.Pos.CFigure, ByVal v_rctEditArea As Rectangle)
        With v_rctEditArea
            If .Width < 200 Then .Width = 200
            If .Height < 100 Then .Height = 100

        End With

        ' A saved, non-maximized panel rectangle replaces the default entirely, without the
        ' minimum size. When the panel is maximized, the default rectangle is passed along with
        ' the maximized flag.
        Dim lbIsMaxized_ As Boolean = v_recPos.EditAreaIsMaxized
        If Not lbIsMaxized_ AndAlso v_recPos.HasEditArea Then
            v_rctEditArea = v_recPos.EditArea

        End If

        m_oParentCtrl.ViewEditPanelOfExp(v_recExpElm, v_recPos, v_rctEditArea, lbIsMaxized_, True, False)
        ' Clears the chart selection once the panel has been asked to show.
        pnlBoxView.SelectItem(Nothing)
    End Sub
#End Region
#Region "備考"
    ''' <summary>
    ''' Removing and then adding keeps exactly one SubFormUpdated subscription however often a memo
    ''' is opened; RemoveHandler for a handler not yet added does nothing.
    ''' </summary>
    Private Sub pViewItemEditFormMemo(ByVal v_recPos As Mdl.Pos.CFigure)
        RemoveHandler m_oParentCtrl.SubFormUpdated, AddressOf pMemoFormUpdated
        AddHandler m_oParentCtrl.SubFormUpdated, AddressOf pMemoFormUpdated
        Me.pnlBoxView.SelectItem(Nothing)
        m_oParentCtrl.ViewSubForm(New FrmLogicExpMemo, v_recPos, Nothing)

    End Sub

    ''' <summary>
    ''' The form's data must be a CSubChrtMemoInf. Its values are pushed to the display object, and
    ''' the chart is repainted.
    ''' </summary>
    Private Sub pMemoFormUpdated(ByVal v_frm As FBaseEdit, ByVal v_oData As Object)
        CType(v_oData, Mdl.CSubChrtMemoInf).ReflectToDispObj()

        Me.pnlBoxView.Refresh()
    End Sub
#End Region

    ''' <summary>
    ''' Runs when an edit panel closes, with the model item as tag info. A floating panel's location
    ''' is converted to chart coordinates and stored with its size as EditArea. A panel docked Fill
    ''' only sets the maximized flag and leaves the last EditArea for the next floating open.
    ''' </summary>
    Public Overloads Sub EditViewClosed(ByVal v_recExpElm As CActionBase, ByVal v_pnlEdit As TActionEditPanel, ByVal v_oTagInfo As Object)
        Dim lPosInfo_ As Mdl.Pos.CFigure = v_oTagInfo

        With v_pnlEdit
            If .Dock <> DockStyle.Fill Then
                Dim lp As Point = pnlBoxView.GetRealPosWithScale(.Location)
                lPosInfo_.EditArea = New Rectangle(lp, .Size)
                lPosInfo_.EditAreaIsMaxized = False
            Else
                lPosInfo_.EditAreaIsMaxized = True
            End If

        End With

        ' An area is a state that may have been renamed, so its name is carried into code.
        ' Anything else is handled as a transition: its code is rebuilt, the arrow is redrawn with
        ' a temporary Graphics that is disposed at once, and auto sizing of related items is
        ' turned off before the refresh.
        If lPosInfo_.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            pUpdateStateNmInCode(lPosInfo_)

        Else
            With v_oTagInfo
                With CType(v_oTagInfo, CElmTrans)
                    .CodeUpdate()

                    Dim g_ As Graphics = Me.CreateGraphics
                    .DispItemAsLine.DrawUpdate(g_)
                    g_.Dispose()

                    .DispItemAsLine.SetRelItemsAutoSize(False)
                    pChartRefeshAndFocus()

                End With
            End With
        End If

        ' Both paths end by refreshing the edited item's view.
        pUpdateItemView(lPosInfo_)
    End Sub
#End Region

#Region "部品に対する操作"
#Region "追加・削除"
    ''' <summary>
    ''' The containing state is captured first so its view can be refreshed after the child is gone.
    ''' Links held by other states and transitions are cleared before the display item and then the
    ''' model record are removed.
    ''' </summary>
    Private Sub pDelState(ByVal v_recState As CElmState)
        Dim lPos_ As Mdl.Pos.CRect = v_recState.ParentPosArea

        With pDataInfo
            v_recState.ClearParentRefLink(.StatePosList, .TransPosList)
        End With

        pnlBoxView.RemoveItem(v_recState.DispItem)
        pDataInfo.DelState(v_recState)

        If Not IsNothing(lPos_) Then
            pUpdateItemView(lPos_)
        End If
    End Sub

    ''' <summary>
    ''' The source and containing states are captured before removal. After the transition leaves
    ''' TransPosList, the source's combos are rebuilt with reset True. pMakeComboToPosArea skips any
    ''' transition not in TransPosList and numbers the rest by their position in the source's
    ''' outgoing list. If fewer than two entries are left in that list, the lone transition loses
    ''' its combo and gets CondOrder -1.
    ''' </summary>
    Private Sub pDelTrans(ByVal v_recTrans As CElmTrans)
        Dim lPos_ As Mdl.Pos.CRect = v_recTrans.PosAreaFrom
        Dim lTopPos_ As Mdl.Pos.CRect = v_recTrans.ParentPosArea

        pRemoveComboBox(v_recTrans)
        pDataInfo.DelTrans(v_recTrans)
        pDelArrow(v_recTrans)

        If Not IsNothing(lPos_) Then
            pMakeComboToPosArea(lPos_, True)

        End If

        If Not IsNothing(lTopPos_) Then
            pUpdateItemView(lTopPos_)

        End If
    End Sub
#End Region

#Region "コード生成に与える変更に対する処理"
    ''' <summary>
    ''' Compares BefStateNm with StateNmForMdlCode. When they differ, every state and transition
    ''' whose code contains the old name has it replaced by the new one. When they match, nothing is
    ''' rewritten; only items whose code mentions the current Nm are redrawn.
    ''' </summary>
    Private Sub pUpdateStateNmInCode(ByVal v_recState As CElmState)
        Dim lsCurrentNm_ As String = v_recState.Nm
        Dim lsBefNm_ As String = v_recState.BefStateNm
        Dim lsNewNm_ As String = v_recState.StateNmForMdlCode

        If lsBefNm_ <> lsNewNm_ Then
            With pDataInfo.StatePosList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lrec_ As CElmState = .GetElm(ii_)
                    If lrec_.ChkNmOnCode(lsBefNm_) Then
                        lrec_.ReplaceStrOnCode(lsBefNm_, lsNewNm_, True)
                    End If
                Next
            End With

            With pDataInfo.TransPosList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lrec_ As CElmTrans = .GetElm(ii_)
                    If lrec_.ChkNmOnCode(lsBefNm_) Then
                        lrec_.ReplaceStrOnCode(lsBefNm_, lsNewNm_, True)
                    End If
                Next
            End With

        Else
            With pDataInfo.StatePosList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lrec_ As CElmState = .GetElm(ii_)
                    If lrec_.ChkNmOnCode(lsCurrentNm_) Then
                        Me.pUpdateItemView(lrec_)
                    End If
                Next
            End With

            With pDataInfo.TransPosList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lrec_ As CElmTrans = .GetElm(ii_)
                    If lrec_.ChkNmOnCode(lsCurrentNm_) Then
                        Me.pUpdateItemView(lrec_)
                    End If
                Next
            End With
        End If
    End Sub
#End Region

#Region "メニュー表示"
    ''' <summary>
    ''' Shared by the state and transition menus. An entry that carries a tag, such as a "UsedElm"
    ''' entry from pSetUsedElmMenu, opens that element's edit form and stops. Otherwise the menu key
    ''' string is compared with enum values through implicit conversion.
    ''' </summary>
    Private Sub m_mnuState_AddedMenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuState.AddedMenuClick2, m_mnuTrans.AddedMenuClick2
        If Not IsNothing(v_oTag) Then
            CType(v_oTag, Mdl.CBaseElm).ViewEditForm()
            Return
        End If

        If v_mnuSender.Equals(m_mnuTrans) Then
            Dim lAction_ As Mdl.Pos.CLine = v_mnuSender.LinkData
            Select Case v_sMenuKey
                Case EArwShapeMenu.ARW_SHAPE_DEF
                    lAction_.LineKind = Mdl.Pos.CLine.ELineKind.DEF

                Case EArwShapeMenu.ARW_SHAPE_STRAIGHT
                    lAction_.LineKind = Mdl.Pos.CLine.ELineKind.STRAIGHT

                Case EArwShapeMenu.ARW_SHAPE_TWO_LINES
                    lAction_.LineKind = Mdl.Pos.CLine.ELineKind.TWO_LINES

                Case EArwShapeMenu.ARW_SHAPE_THREE_LINES
                    lAction_.LineKind = Mdl.Pos.CLine.ELineKind.THREE_LINES
            End Select

            pUpdateItemView(lAction_)

            ' After a switch to three lines, the model position is refreshed from the display
            ' arrow's GetPos.
            If v_sMenuKey = EArwShapeMenu.ARW_SHAPE_THREE_LINES Then
                Dim lDisp_ As CComBoxviewItemArrow = lAction_.DispItem
                lAction_.UpdatePos(lDisp_.GetPos())

            End If
            pnlBoxView.Refresh()

        Else
            ' The STATE_ADD parent entry falls to Case Else and does nothing; only TO_RIGHT and
            ' TO_DOWN add a state.
            Dim leState_ As EStateAddDir = v_sMenuKey
            Dim lbIsRight_ As Boolean = True
            Select Case leState_
                Case EStateAddDir.TO_RIGHT
                    lbIsRight_ = True

                Case EStateAddDir.TO_DOWN
                    lbIsRight_ = False

                Case Else
                    Return

            End Select

            Dim lState_ As CElmState = v_mnuSender.LinkData

            pAddNewStateWithTrans(lState_, lbIsRight_)

        End If

    End Sub

    ''' <summary>
    ''' LinkData holds the state set by FStdMake_BlockRightClick; paste uses the chart position
    ''' saved in RealPos at that click.
    ''' </summary>
    Private Sub m_mnuState_MenuClick(ByVal v_mnuSender As CComMnu, ByVal v_sMenuItem As CComMnu.EMenu) Handles m_mnuState.MenuClick2
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim lState_ As CElmState = v_mnuSender.LinkData
        Select Case v_sMenuItem
            Case CComMnu.EMenu.EDIT
                pViewStateEditForm(lState_)

            Case CComMnu.EMenu.DELETE
                pDelWithUndoInfo(lState_)

            Case CComMnu.EMenu.COPY
                pCopyItem(lState_)

            Case CComMnu.EMenu.CUT
                pCutItem(lState_)

            Case CComMnu.EMenu.PASTE
                pPasteOprt(m_mnuState.RealPos)

            Case CComMnu.EMenu.TO_FRONT
                pMoveZOrder(lState_, True)

            Case CComMnu.EMenu.TO_BACK
                pMoveZOrder(lState_, False)

        End Select

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' Runs the same actions as the state menu for the transition stored in m_mnuTrans.LinkData.
    ''' </summary>
    Private Sub m_mnuTrans_MenuClick(ByVal v_eMenuItem As CComMnu.EMenu) Handles m_mnuTrans.MenuClick
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim lTrans_ As CElmTrans = m_mnuTrans.LinkData

        Select Case v_eMenuItem
            Case CComMnu.EMenu.EDIT
                pViewTransEditForm(lTrans_)

            Case CComMnu.EMenu.DELETE
                pDelWithUndoInfo(lTrans_)

            Case CComMnu.EMenu.COPY
                pCopyItem(lTrans_)

            Case CComMnu.EMenu.CUT
                pCutItem(lTrans_)

            Case CComMnu.EMenu.PASTE
                pPasteOprt(m_mnuTrans.RealPos)

            Case CComMnu.EMenu.TO_FRONT
                pMoveZOrder(lTrans_, True)

            Case CComMnu.EMenu.TO_BACK
                pMoveZOrder(lTrans_, False)

        End Select

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' For a group, LinkData holds the selected items and SubInfo the group's base point, both set
    ''' in FStdEdit_GrpRightClick. The base point goes with the undo and clipboard data so the group
    ''' can later be placed relative to it.
    ''' </summary>
    Private Sub m_mnuGrp_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuGrp.MenuClick
        Dim lGrpPos_ As Mdl.Pos.CFigureList = m_mnuGrp.LinkData
        Dim lptBase_ As Point = CType(m_mnuGrp.SubInfo, Point)
        Select Case v_eMenuKey
            Case CComMnu.EMenu.DELETE
                pDelWithUndoInfo(lGrpPos_, lptBase_)

            Case CComMnu.EMenu.COPY
                pCopyItemSub(lGrpPos_, False, lptBase_)

            Case CComMnu.EMenu.CUT
                pCopyItemSub(lGrpPos_, True, lptBase_)

            Case CComMnu.EMenu.PASTE
                pPasteOprt(m_mnuGrp.RealPos)

        End Select
    End Sub

    Private Sub pCopyItem(ByVal v_recItem As Mdl.Pos.CFigure)
        pCopyItemSub(v_recItem, False)
    End Sub

    ''' <summary>
    ''' A cut is a copy flagged IsCut, followed by an undoable delete of the item.
    ''' </summary>
    Private Sub pCutItem(ByVal v_recItem As Mdl.Pos.CFigure)
        pCopyItemSub(v_recItem, True)
        pDelWithUndoInfo(v_recItem)

    End Sub

    ''' <summary>
    ''' Puts one item into the shared clipboard MdlCopyInfo with this panel's form and the STATE
    ''' parent kind. The kind is STATE_STATE for an area and STATE_TRANS otherwise; a transition
    ''' first has its memo position synced with the arrow.
    ''' </summary>
    Private Sub pCopyItemSub(ByVal v_recItem As Mdl.Pos.CFigure, ByVal v_bIsCut As Boolean)
        With CMainCtrl.MdlCopyInfo
            .CopyForm = MyBase.ParentForm
            If v_recItem.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
                .SetElmKind(CComElmCopy.EElmKind.STATE_STATE)
            Else
                .SetElmKind(CComElmCopy.EElmKind.STATE_TRANS)
                CType(v_recItem, Mdl.Pos.CLine).SetMemoPosToPosDir()

            End If
            .IsCut = v_bIsCut
            .SetElm(v_recItem, DataInfo, CComElmCopy.EParentKind.STATE)
        End With
    End Sub

    ''' <summary>
    ''' Group variant, stored as BOX_GRP. Every arrow's memo position is synced. On a cut, the items
    ''' are deleted with undo before the list and base point go into the clipboard.
    ''' </summary>
    Private Sub pCopyItemSub(ByVal v_acsItemList As Mdl.Pos.CFigureList, ByVal v_bIsCut As Boolean, ByVal v_pntBasePos As Point)
        With CMainCtrl.MdlCopyInfo
            .CopyForm = MyBase.ParentForm
            .SetElmKind(CComElmCopy.EElmKind.BOX_GRP)
            With v_acsItemList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lpos_ As Mdl.Pos.CFigure = .GetElm(ii_)
                    If lpos_.PosKind = Mdl.Pos.CFigure.EPosKind.DIR Then
                        CType(lpos_, Mdl.Pos.CLine).SetMemoPosToPosDir()
                    End If
                Next
            End With

            If v_bIsCut Then
                pDelWithUndoInfo(v_acsItemList, v_pntBasePos)

            End If

            .IsCut = v_bIsCut
            .SetElm(v_acsItemList, v_pntBasePos, DataInfo, CComElmCopy.EParentKind.STATE)
        End With
    End Sub

    ''' <summary>
    ''' A state drawn in State mode or inserted from the panel menu is forced to NORMAL before it is
    ''' added with undo.
    ''' </summary>
    Private Sub pAddNewState(ByVal v_recState As CElmState)
        v_recState.StateKind = CElmState.EStateKind.NORMAL

        pAddWithUndoInfo(v_recState)
    End Sub

    ''' <summary>
    ''' A start state is resized to 30x30 and takes the model's origin attributes before being
    ''' added.
    ''' </summary>
    Private Sub pAddNewStart(ByVal v_recState As CElmState)
        v_recState.DispItemAsBox.Size = New Point(30, 30)
        pDataInfo.SetOriginAttr(v_recState)

        pAddWithUndoInfo(v_recState)

    End Sub

    Private Sub pAddState(ByVal v_recState As CElmState)
        pDataInfo.AddState(v_recState)
    End Sub

    Private Sub pAddNewMemo(ByVal v_recMemo As Mdl.CSubChrtMemoInf)
        pAddWithUndoInfo(v_recMemo)
    End Sub

    Private Sub pAddMemo(ByVal v_recMemo As Mdl.CSubChrtMemoInf)
        pDataInfo.AddMemo(v_recMemo)
    End Sub

    Private Sub pAddTrans(ByVal v_recTrans As CElmTrans)
        pAddTrans(v_recTrans, True)
    End Sub

    ''' <summary>
    ''' TmpCmb is cleared before the model add, so a record that still refers to an old combo, such
    ''' as one restored by undo or pasted, counts as having none. pPasteList relies on this to find
    ''' pasted transitions that still need combos. With v_bCmbUpdate False, building the combos is
    ''' left to the caller.
    ''' </summary>
    Private Sub pAddTrans(ByVal v_recTrans As CElmTrans, ByVal v_bCmbUpdate As Boolean)
        v_recTrans.TmpCmb = Nothing
        pDataInfo.AddTrans(v_recTrans)

        If v_bCmbUpdate Then
            pChkAndAddCombo(v_recTrans)

        End If

        pUpdateItemView(v_recTrans)
        pChartRefeshAndFocus()
    End Sub

    ''' <summary>
    ''' Adds a state beside v_recPosFrom, joined to it by a new transition. pMakeBlockWithArw
    ''' returns the arrow with its target state, or Nothing, in which case nothing happens. Both
    ''' items go into the view before the model, each as its own ADD undo entry. The arrow is then
    ''' linked at both ends and to its view item before the combos are checked.
    ''' </summary>
    Private Sub pAddNewStateWithTrans(ByVal v_recPosFrom As Mdl.Pos.CRect, ByVal v_bToRight As Boolean)
        Dim lArw_ As Mdl.Pos.CLine = pMakeBlockWithArw(v_recPosFrom, v_bToRight, True)
        If lArw_ IsNot Nothing Then
            Dim lpos_ As Mdl.Pos.CRect = lArw_.PosAreaTo
            Me.pAddItem(lpos_)
            Me.pAddItem(lArw_)

            Me.pAddWithUndoInfo(lpos_)
            Me.pAddWithUndoInfo(lArw_)

            lArw_.LinkWithFrArea(v_recPosFrom)
            lArw_.LinkWithToArea(lpos_)
            lArw_.LinkViewItem()

            pChkAndAddCombo(lArw_)

            RaiseEvent ItemAddedByMenu(lpos_)

        End If
    End Sub
#End Region
#End Region

#Region "描画に関する処理"
#Region "新規作成処理"
    ''' <summary>
    ''' Rebuilds the "UsedElm" submenu. Any earlier one is removed, and the header is added only
    ''' when the list is non-empty. Each element then gets an entry keyed "UsedElm0", "UsedElm1" and
    ''' so on, with the element itself as the tag that m_mnuState_AddedMenuClick2 opens.
    ''' </summary>
    Private Sub pSetUsedElmMenu(ByVal v_oMenu As CComMnu, ByVal v_acsElmList As Mdl.CBaseList)
        v_oMenu.RemoveMenu("UsedElm")

        With v_acsElmList
            If .Count > 0 Then
                v_oMenu.AddNoEventMenu("", CWordResBehavior.Inst.USED_ELM, "UsedElm")

            End If

            For ii_ As Integer = 0 To .Count - 1
                Dim lrec_ As Mdl.CBaseElm = .GetElm(ii_)
                v_oMenu.AddMenu("UsedElm", lrec_.Title, "UsedElm" & ii_, lrec_)

            Next
        End With
    End Sub

    ''' <summary>
    ''' Handles a block the user has drawn; the current mode decides whether it becomes a start
    ''' state, a normal state or a memo. In any other mode nothing is added, but the view is still
    ''' refreshed.
    ''' </summary>
    Private Sub FStdMake_BlockAdd(ByVal v_recPosArea As Mdl.Pos.CRect) Handles MyBase.BlockAdd
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Select Case EditMode
            Case EChartEditMode.Start
                pAddNewStart(v_recPosArea)

            Case EChartEditMode.State
                pAddNewState(v_recPosArea)

            Case EChartEditMode.Memo
                pAddNewMemo(v_recPosArea)

        End Select

        pUpdateItemView(v_recPosArea)

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' Handles a drawn arrow. The record is attached to this model and its transition list before
    ''' InitMemoPos and the undoable add.
    ''' </summary>
    Private Sub FStdMake_ArrowAdd(ByVal v_recPosDir As Mdl.Pos.CLine) Handles MyBase.ArrowAdd
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        With CType(v_recPosDir, CElmTrans)
            .ParentRec = pDataInfo
            .ParentList = pDataInfo.TransPosList

        End With

        v_recPosDir.InitMemoPos()
        Me.pAddWithUndoInfo(v_recPosDir)

        With v_recPosDir
            ' An arrow that starts and ends on the same state is a self loop and is switched to
            ' three lines.
            If Not IsNothing(.PosAreaFrom) And _
                    Not IsNothing(.PosAreaTo) AndAlso _
                    .PosAreaFrom.Equals(.PosAreaTo) Then
                v_recPosDir.LineKind = Mdl.Pos.CLine.ELineKind.THREE_LINES
                pUpdateItemView(v_recPosDir)

            End If
        End With

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' A memo box opens the memo form, a state whose kind is not NORMAL opens nothing, and a normal
    ''' state opens the expression editor.
    ''' </summary>
    Private Sub FStdMake_BlockDblClick(ByVal v_recPosArea As Mdl.Pos.CRect) Handles MyBase.BlockDblClick
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        If v_recPosArea.DispItemAsBox.IsMemo Then
            pViewItemEditFormMemo(v_recPosArea)

        ElseIf CType(v_recPosArea, CElmState).StateKind <> CElmState.EStateKind.NORMAL Then
            Return

        Else
            pViewStateEditForm(v_recPosArea)

        End If

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    Private Sub FStdMake_ArrowDblClick(ByVal v_recPosDir As Mdl.Pos.CLine) Handles MyBase.ArrowDblClick
        pViewTransEditForm(v_recPosDir)
    End Sub

    ''' <summary>
    ''' Edit is offered only for NORMAL states, and paste only when the clipboard holds items copied
    ''' from a state chart. The click point is converted to chart coordinates for paste.
    ''' </summary>
    Private Sub FStdMake_BlockRightClick(ByVal v_recPosArea As Mdl.Pos.CRect, ByVal v_pntPos As System.Drawing.Point) Handles MyBase.BlockRightClick
        With m_mnuState
            .LinkData = v_recPosArea
            If CType(v_recPosArea, CElmState).StateKind = CElmState.EStateKind.NORMAL Then
                .HasEdit = True
            Else
                .HasEdit = False
            End If

            If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.STATE) Then
                .MenuEnable(CComMnu.EMenu.PASTE) = True

            Else
                .MenuEnable(CComMnu.EMenu.PASTE) = False

            End If

            .RealPos = pnlBoxView.GetRealPosWithScale(v_pntPos)

            .ShowMenu(pnlBoxView, v_pntPos.X, v_pntPos.Y)
        End With
    End Sub

    Private Sub FStdMake_ArrowRightClick(ByVal v_recPosDir As Mdl.Pos.CLine, ByVal v_pntPos As System.Drawing.Point) Handles MyBase.ArrowRightClick
        With m_mnuTrans
            .LinkData = v_recPosDir

            If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.STATE) Then
                .MenuEnable(CComMnu.EMenu.PASTE) = True

            Else
                .MenuEnable(CComMnu.EMenu.PASTE) = False

            End If

            .RealPos = pnlBoxView.GetRealPosWithScale(v_pntPos)

            .ShowMenu(pnlBoxView, v_pntPos.X, v_pntPos.Y)
        End With
    End Sub

    ''' <summary>
    ''' Like the item menus, except that the group's base point is also kept in SubInfo for delete,
    ''' copy and cut.
    ''' </summary>
    Private Sub FStdEdit_GrpRightClick(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntPos As System.Drawing.Point, ByVal v_pntBasePos As Point) Handles MyBase.GrpRightClick
        With m_mnuGrp
            .LinkData = v_acsPosList
            .SubInfo = v_pntBasePos

            If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.STATE) Then
                .MenuEnable(CComMnu.EMenu.PASTE) = True

            Else
                .MenuEnable(CComMnu.EMenu.PASTE) = False

            End If

            .RealPos = pnlBoxView.GetRealPosWithScale(v_pntPos)

            .ShowMenu(pnlBoxView, v_pntPos.X, v_pntPos.Y)
        End With
    End Sub

    ''' <summary>
    ''' When a block's links change, its combos are rebuilt and renumbered from its outgoing list.
    ''' </summary>
    Private Sub FStdMake_LinkChangeOnBlock(ByVal v_recPosArea As Mdl.Pos.CRect) Handles MyBase.LinkChangeOnBlock
        pMakeComboToPosArea(v_recPosArea, True)

    End Sub

    ''' <summary>
    ''' Runs when a state is placed into or taken out of another. A normal state is re-rendered with
    ''' its children; a memo is ignored; any other state kind gets its origin attributes applied
    ''' again and is re-rendered on its own.
    ''' </summary>
    Private Sub FStdEdit_BlockContainChange(ByVal v_recParentPos As Mdl.Pos.CRect, ByVal v_recChildPos As Mdl.Pos.CRect, ByVal v_bContain As Boolean) Handles MyBase.BlockContainChange
        If pChkLinkPosValid(v_recChildPos) Then
            With CType(v_recChildPos.DispItem, CElm)
                If .ItemKind = CElm.EItemKind.BLOCK Then
                    If Not .IsMemoItem Then
                        With CType(v_recChildPos, CElmState)
                            If .StateKind = CElmState.EStateKind.NORMAL Then
                                v_recChildPos.ReflectToDispObjWithChild()
                                Return
                            Else
                                pDataInfo.SetOriginAttr(CType(v_recChildPos, CElmState))
                                v_recChildPos.ReflectToDispObj()
                            End If
                        End With
                    End If
                End If
            End With

        End If
    End Sub
#End Region

#Region "上書き処理"
    ''' <summary>
    ''' A finished drag records a MOVE undo entry for the single item; the next handler does the
    ''' same for a group and its base point.
    ''' </summary>
    Private Sub FStdEdit_MoveEnd(ByVal v_recPos As Mdl.Pos.CFigure) Handles MyBase.MoveEnd
        pSetUndoMoveInfo(CStr(EUndoId.MOVE), v_recPos)

    End Sub

    Private Sub FStdEdit_MoveEndForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.MoveEndForGrp
        pSetUndoMoveInfo(CStr(EUndoId.MOVE), v_acsPosList, v_pntBasePos)

    End Sub

    ''' <summary>
    ''' While an arrow is dragged its combo follows it, and the combo is removed if the arrow no
    ''' longer has a source state.
    ''' </summary>
    Private Sub FStdEdit_ArrowMove(ByVal v_recPosDir As Mdl.Pos.CLine) Handles MyBase.ArrowMove
        If Not IsNothing(v_recPosDir.TmpCmb) Then
            If IsNothing(v_recPosDir.PosAreaFrom) Then
                pRemoveComboBox(v_recPosDir)

            Else
                pUpdateComboPos(v_recPosDir)

            End If
        End If
    End Sub

    ''' <summary>
    ''' The combo is dropped only when there is no overlap and the arrow has lost its source.
    ''' </summary>
    Private Sub FStdEdit_LinkChange(ByVal v_recPosArea As Mdl.Pos.CRect, ByVal v_recPosDir As Mdl.Pos.CLine, ByVal v_eLinkPos As TField.EArrowLinkEdge, ByVal v_bOverLap As Boolean) Handles MyBase.LinkChange
        If Not v_bOverLap Then
            If Not IsNothing(v_recPosDir.TmpCmb) Then
                If IsNothing(v_recPosDir.PosAreaFrom) Then
                    pRemoveComboBox(v_recPosDir)

                End If
            End If
        End If
    End Sub
#End Region

#Region "状態遷移処理"
    ''' <summary>
    ''' Combo change handler. Tag is the transition set in pMakeComboToPosArea, and v_iIdx is the
    ''' new 0-based order. The undo entry must be recorded first, because it reads the current
    ''' CondOrder as the before value and pUpdateComboIndex then overwrites it.
    ''' </summary>
    Private Sub cmbOrder_Selected2(ByVal v_oSender As Util.TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object)
        pSetCondOrderUndoInfo(CType(CType(v_oSender, Control).Tag, CElmTrans), v_iIdx)
        pUpdateComboIndex(CType(CType(v_oSender, Control).Tag, CElmTrans), v_iIdx)
        pChartRefeshAndFocus()

    End Sub

    ''' <summary>
    ''' Runs after a transition is added. If its source has two or more outgoing transitions, the
    ''' new one takes the last order, Count - 1. At exactly two, all orders are reset to list
    ''' positions 0 and 1, since a lone transition has no combo. Above two, existing orders are
    ''' kept; for example, a third transition gets order 2 and the other two keep theirs.
    ''' </summary>
    Private Sub pChkAndAddCombo(ByVal v_recTrans As CElmTrans)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim lPos_ As Mdl.Pos.CRect = v_recTrans.PosAreaFrom
        If Not IsNothing(lPos_) AndAlso lPos_.PosDirOutList.Count >= 2 Then
            v_recTrans.CondOrder = lPos_.PosDirOutList.Count - 1

            If lPos_.PosDirOutList.Count = 2 Then
                pMakeComboToPosArea(lPos_, True)
            Else
                pMakeComboToPosArea(lPos_, False)
            End If

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End If
    End Sub

    ''' <summary>
    ''' With two or more outgoing transitions, builds one combo for each. With one, any leftover
    ''' combo is removed and CondOrder set to -1; with none, nothing happens. Transitions not in
    ''' TransPosList are skipped. v_bReset True numbers the orders by list position; False keeps
    ''' each transition's CondOrder.
    ''' </summary>
    Private Sub pMakeComboToPosArea(ByVal v_recState As CElmState, ByVal v_bReset As Boolean)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        With v_recState.PosDirOutList
            If .Count < 2 Then
                If .Count = 1 Then
                    Dim lTrans_ As CElmTrans = .GetElm(0)
                    If Not IsNothing(lTrans_.TmpCmb) Then
                        pRemoveComboBox(lTrans_)
                        lTrans_.CondOrder = -1
                    End If
                End If

                Return
            End If

            For ii_ As Integer = 0 To .Count - 1
                Dim lTrans_ As CElmTrans = .GetElm(ii_)
                If pDataInfo.TransPosList.ElmExists(lTrans_) Then
                    pRemoveComboBox(lTrans_)

                    Dim liIndex_ As Integer
                    If v_bReset Then
                        liIndex_ = ii_
                        lTrans_.CondOrder = liIndex_
                    Else
                        liIndex_ = lTrans_.CondOrder
                    End If

                    ' Each combo lists 1 to Count, so CondOrder 0 shows as 1. Combos are always
                    ' built new, which is why the old one was removed just above.
                    Dim cmbOrder_ As TComCmbDef = pMakeCombo(lTrans_.Key, liIndex_, .Count)

                    pnlBoxView.AddControl(cmbOrder_)
                    pAddEventToCombo(cmbOrder_)

                    ' Tag and TmpCmb link combo and transition in both directions:
                    ' cmbOrder_Selected2 reads Tag, and the other methods read TmpCmb.
                    cmbOrder_.Tag = lTrans_
                    lTrans_.TmpCmb = cmbOrder_

                    pUpdateComboPos(lTrans_)
                End If
            Next
        End With

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' Places the combo near the arrow's start point. Each direction component is reduced to -10, 0
    ''' or +10, then shifted by the combo size so the combo sits beside the line instead of on it.
    ''' With a 36x20 combo: rightward gives (10, -23), above the line; leftward (-46, 3); downward
    ''' (4, 10); upward (-40, -30); up-left (-28, -30). The other diagonals keep (±10, ±10), and a
    ''' zero-length arrow gives (-36, 3).
    ''' </summary>
    Private Sub pUpdateComboPos(ByVal v_recPosDir As Mdl.Pos.CLine)
        With v_recPosDir
            Dim liOfstX As Integer = .PointTo.X - .PointFrom.X
            Dim liOfstY As Integer = .PointTo.Y - .PointFrom.Y

            If liOfstX <> 0 Then liOfstX = liOfstX / System.Math.Abs(liOfstX) * 10
            If liOfstY <> 0 Then liOfstY = liOfstY / System.Math.Abs(liOfstY) * 10

            Dim cmb_ As TComCmbDef = .TmpCmb

            If liOfstY = 0 Then
                If liOfstX > 0 Then
                    liOfstY = liOfstY - (cmb_.Height + 3)

                Else
                    liOfstY = liOfstY + 3
                    liOfstX = liOfstX - cmb_.Width

                End If

            ElseIf liOfstX = 0 Then
                If liOfstY > 0 Then
                    liOfstX = liOfstX + 4

                Else
                    liOfstX = liOfstX - (cmb_.Width + 4)
                    liOfstY = liOfstY - cmb_.Height

                End If

            ElseIf liOfstX < 0 And liOfstY < 0 Then
                liOfstX = liOfstX - cmb_.Width / 2
                liOfstY = liOfstY - cmb_.Height

            End If

            cmb_.Location = New Point(.PointFrom.X + liOfstX, .PointFrom.Y + liOfstY)
            pnlBoxView.UpdateControlPos(cmb_)
        End With
    End Sub

    Private Sub pAddEventToCombo(ByVal v_cmbCondOrder As TComCmbDef)
        AddHandler v_cmbCondOrder.Selected2, AddressOf cmbOrder_Selected2

    End Sub

    ''' <summary>
    ''' Handlers are detached around SelectedIndex changes made by code, in pUpdateComboIndex and
    ''' pUndoPulldown, so those changes cannot run cmbOrder_Selected2 and record another undo entry.
    ''' </summary>
    Private Sub pRemoveEventFromCombo(ByVal v_cmbCondOrder As TComCmbDef)
        RemoveHandler v_cmbCondOrder.Selected2, AddressOf cmbOrder_Selected2

    End Sub

    ''' <summary>
    ''' Creates a 36x20 combo named after the transition key, with entries 1 to v_iCnt and the
    ''' 0-based v_iIndex selected.
    ''' </summary>
    Private Function pMakeCombo(ByVal v_sNm As String, ByVal v_iIndex As Integer, ByVal v_iCnt As Integer) As TComCmbDef
        Dim lCmb_ As New TComCmbDef
        With lCmb_
            .Name = v_sNm
            .Size = New Size(36, 20)

            For ii_ As Integer = 0 To v_iCnt - 1
                .AddData(ii_ + 1, ii_ + 1)
            Next

            .SelectedIndex = v_iIndex
        End With

        Return lCmb_
    End Function

    ''' <summary>
    ''' With no combo present, the control removal is skipped; TmpCmb is set to Nothing either way.
    ''' </summary>
    Private Sub pRemoveComboBox(ByVal v_recPosDir As Mdl.Pos.CLine)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        If Not IsNothing(v_recPosDir.TmpCmb) Then
            pnlBoxView.RemoveControl(v_recPosDir.TmpCmb)
        End If

        v_recPosDir.TmpCmb = Nothing

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' Moves a transition to v_iNewIndex and shifts the ones in between by one toward its old slot.
    ''' With orders 0 to 3, moving 1 to 3 turns 2 and 3 into 1 and 2, then the moved one becomes 3.
    ''' Moving 3 to 1 turns 2 into 3 and 1 into 2, then the moved one becomes 1. The moved
    ''' transition keeps its old order until the loop ends, but the loop starts one step past that
    ''' order and so never looks it up.
    ''' </summary>
    Private Sub pUpdateComboIndex(ByVal v_recTrans As CElmTrans, ByVal v_iNewIndex As Integer)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        If v_iNewIndex <> v_recTrans.CondOrder Then
            Dim liStart_ As Integer
            Dim liEnd_ As Integer
            Dim liStep_ As Integer
            Dim liNewIdx_ As Integer

            If v_iNewIndex > v_recTrans.CondOrder Then
                liStart_ = v_recTrans.CondOrder + 1
                liEnd_ = v_iNewIndex
                liStep_ = 1
                liNewIdx_ = -1

            Else
                liStart_ = v_recTrans.CondOrder - 1
                liEnd_ = v_iNewIndex
                liStep_ = -1
                liNewIdx_ = 1

            End If

            With CType(v_recTrans.PosAreaFrom, CElmState)
                For ii_ As Integer = liStart_ To liEnd_ Step liStep_
                    Dim lTrn_ As CElmTrans = .GetTransByCondOrder(ii_)
                    lTrn_.CondOrder = ii_ + liNewIdx_
                    Dim lCmb_ As TComCmbDef = lTrn_.TmpCmb

                    ' The sibling's displayed index is changed with its events detached. The moved
                    ' transition's own combo is left alone here: it already shows the user's
                    ' choice, and pUndoPulldown sets it itself.
                    pRemoveEventFromCombo(lCmb_)
                    lCmb_.SelectedIndex = ii_ + liNewIdx_
                    pAddEventToCombo(lCmb_)
                Next
            End With

            v_recTrans.CondOrder = v_iNewIndex

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End If
    End Sub
#End Region

#Region "操作メニュー表示"
    ''' <summary>
    ''' Refreshes the panel menu on each right-click: paste when the clipboard holds state-chart
    ''' items, undo and redo from the history, and the click point in chart coordinates for paste
    ''' and insert.
    ''' </summary>
    Private Sub FStdEdit_RightClick(ByVal v_pntPos As System.Drawing.Point) Handles MyBase.RightClick
        With m_mnuPanel
            If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.STATE) Then
                .CanPaste = True

            Else
                .CanPaste = False

            End If

            .CanUndo = pHasUndoInfo()
            .CanRedo = pHasRedoInfo()

            .RealPos = pnlBoxView.GetRealPosWithScale(v_pntPos)

            .ShowMenu(pnlBoxView, v_pntPos.X, v_pntPos.Y)
        End With
    End Sub

    ''' <summary>
    ''' Single items are pasted through pPasteElm and groups through pPasteList. After a cut is
    ''' pasted, IsCut is cleared so later pastes of the same clipboard make copies, and the whole
    ''' panel is checked for overlap. A pasted cut group also moves the stored base point to the
    ''' paste point.
    ''' </summary>
    Private Sub pPasteOprt(ByVal v_pntPos As Point)
        If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.STATE) Then
            With CMainCtrl.MdlCopyInfo
                If .GetElmKind <> CComElmCopy.EElmKind.BOX_GRP Then
                    pPasteElm(.GetElm(), v_pntPos, .IsCut)

                Else
                    pPasteList(.GetElmGrpAcs(), v_pntPos, .GetBasePos(), .IsCut)

                    If .IsCut Then
                        .UpdateBasePos(v_pntPos)
                    End If
                End If

                If .IsCut Then
                    .IsCut = False
                    pnlBoxView.OverlapChk()
                End If
            End With

            pChartRefeshAndFocus()
        End If
    End Sub

    ''' <summary>
    ''' pGetMovedCopyItem supplies the item at the target point. It is then added to model and view,
    ''' given combos if it is a transition, and recorded as one ADD undo entry. It is also checked
    ''' for overlap, given origin attributes unless NORMAL, and selected.
    ''' </summary>
    Private Function pPasteElm(ByVal v_recOrgPos As Mdl.Pos.CFigure, ByVal v_pntPos As Point, ByVal v_bIsCut As Boolean) As Mdl.Pos.CFigure
        Dim lPos_ As Mdl.Pos.CFigure = pGetMovedCopyItem(v_recOrgPos, v_pntPos, v_bIsCut)
        pPasteOprtSub(lPos_)
        If (lPos_.PosKind = Mdl.Pos.CFigure.EPosKind.DIR) Then
            pChkAndAddCombo(CType(lPos_, CElmTrans))
        End If
        pSetUndoMoveInfo(CStr(EUndoId.ADD), lPos_)
        pOverlapChk(lPos_)
        pUpdateAttrIfOriginState(lPos_)

        pnlBoxView.SelectItem(lPos_.DispItem)

        Return lPos_
    End Function

    ''' <summary>
    ''' A copy works on a clone list without keys: clone links are resolved so items point to each
    ''' other's copies, and the list is sorted by z-order before z-order is cleared. A cut reuses
    ''' the original items. After the group moves from its base point to v_pntPos, all items are
    ''' added before any combo is built, so every pasted transition is already in TransPosList.
    ''' Transitions that already got a combo while a sibling's were built are skipped.
    ''' </summary>
    Private Function pPasteList(ByVal v_recOrgPosList As Mdl.Pos.CFigureList, ByVal v_pntPos As Point, ByVal v_pntBasePos As Point, ByVal v_bIsCut As Boolean) As Mdl.Pos.CFigureList
        Dim lGrpPos_ As Mdl.Pos.CFigureList = v_recOrgPosList
        If Not v_bIsCut Then
            Dim lGrpPosMem_ As New Mdl.Pos.CFigureList
            lGrpPos_.CopyWithoutKey(lGrpPosMem_)
            lGrpPos_ = lGrpPosMem_
        End If

        If Not v_bIsCut Then
            lGrpPos_.SetCloneDataLink(False)
            lGrpPos_.UpdateParentFromCloneLink(lGrpPos_, False)
            lGrpPos_.ClearKey()
            lGrpPos_ = lGrpPos_.SortByZOrder()
            lGrpPos_.ClearZOrder()

        End If

        lGrpPos_.ClearKey()
        lGrpPos_.MoveItemGrp(v_pntBasePos, v_pntPos)

        With lGrpPos_
            For ii_ As Integer = 0 To .Count - 1
                pPasteOprtSub(.GetElm(ii_))

            Next

            For ii_ As Integer = 0 To .Count - 1
                Dim l_recPos As Mdl.Pos.CFigure = .GetElm(ii_)
                If l_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.DIR AndAlso _
                        IsNothing(CType(l_recPos, CElmTrans).TmpCmb) Then
                    pChkAndAddCombo(l_recPos)

                End If

            Next
        End With

        ' Arrow ends and containment among the pasted items are linked only after all of them are
        ' in the model.
        lGrpPos_.ReflectItemLink()
        lGrpPos_.ReflectItemContainLink()

        pOverlapChk(lGrpPos_)

        With lGrpPos_
            For ii_ As Integer = 0 To .Count - 1
                pUpdateAttrIfOriginState(.GetElm(ii_))

            Next
        End With

        ' A single ADD undo entry covers the whole group, together with its original base point.
        pSetUndoMoveInfo(CStr(EUndoId.ADD), lGrpPos_, v_pntBasePos)
        pSelectItemGrp(lGrpPos_)
        lGrpPos_.ReflectItemView()
        pnlBoxView.Refresh()

        Return lGrpPos_
    End Function

    ''' <summary>
    ''' A pasted state with a non-empty name goes to SetCopyNm when ChkNmDup returns False for that
    ''' name. Transitions are added without building combos; the callers build them afterwards.
    ''' </summary>
    Private Sub pPasteOprtSub(ByVal v_recNewPos As Mdl.Pos.CFigure)
        If v_recNewPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            If v_recNewPos.Nm.Length > 0 Then
                With pDataInfo.StatePosList
                    If Not .ChkNmDup(v_recNewPos.Nm) Then
                        .SetCopyNm(v_recNewPos)

                    End If
                End With
            End If

            pAddState(v_recNewPos)

        Else
            pAddTrans(v_recNewPos, False)
        End If

        v_recNewPos.ParentRec = Me.pDataInfo
        pAddItem(v_recNewPos)

    End Sub

    ''' <summary>
    ''' A state whose kind is not NORMAL takes its attributes from the model through SetOriginAttr.
    ''' </summary>
    Private Sub pUpdateAttrIfOriginState(ByVal v_recPos As Mdl.Pos.CFigure)
        If v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            With CType(v_recPos, CElmState)
                If .StateKind <> CElmState.EStateKind.NORMAL Then
                    pDataInfo.SetOriginAttr(CType(v_recPos, CElmState))
                End If
            End With
        End If
    End Sub

    Private Sub pMoveZOrder(ByVal v_recPos As Mdl.Pos.CFigure, ByVal v_bToTop As Boolean)
        pMoveZOrderWithUndoInfo(CStr(EUndoId.ZORDER), v_recPos, v_bToTop)
    End Sub

    ''' <summary>
    ''' Maps panel mode entries to chart modes; any entry not matched gives Fix.
    ''' </summary>
    Private Function pChangeChrtModeFromMenu(ByVal v_eMenuKey As CMnuStatePnl.EMenu) As EChartEditMode
        Dim leMode_ As EChartEditMode = EChartEditMode.Fix

        Select Case v_eMenuKey
            Case CMnuStatePnl.EMenu.MODE_FIX
                leMode_ = EChartEditMode.Fix

            Case CMnuStatePnl.EMenu.MODE_MOVE
                leMode_ = EChartEditMode.Move

            Case CMnuStatePnl.EMenu.MODE_STATE
                leMode_ = EChartEditMode.State

            Case CMnuStatePnl.EMenu.MODE_TRANS
                leMode_ = EChartEditMode.Trans

            Case CMnuStatePnl.EMenu.MODE_START
                leMode_ = EChartEditMode.Start

        End Select

        Return leMode_
    End Function

    Private Sub m_mnuPanel_MenuClick(ByVal v_eMenuKey As CMnuStatePnl.EMenu) Handles m_mnuPanel.MenuClick
        Select Case v_eMenuKey
            Case CMnuStatePnl.EMenu.PASTE
                pPasteOprt(m_mnuPanel.RealPos)

            Case CMnuStatePnl.EMenu.UNDO
                pUndoOprt()

            Case CMnuStatePnl.EMenu.REDO
                pRedoOprt()

            Case CMnuStatePnl.EMenu.MODE_FIX, CMnuStatePnl.EMenu.MODE_MOVE, _
                    CMnuStatePnl.EMenu.MODE_STATE, CMnuStatePnl.EMenu.MODE_TRANS, CMnuStatePnl.EMenu.MODE_START

                Me.EditMode = pChangeChrtModeFromMenu(v_eMenuKey)
                RaiseEvent EditModeChangedByMenu(EditMode)

            ' Insert places a 70x50 state or a 30x30 start state with its top-left corner at the
            ' right-click point. The item goes into the view before the model, in the same order
            ' as in pAddNewStateWithTrans.
            Case CMnuStatePnl.EMenu.INSERT_STATE, CMnuStatePnl.EMenu.INSERT_START
                Dim lState_ As CElmState = pMakeNewPosArea()
                If v_eMenuKey = CMnuStatePnl.EMenu.INSERT_STATE Then
                    lState_.Area = New Rectangle(m_mnuPanel.RealPos, New Size(70, 50))
                    pAddItem(lState_)
                    pAddNewState(lState_)
                Else
                    lState_.Area = New Rectangle(m_mnuPanel.RealPos, New Size(30, 30))
                    pAddItem(lState_)
                    pAddNewStart(lState_)
                End If

                pUpdateItemView(lState_)
                RaiseEvent ItemAddedByMenu(lState_)


        End Select
    End Sub
#End Region
#End Region

#Region "Undo/Redo"
    ''' <summary>
    ''' Undoing ADD deletes the added items, and undoing DEL restores them with the on-top flag.
    ''' ADD, CODE and COND_ORDER return before pOverlapChkAfterUndoOprt; DEL, MOVE and ZORDER run it
    ''' with the affected item.
    ''' </summary>
    Protected Overrides Function pUndoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean
        Dim leKey_ As EUndoId = CInt(v_sKey)
        Dim lrecPos_ As Mdl.Pos.CFigure = Nothing
        Dim lbTop_ As Boolean = False
        Select Case leKey_
            Case EUndoId.ADD
                lrecPos_ = pDelFromUndoInfo(v_oInfo)

                Return True
            Case EUndoId.DEL
                lrecPos_ = pAddFromUndoInfo(v_oInfo)
                lbTop_ = True

            Case EUndoId.MOVE
                lrecPos_ = pMoveUndo(v_oInfo)

            Case EUndoId.ZORDER
                lrecPos_ = pMoveZOrderUndo(v_oInfo)

            Case EUndoId.CODE
                lrecPos_ = pUndoCode(CType(v_oInfo, CUndoInfo), False)

                Return True
            Case EUndoId.COND_ORDER
                lrecPos_ = pUndoPulldown(CType(v_oInfo, CUndoInfo), False)

                Return True
        End Select

        pOverlapChkAfterUndoOprt(v_oInfo, lrecPos_, lbTop_)

        Return True
    End Function

    ''' <summary>
    ''' Mirrors pUndoOprt: redo ADD re-adds items on top, redo DEL deletes them again, and CODE and
    ''' COND_ORDER apply the new values from CUndoInfo.
    ''' </summary>
    Protected Overrides Function pRedoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean
        Dim leKey_ As EUndoId = CInt(v_sKey)
        Dim lrecPos_ As Mdl.Pos.CFigure = Nothing
        Dim lbTop_ As Boolean = False
        Select Case leKey_
            Case EUndoId.ADD
                lrecPos_ = pAddFromUndoInfo(v_oInfo)
                lbTop_ = True

            Case EUndoId.DEL
                lrecPos_ = pDelFromUndoInfo(v_oInfo)

                Return True

            Case EUndoId.MOVE
                lrecPos_ = pMoveRedo(v_oInfo)

            Case EUndoId.CODE
                lrecPos_ = pUndoCode(CType(v_oInfo, CUndoInfo), True)

                Return True

            Case EUndoId.ZORDER
                lrecPos_ = pMoveZOrderRedo(v_oInfo)

            Case EUndoId.COND_ORDER
                lrecPos_ = pUndoPulldown(CType(v_oInfo, CUndoInfo), True)

                Return True
        End Select

        pOverlapChkAfterUndoOprt(v_oInfo, lrecPos_, lbTop_)

        Return True
    End Function

    ''' <summary>
    ''' Puts a record back into the model, where a transition also gets its combos, then puts its
    ''' display item back into the box view.
    ''' </summary>
    Private Sub pRestoreItem(ByVal v_recPos As Mdl.Pos.CFigure)
        If v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            pAddState(v_recPos)

        Else
            pAddTrans(CType(v_recPos, CElmTrans))

        End If

        pnlBoxView.AddItem(CType(v_recPos.DispItem, CElm))
    End Sub

    Private Sub pDelItem(ByVal v_recPos As Mdl.Pos.CFigure)
        If v_recPos.PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
            pDelState(v_recPos)

        Else
            pDelTrans(v_recPos)

        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen snapshot, NewPos for redo or BefPos for undo, onto the live item in Pos.
    ''' For a state, pUpdateStateNmInCode then runs on the restored values.
    ''' </summary>
    Private Function pUndoCode(ByVal v_oUndoInfo As CUndoInfo, ByVal v_bRedo As Boolean) As Mdl.Pos.CFigure
        With v_oUndoInfo
            Dim lParent_ As Models.Mdl.Pos.CFigure = .Pos

            Dim lBefData_ As Mdl.Pos.CFigure
            If v_bRedo Then
                lBefData_ = .NewPos
            Else
                lBefData_ = .BefPos
            End If
            lBefData_.Copy(lParent_)

            If lParent_.PosKind = Models.Mdl.Pos.CFigure.EPosKind.AREA Then
                pUpdateStateNmInCode(CType(lParent_, CElmState))
            End If

            pUpdateItemView(lParent_)

            Return lParent_
        End With
    End Function

    ''' <summary>
    ''' Sets the transition's combo to the recorded order with events detached, then shifts the
    ''' siblings and CondOrder through pUpdateComboIndex. TmpCmb is used without a check, so the
    ''' combo must exist.
    ''' </summary>
    Private Function pUndoPulldown(ByVal v_oUndoInfo As CUndoInfo, ByVal v_bRedo As Boolean) As Mdl.Pos.CFigure
        With v_oUndoInfo
            Dim lParent_ As CElmTrans = .Pos
            Dim liNewCondOrder_ As Integer = -1
            If v_bRedo Then
                liNewCondOrder_ = .NewCondOrder
            Else
                liNewCondOrder_ = .BefCondOrder
            End If

            Dim lCmb_ As TComCmbDef = lParent_.TmpCmb
            pRemoveEventFromCombo(lCmb_)
            lCmb_.SelectedIndex = liNewCondOrder_
            pAddEventToCombo(lCmb_)

            pUpdateComboIndex(lParent_, liNewCondOrder_)

            Return lParent_
        End With
    End Function

    ''' <summary>
    ''' Stores the numeric enum value as the undo key.
    ''' </summary>
    Private Sub pSetUndoInf(ByVal v_eKey As EUndoId, ByVal v_oInfo As Object)
        pSetUndoInfo(CInt(v_eKey), v_oInfo)
    End Sub

    ''' <summary>
    ''' Undo info is taken before the item enters the model. The list it joins is chosen by
    ''' the item's kind, whatever the EditMode.
    ''' </summary>
    Private Sub pAddWithUndoInfo(ByVal v_recPos As Mdl.Pos.CFigure)
        pSetUndoMoveInfo(CStr(EUndoId.ADD), v_recPos)

        With v_recPos
            If TypeOf v_recPos Is Mdl.CSubChrtMemoInf Then
                pAddMemo(v_recPos)

            ElseIf .PosKind = Mdl.Pos.CFigure.EPosKind.AREA Then
                pAddState(v_recPos)

            Else
                pAddTrans(v_recPos)

            End If
        End With
    End Sub

    ''' <summary>
    ''' pMoveUndo returns the single recorded item. When it returns Nothing, the entry is a group,
    ''' and each item from pGetUndoPosListIfGrp is restored instead. For groups the result is
    ''' Nothing.
    ''' </summary>
    Private Function pAddFromUndoInfo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        Dim lPos_ As Mdl.Pos.CFigure = pMoveUndo(v_oInfo)
        If Not IsNothing(lPos_) Then
            pRestoreItem(lPos_)

        Else
            Dim lGrpPos_ As Mdl.Pos.CFigureList = pGetUndoPosListIfGrp(v_oInfo)

            With lGrpPos_
                For ii_ As Integer = 0 To .Count - 1
                    Me.pRestoreItem(.GetElm(ii_))

                Next
            End With

        End If

        Return lPos_
    End Function

    ''' <summary>
    ''' The undo info is taken before deletion, while the item is still linked.
    ''' </summary>
    Private Sub pDelWithUndoInfo(ByVal v_recPos As Mdl.Pos.CFigure)
        pSetUndoMoveInfo(CStr(EUndoId.DEL), v_recPos)
        pDelItem(v_recPos)

    End Sub

    ''' <summary>
    ''' Group delete: one DEL entry with the base point, then each item deleted in list order.
    ''' </summary>
    Private Sub pDelWithUndoInfo(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point)
        pSetUndoMoveInfo(CStr(EUndoId.DEL), v_acsPosList, v_pntBasePos)
        With v_acsPosList
            For ii_ As Integer = 0 To .Count - 1
                Dim lParentPosData_ As Mdl.Pos.CFigure = .GetElm(ii_)

                pDelItem(lParentPosData_)
            Next
        End With
    End Sub


    ''' <summary>
    ''' Same single-or-group split as pAddFromUndoInfo, deleting instead of restoring.
    ''' </summary>
    Private Function pDelFromUndoInfo(ByVal v_oInfo As Object) As Mdl.Pos.CFigure
        Dim lPos_ As Mdl.Pos.CFigure = pMoveUndo(v_oInfo)
        If Not IsNothing(lPos_) Then
            pDelItem(lPos_)

        Else
            Dim lGrpPos_ As Mdl.Pos.CFigureList = pGetUndoPosListIfGrp(v_oInfo)

            With lGrpPos_
                For ii_ As Integer = 0 To .Count - 1
                    Me.pDelItem(.GetElm(ii_))

                Next
            End With

        End If

        Return lPos_
    End Function

    ''' <summary>
    ''' Pos keeps the live object; BefPos and NewPos are clones taken at this moment.
    ''' </summary>
    Private Sub pSetCodeUndoInfo(ByVal v_recBefData As Mdl.Pos.CFigure, ByVal v_recNewData As Mdl.Pos.CFigure)
        Dim lUndo_ As New CUndoInfo
        lUndo_.Pos = v_recBefData
        lUndo_.BefPos = v_recBefData.Clone()
        lUndo_.NewPos = v_recNewData.Clone()

        pSetUndoInf(EUndoId.CODE, lUndo_)
    End Sub

    ''' <summary>
    ''' Must run before CondOrder changes, because the current value is stored as the before order.
    ''' </summary>
    Private Sub pSetCondOrderUndoInfo(ByVal v_recTrans As CElmTrans, ByVal v_iNewCondOrder As Integer)
        Dim lUndo_ As New CUndoInfo
        lUndo_.Pos = v_recTrans
        lUndo_.BefCondOrder = v_recTrans.CondOrder
        lUndo_.NewCondOrder = v_iNewCondOrder

        pSetUndoInf(EUndoId.COND_ORDER, lUndo_)
    End Sub
#End Region

#Region "キー操作に対する処理"
    ''' <summary>
    ''' Delete and clipboard keys reuse the same paths as the context menus, including undo.
    ''' </summary>
    Private Sub bcpnlChartPanel_ItemDelKeyDn(ByVal v_recPos As Mdl.Pos.CFigure) Handles MyBase.ItemDelKeyDn
        pDelWithUndoInfo(v_recPos)
    End Sub

    Private Sub FStdEdit_ItemGrpDelKeyDn(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.ItemGrpDelKeyDn
        pDelWithUndoInfo(v_acsPosList, v_pntBasePos)
    End Sub

    Private Sub FStdEdit_KeyCtrlC(ByVal v_recPos As Mdl.Pos.CFigure) Handles MyBase.KeyCtrlC
        pCopyItem(v_recPos)

    End Sub

    Private Sub FStdEdit_KeyCtrlX(ByVal v_recPos As Mdl.Pos.CFigure) Handles MyBase.KeyCtrlX
        pCutItem(v_recPos)

    End Sub

    Private Sub FStdEdit_KeyCtrlCForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.KeyCtrlCForGrp
        pCopyItemSub(v_acsPosList, False, v_pntBasePos)

    End Sub

    Private Sub FStdEdit_KeyCtrlXForGrp(ByVal v_acsPosList As Mdl.Pos.CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.KeyCtrlXForGrp
        pCopyItemSub(v_acsPosList, True, v_pntBasePos)

    End Sub

    ''' <summary>
    ''' Pastes at the position the key event reports.
    ''' </summary>
    Private Sub FStdEdit_KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles MyBase.KeyCtrlV
        pPasteOprt(New Point(v_iX, v_iY))

    End Sub
#End Region

#Region "View"
    ''' <summary>
    ''' Combos are child controls placed from arrow points, so after a zoom change each existing one
    ''' is placed again.
    ''' </summary>
    Private Sub FStdEdit_ScaleChanged() Handles MyBase.ScaleChanged
        With pDataInfo
            With .TransPosList
                For ii_ As Integer = 0 To .Count - 1
                    Dim lpos_ As CElmTrans = .GetElm(ii_)
                    If Not IsNothing(lpos_.TmpCmb) Then
                        pUpdateComboPos(lpos_)
                    End If

                Next
            End With
        End With
    End Sub

#End Region

End Class
