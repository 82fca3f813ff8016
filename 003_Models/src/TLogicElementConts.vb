' Edits one logic element as a chart of action blocks joined by connector flows on a box-view
' field, built on the common chart panel it inherits from. SetInfo loads the element's position
' lists into display items, and GetInfo writes z-order, list order and links back into the data.
' Right-click menus for blocks, flows, groups and the empty panel, together with key shortcuts,
' lead into shared add, delete, copy, cut and paste helpers. Each add, delete, move or z-order
' change records an EUndoId-keyed undo entry, which pUndoOprt and pRedoOprt replay in reverse. The
' clipboard is the application-wide CMainCtrl.MdlCopyInfo, so paste is offered only when it holds
' something copied from an element chart.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Debug
Imports System.Drawing.Printing

Imports Models.Mdl
Imports Models.Mdl.Pos

Imports BoxView

Imports Util.CLogMgr

Imports Models.Logics.Exp


Public Class TLogicElementConts
    Inherits Models.TPnlComChart
    ''' <summary>
    ''' Keys for the block menu tree. Menu keys come back to the click handler as strings and are
    ''' turned back into these values with CInt. Counting from 0, ELM_ADD_DOWN is 15, so a key of
    ''' "15" becomes a downward add. EXP_CHANGE, ELM_UNIT and ELM_LOGIC are registered as submenu
    ''' headers without click events, and ELM_ADD is a parent entry whose click is ignored.
    ''' </summary>
    Enum EElmMenu
        EXP_CHANGE
        ELM_UNIT
        ELM_LOGIC
        LOGIC_ELM
        LOGIC_STATE
        LOGIC_TRUTH
        G_IF
        G_IF_ELSE
        G_IF_ELSE_IF
        G_CASE
        G_LOOP
        G_LOOP_CNT
        CODE
        ELM_ADD
        ELM_ADD_RIGHT
        ELM_ADD_DOWN
        MODELING
    End Enum
    ''' <summary>くくり枠変更メニュー</summary>
    Enum EArwShapeMenu
        ''' <summary>くくり枠変更</summary>
        ARW_SHAPE
        ''' <summary>標準（直線）を設定</summary>
        ARW_SHAPE_DEF
        ''' <summary>直線</summary>
        ARW_SHAPE_STRAIGHT
        ''' <summary>二段線</summary>
        ARW_SHAPE_TWO_LINES
        ''' <summary>三段線</summary>
        ARW_SHAPE_THREE_LINES
    End Enum


    ''' <summary>
    ''' Logger used for the trace-in and trace-out dumps in the block and flow menu handlers.
    ''' </summary>
    Dim m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Worker.Logic.Std.Make")

    ''' <summary>
    ''' Connector (flow) menu. Its LinkData is the right-clicked line, set in
    ''' FStdMake_ArrowRightClick just before the menu is shown.
    ''' </summary>
    Dim WithEvents m_mnuConnector As New CComMnu
    ''' <summary>枠（要素）メニュー</summary>
    Dim WithEvents m_mnuAction As New CComMnu
    ''' <summary>
    ''' Group menu. LinkData holds the selected CFigureList and SubInfo holds the group's base
    ''' point. Both are set in F_GrpRightClick and read back in m_mnuGrp_MenuClick.
    ''' </summary>
    Dim WithEvents m_mnuGrp As New CComMnu
    ''' <summary>パネルメニュー</summary>
    Dim WithEvents m_mnuPanel As New CMnuElementPnl
    ''' <summary>元になっている実データ</summary>
    Private ReadOnly Property pDataInfo() As Models.Logics.Exp.CLogicElement
        Get
            ' The cast throws if DataInfo holds anything other than a CLogicElement. Every
            ' data-side add and remove in this class goes through this property.
            Return CType(Me.DataInfo, CLogicElement)
        End Get
    End Property

    ''' <summary>編集モード</summary>
    Enum EChartEditMode
        ''' <summary>選択</summary>
        Fix
        ''' <summary>移動</summary>
        Move
        ''' <summary>追加(要素)</summary>
        Elm
        ''' <summary>追加(連結子)</summary>
        Flow
    End Enum
    ''' <summary>
    ''' Charts start in selection mode until the panel menu or the EditMode setter changes it.
    ''' </summary>
    Private m_eEditMode As EChartEditMode = EChartEditMode.Fix
    ''' <summary>編集モード</summary>
    Public Property EditMode() As EChartEditMode
        Get
            Return Me.m_eEditMode
        End Get
        Set(ByVal v_eEditMode As EChartEditMode)
            ' The mode is stored first and then mirrored onto the box-view field, which is what
            ' actually changes how mouse input is handled.
            Me.m_eEditMode = v_eEditMode

            Dim v_pnlBoxView As BoxView.TField = Me.pnlBoxView
            Select Case Me.m_eEditMode
                Case EChartEditMode.Fix
                    v_pnlBoxView.EditMode = TField.EEditMode.Fix
                Case EChartEditMode.Move
                    v_pnlBoxView.EditMode = TField.EEditMode.Move
                Case EChartEditMode.Elm
                    ' Elm maps to the panel's Block mode and Flow to its ArwLine mode.
                    v_pnlBoxView.EditMode = TField.EEditMode.Block
                Case EChartEditMode.Flow
                    v_pnlBoxView.EditMode = TField.EEditMode.ArwLine
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Factory override for new blocks. It takes a fresh record from the element's action list and
    ''' initialises its expression against the parent behaviour. The panel-menu add and the Ctrl+key
    ''' add also create their blocks through this method.
    ''' </summary>
    Protected Overrides Function pMakeNewPosArea() As Pos.CRect
        Dim v_recActPos As CLogicElement.CPosAction = CType(Me.pDataInfo.ActionPosList.GetNewRec(), CLogicElement.CPosAction)
        v_recActPos.InitExp(Me.pDataInfo.ParentBehaviorInfo)
        Return v_recActPos
    End Function
    ''' <summary>
    ''' Factory override for new flows. It returns a new connector record that has no owner until
    ''' pChrtArrowAdd sets its parent.
    ''' </summary>
    Protected Overrides Function pMakeNewPosDir() As Pos.CLine
        Return CLogicElement.CPosConnector.GetNewRec()
    End Function

    ''' <summary>
    ''' Sets fonts, the overlap rule and the three item menus. In the menu calls, the first argument
    ''' is the parent key and "" places an entry at the top level.
    ''' </summary>
    Public Overrides Sub Init()
        MyBase.Init()

        ' Blocks and arrows both use the same fixed-width text font from the application
        ' configuration.
        Me.pnlBoxView.BaseBlkFont = CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.TXT_FIXED)
        Me.pnlBoxView.BaseArwFont = CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.TXT_FIXED)

        Dim v_wrdLogics As CWordResLogics = CWordResLogics.Inst
        Dim v_wrdModels As Models.Mdl.CWordRes = Models.Mdl.CWordRes.Inst
        Dim v_wrdStd As CComWordRes = CComWordRes.Inst

        ' Flows are linked to the blocks their ends touch (a flow drawn in Flow mode is kept only
        ' when both ends are linked), but blocks never contain each other; SetInfo sets it again
        ' after new data is loaded.
        Me.pnlBoxView.OverlapChkMode = TField.EOverlapChkMode.NO_CONTAIN

        ' Block menu: an expression-change tree with general and special element kinds,
        ' add-with-flow to the right or downward, and modeling, plus the standard cut, copy, paste
        ' and front/back items.
        With Me.m_mnuAction
            .HasCut = True
            .HasCopyPaste = True

            .AddNoEventMenu("", v_wrdLogics.LOGIC_EXP_CHANGE, EElmMenu.EXP_CHANGE)

            .AddNoEventMenu(EElmMenu.EXP_CHANGE, v_wrdLogics.ELM_NM_LOGIC_GENERAL(), EElmMenu.ELM_UNIT)
            .AddMenu(EElmMenu.ELM_UNIT, "if", EElmMenu.G_IF)
            .AddMenu(EElmMenu.ELM_UNIT, "if/else", EElmMenu.G_IF_ELSE)
            .AddMenu(EElmMenu.ELM_UNIT, "if/elseif", EElmMenu.G_IF_ELSE_IF)
            .AddMenu(EElmMenu.ELM_UNIT, "switch case", EElmMenu.G_CASE)
            .AddMenu(EElmMenu.ELM_UNIT, "while loop", EElmMenu.G_LOOP)
            .AddMenu(EElmMenu.ELM_UNIT, "for loop", EElmMenu.G_LOOP_CNT)
            .AddNoEventMenu(EElmMenu.EXP_CHANGE, v_wrdLogics.ELM_NM_LOGIC_SPECIAL(), EElmMenu.ELM_LOGIC)
            .AddMenu(EElmMenu.ELM_LOGIC, v_wrdLogics.ELM_NM_LOGIC_STATE(), EElmMenu.LOGIC_STATE)
            .AddMenu(EElmMenu.ELM_LOGIC, v_wrdLogics.ELM_NM_LOGIC_TTBL(), EElmMenu.LOGIC_TRUTH)

            .AddMenu(EElmMenu.EXP_CHANGE, v_wrdLogics.ELM_NM_LOGIC_SEQ(), EElmMenu.LOGIC_ELM)
            .AddMenu(EElmMenu.EXP_CHANGE, v_wrdLogics.ELM_LOGIC_CODE(), EElmMenu.CODE)

            .AddMenu("", v_wrdLogics.ADD_ACTION(), EElmMenu.ELM_ADD)
            .AddMenu(EElmMenu.ELM_ADD, v_wrdStd.DIR_RIGHT(), EElmMenu.ELM_ADD_RIGHT)
            .AddMenu(EElmMenu.ELM_ADD, v_wrdStd.DIR_DOWN(), EElmMenu.ELM_ADD_DOWN)
            .AddMenu("", v_wrdStd.MODELING(), EElmMenu.MODELING)

            .HasFrontBack = True
        End With

        ' Flow menu: no edit entry, the standard clipboard and z-order items, and a line-shape
        ' submenu handled in m_mnuFlow_AddedMenuClick2.
        With Me.m_mnuConnector
            .HasEdit = False
            .HasCut = True
            .HasCopyPaste = True
            .HasFrontBack = True

            .AddNoEventMenu("", Mdl.CWordRes.Inst.ARW_DEF_SHAPE_MODE, EArwShapeMenu.ARW_SHAPE)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, v_wrdStd.DEFAULT_(), EArwShapeMenu.ARW_SHAPE_DEF)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, v_wrdStd.LINE_STRAIGHT, EArwShapeMenu.ARW_SHAPE_STRAIGHT)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, v_wrdStd.LINE_TWO_LINES, EArwShapeMenu.ARW_SHAPE_TWO_LINES)
            .AddMenu(EArwShapeMenu.ARW_SHAPE, v_wrdStd.LINE_THREE_LINES, EArwShapeMenu.ARW_SHAPE_THREE_LINES)
        End With

        ' Group menu: only cut, copy and paste. Its clicks are handled in m_mnuGrp_MenuClick.
        With Me.m_mnuGrp
            .HasEdit = False
            .HasCut = True
            .HasCopyPaste = True
        End With
    End Sub
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
    End Sub

    ''' <summary>
    ''' Loads a logic element into the chart. The base call comes first, then the item creator is
    ''' installed, and the view item manager is built from the element for editing. The overlap rule
    ''' is set again and the display items are linked to the block and flow position lists. Finally
    ''' the scroll position is reset. The modeling menu calls this again to rebuild the whole chart
    ''' after replacing a block.
    ''' </summary>
    Public Overrides Sub SetInfo(ByVal v_recDataInfo As CBaseElm)
        MyBase.SetInfo(v_recDataInfo)

        Dim v_recLogicCls As CLogicElement = CType(v_recDataInfo, CLogicElement)
        With v_recLogicCls
            Me.pSetNewUnitMethod(v_recLogicCls.ItemCreator)

            Me.ItemMgr = v_recLogicCls.MakeViewItemForEdit()

            Me.pnlBoxView.OverlapChkMode = TField.EOverlapChkMode.NO_CONTAIN

            Me.pLinkDisplayItem(.ActionPosList, .ConnectorPosList)
        End With

        Me.ResetScrollPos()
    End Sub
    ''' <summary>
    ''' Writes the chart back into the element in a fixed order: z-order from the view first, then
    ''' the position lists reordered, then block-to-flow links corrected.
    ''' </summary>
    Public Overrides Sub GetInfo(ByVal v_recDataInfo As CBaseElm)
        MyBase.GetInfo(v_recDataInfo)

        With CType(v_recDataInfo, CLogicElement)
            Me.pReflectZOrder(.ActionPosList, .ConnectorPosList)
            Me.pResetPosOrder(.ActionPosList, .ConnectorPosList)
            Me.CorrectPosLink(.ActionPosList, .ConnectorPosList)
        End With
    End Sub

    Public Overrides Function ChkValid() As Boolean
        Return MyBase.ChkValid()
    End Function
    Public Overrides Sub Term()
        MyBase.Term()
    End Sub
    ''' <summary>
    ''' After the base title update, the display text of every block is refreshed from the action
    ''' list before the field is repainted.
    ''' </summary>
    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()

        'まず、タイトルを適用してから更新する。
        Me.pDataInfo.ActionPosList.ReflectItemView()
        Me.pnlBoxView.Refresh()
    End Sub

    'ブロックの追加をクリック時のイベント
    Public Event ItemAddedByMenu(ByVal v_recPos As Pos.CFigure)
    'モード変更をクリック時のイベント
    Public Event EditModeChangedByMenu(ByVal v_eEditMode As EChartEditMode)
    ''' <summary>式編集画面へ</summary>
    Public Event ElmEditRequest(ByVal v_recExpElm As CLogicElement.CPosAction, ByVal v_bMaxmized As Boolean)
    ''' <summary>式編集画面へ</summary>
    Public Sub ViewElmEditPanelSub(ByVal v_recExpElm As CLogicElement.CPosAction, ByVal v_bMaxmized As Boolean)
        ' Listeners open the expression editor. The selection is cleared afterwards so the block
        ' is no longer highlighted behind the editor.
        RaiseEvent ElmEditRequest(v_recExpElm, v_bMaxmized)

        Me.pnlBoxView.SelectItem(Nothing)
    End Sub
    ''' <summary>式編集のビューが閉じられた場合</summary>
    Public Sub EditViewClosed(ByVal v_recExpElm As CActionBase, ByVal v_pnlEdit As TActionEditPanel, ByVal v_oTagInfo As Object)
        ' The tag must be the CFigure the editor was opened for. When the editor is not docked to
        ' fill, its screen location is converted to real chart coordinates at the current scale
        ' and saved with its size as the block's edit area. When it is docked to fill, only the
        ' maximized flag is set and the previous edit area is kept.
        Dim v_recPos As Pos.CFigure = CType(v_oTagInfo, Pos.CFigure)

        With v_pnlEdit
            If .Dock <> Windows.Forms.DockStyle.Fill Then
                Dim v_pntFrom As Point = Me.pnlBoxView.GetRealPosWithScale(v_pnlEdit.Location)
                v_recPos.EditArea = New Rectangle(v_pntFrom, v_pnlEdit.Size)
                v_recPos.EditAreaIsMaxized = False
            Else
                v_recPos.EditAreaIsMaxized = True
            End If
        End With

        Me.pUpdateItemView(v_recPos)
    End Sub
   
#Region "削除"
    ''' <summary>削除する</summary>
    Private Sub pDelElm(ByVal v_recElm As CLogicElement.CPosAction)
        ' The display item is removed from the field before the record is removed from the
        ' element's data.
        Me.pnlBoxView.RemoveItem(v_recElm.DispItem)
        Me.pDataInfo.RemoveElm(v_recElm)
    End Sub
    Private Sub pDelFlow(ByVal v_recFlow As CLogicElement.CPosConnector)
        ' A flow is removed from the data first, and then its arrow is removed from the view
        ' through the base helper.
        Me.pDataInfo.RemoveFlow(v_recFlow)

        Me.pDelArrow(v_recFlow)
    End Sub
#End Region

#Region "メニュー操作"
    ''' <summary>メニューを押された場合</summary>
    Private Sub m_mnuElm_AddedMenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuAction.AddedMenuClick2
        ' Handles the added (non-standard) block menu items. LinkData is the block stored by
        ' pBlockRightClick.
        Dim v_recPosArea As CLogicElement.CPosAction = CType(v_mnuSender.LinkData, CLogicElement.CPosAction)

        Select Case CInt(v_sMenuKey)
            Case EElmMenu.ELM_ADD_RIGHT, EElmMenu.ELM_ADD_DOWN
                'フロー付きの、新しい要素を追加する。
                Dim v_bToRight As Boolean = True
                ' Any key other than ELM_ADD_DOWN in this case means an add to the right.
                If CInt(v_sMenuKey) = EElmMenu.ELM_ADD_DOWN Then
                    v_bToRight = False
                End If

                Me.pAddNewElmWithFlow(v_recPosArea, v_bToRight)
            ' Modeling replaces one block with the blocks generated from its code. The action's
            ' code is turned into a code fragment, wrapped as the body of a block function, and
            ' converted into a temporary CLogicElement under the same parent behaviour. Its blocks
            ' are then moved into the behaviour's element logic in place of the original.
            Case EElmMenu.MODELING
                '仮のコードを作成する
                Dim v_recElm As CodeStruct.CodeElm.CBase = CodeStruct.CMakeFragment.MakeElm(v_recPosArea.Action.MakeCode)

                'コードから書き込む
                Dim v_blkfnc As New CodeStruct.CodeElm.CBlockFunc
                ' The fragment is cast to a block, so MakeElm must return a CodeStruct block for
                ' this to succeed.
                v_blkfnc.Proc = CType(v_recElm, CodeStruct.CodeElm.CBlock)
                Dim v_recData As New CLogicElement
                v_recData.ParentBehaviorInfo = v_recPosArea.Action.ParentBehaviorInfo
                LogicExp.CActionMaker.MakeLogicExp(v_blkfnc, v_recData)

                Dim v_recBehaviorOld As CActionGrp = v_recPosArea.Action.ParentBehaviorInfo
                With v_recBehaviorOld.ElementLogic
                    Dim v_acsPos As CLogicElement.CElmActionList = CType(.ActionPosList, CLogicElement.CElmActionList)
                    ' The original block's position record and its action are both removed from
                    ' the behaviour before the generated ones are added.
                    v_acsPos.RemoveRecByObj(v_recPosArea)

                    v_recBehaviorOld.RemoveAction(v_recPosArea.Action)

                    For Each v_rec As CLogicElement.CPosAction In v_recData.ActionPosList
                        ' Keys from the temporary element are blanked before each record joins the
                        ' behaviour's list. Each record's action is registered with the behaviour
                        ' as well.
                        v_rec.Key = ""
                        v_acsPos.AddRec(v_rec)

                        v_recBehaviorOld.AddAction(v_rec.Action)
                    Next
                End With

                ' Child references are refreshed, and the chart is reloaded from its own data so
                ' that display items exist for the new blocks.
                v_recBehaviorOld.SetRefToChild()
                Me.SetInfo(Me.DataInfo)
            ' ELM_ADD is the parent entry of the two add directions and does nothing itself.
            Case EElmMenu.ELM_ADD
            Case Else
                ' Changes the expression kind of the clicked block in place. A key not listed
                ' below keeps the CODE default.
                Dim v_eNewElmType As CActionBase.EElmType = CActionBase.EElmType.CODE
                Select Case CInt(v_sMenuKey)
                    Case EElmMenu.LOGIC_ELM
                        v_eNewElmType = CActionBase.EElmType.ELM
                    Case EElmMenu.LOGIC_STATE
                        v_eNewElmType = CActionBase.EElmType.STATE
                    Case EElmMenu.LOGIC_TRUTH
                        v_eNewElmType = CActionBase.EElmType.TRUTH
                    Case EElmMenu.G_IF
                        v_eNewElmType = CActionBase.EElmType.G_IF
                    Case EElmMenu.G_IF_ELSE
                        v_eNewElmType = CActionBase.EElmType.G_IF_ELSE
                    Case EElmMenu.G_IF_ELSE_IF
                        v_eNewElmType = CActionBase.EElmType.G_MULTI_COND
                    Case EElmMenu.G_CASE
                        v_eNewElmType = CActionBase.EElmType.G_CASE
                    Case EElmMenu.G_LOOP
                        v_eNewElmType = CActionBase.EElmType.LOOP_WHILE
                    Case EElmMenu.G_LOOP_CNT
                        v_eNewElmType = CActionBase.EElmType.LOOP_FOR
                    Case EElmMenu.CODE
                        v_eNewElmType = CActionBase.EElmType.CODE
                End Select

                ' The new kind is applied to the existing record, and its display object is
                ' refreshed before repainting. No undo entry is recorded for this change.
                v_recPosArea.SetExp(v_eNewElmType)
                v_recPosArea.ReflectToDispObj()

                Me.pnlBoxView.Refresh()
        End Select
    End Sub

    ''' <summary>
    ''' Handles the standard block menu items. Paste uses RealPos, the chart-coordinate point
    ''' captured when the menu was opened.
    ''' </summary>
    Private Sub m_mnuElm_MenuClick(ByVal v_mnuSender As CComMnu, ByVal v_sMenuItem As Models.CComMnu.EMenu) Handles m_mnuAction.MenuClick2
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
        Dim v_recPosArea As CLogicElement.CPosAction = CType(v_mnuSender.LinkData, CLogicElement.CPosAction)

        Select Case v_sMenuItem
            Case CComMnu.EMenu.EDIT
                'わざわざ選択された時は、フラグをクリアする必要無し。
                Me.pViewElmEditPanel(v_recPosArea)
            Case CComMnu.EMenu.DELETE
                Me.pDelWithUndoInfo(v_recPosArea)
            Case CComMnu.EMenu.COPY
                Me.pCopyItem(v_recPosArea)
            Case CComMnu.EMenu.CUT
                Me.pCutItem(v_recPosArea)
            Case CComMnu.EMenu.PASTE
                Me.pPasteOprt(Me.m_mnuAction.RealPos)
            Case CComMnu.EMenu.TO_FRONT
                Me.pMoveZOrder(v_recPosArea, True)
            Case CComMnu.EMenu.TO_BACK
                Me.pMoveZOrder(v_recPosArea, False)
        End Select
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub
  

    ''' <summary>
    ''' Sets the line shape of the right-clicked flow. Keys are compared as the enum's numeric text:
    ''' ARW_SHAPE_TWO_LINES is 3, so it arrives as "3". A key matching none of the cases leaves
    ''' LineKind unchanged.
    ''' </summary>
    Private Sub m_mnuFlow_AddedMenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuConnector.AddedMenuClick2
        Dim v_recDirect As CLine = CType(v_mnuSender.LinkData, CLine)
        Select Case v_sMenuKey
            Case CStr(EArwShapeMenu.ARW_SHAPE_DEF)
                v_recDirect.LineKind = CLine.ELineKind.DEF
            Case CStr(EArwShapeMenu.ARW_SHAPE_STRAIGHT)
                v_recDirect.LineKind = CLine.ELineKind.STRAIGHT
            Case CStr(EArwShapeMenu.ARW_SHAPE_TWO_LINES)
                v_recDirect.LineKind = CLine.ELineKind.TWO_LINES
            Case CStr(EArwShapeMenu.ARW_SHAPE_THREE_LINES)
                v_recDirect.LineKind = CLine.ELineKind.THREE_LINES
        End Select

        ' The view is updated first so the arrow item is redrawn with the new kind before its
        ' position is read back.
        Me.pUpdateItemView(v_recDirect)

        ' For a three-segment line, the line's stored points are taken from the arrow item's
        ' computed position.
        If v_sMenuKey = EArwShapeMenu.ARW_SHAPE_THREE_LINES Then
            Dim v_recBroke As CComBoxviewItemArrow = CType(v_recDirect.DispItem, CComBoxviewItemArrow)
            v_recDirect.UpdatePos(v_recBroke.GetPos)
        End If

        Me.pnlBoxView.Refresh()
    End Sub
    ''' <summary>メニューを押された場合</summary>
    Private Sub m_mnuFlow_MenuClick(ByVal v_eMenuItem As CComMnu.EMenu) Handles m_mnuConnector.MenuClick
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
        ' Unlike the block handler, the flow is read from the menu field rather than from a
        ' sender. EDIT and INSERT fall through without action.
        Dim v_recConnector As CLogicElement.CPosConnector = CType(Me.m_mnuConnector.LinkData, CLogicElement.CPosConnector)

        Select Case v_eMenuItem
            Case CComMnu.EMenu.DELETE
                Me.pDelWithUndoInfo(v_recConnector)
            Case CComMnu.EMenu.COPY
                Me.pCopyItem(v_recConnector)
            Case CComMnu.EMenu.CUT
                Me.pCutItem(v_recConnector)
            Case CComMnu.EMenu.PASTE
                Me.pPasteOprt(Me.m_mnuConnector.RealPos)
            Case CComMnu.EMenu.TO_FRONT
                Me.pMoveZOrder(v_recConnector, True)
            Case CComMnu.EMenu.TO_BACK
                Me.pMoveZOrder(v_recConnector, False)
            Case CComMnu.EMenu.EDIT
            Case CComMnu.EMenu.INSERT
        End Select
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub
    ''' <summary>メニューを押された場合</summary>
    Private Sub m_mnuGrp_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuGrp.MenuClick
        ' Group operations take the selected figures and the base point stored when the group menu
        ' was opened.
        Dim v_recPosList As CFigureList = CType(Me.m_mnuGrp.LinkData, CFigureList)

        Dim v_pntBasePos As Point = CType(Me.m_mnuGrp.SubInfo, Point)

        Select Case v_eMenuKey
            Case CComMnu.EMenu.DELETE
                Me.pDelWithUndoInfo(v_recPosList, v_pntBasePos)
            Case CComMnu.EMenu.COPY
                Me.pCopyItemSub(v_recPosList, False, v_pntBasePos)
            Case CComMnu.EMenu.CUT
                Me.pCopyItemSub(v_recPosList, True, v_pntBasePos)
            Case CComMnu.EMenu.PASTE
                Me.pPasteOprt(Me.m_mnuGrp.RealPos)
        End Select
    End Sub
#End Region '操作

#Region "Editアクション"
    ''' <summary>
    ''' The editor is always requested non-maximized from the menu and from a double-click.
    ''' </summary>
    Private Sub pViewElmEditPanel(ByVal v_recExpElm As CLogicElement.CPosAction)
        Me.ViewElmEditPanelSub(v_recExpElm, False)
    End Sub
#End Region 'ソースの編集

#Region "コピー"
    ''' <summary>
    ''' Copy stores the figure on the shared clipboard without removing it.
    ''' </summary>
    Private Overloads Sub pCopyItem(ByVal v_recItem As CFigure)
        Me.pCopyItemSub(v_recItem, False)
    End Sub
    ''' <summary>
    ''' Cut copies first, so the clipboard holds the figure, and then deletes it with an undo entry.
    ''' </summary>
    Private Overloads Sub pCutItem(ByVal v_recItem As CFigure)
        Me.pCopyItemSub(v_recItem, True)
        Me.pDelWithUndoInfo(v_recItem)
    End Sub

    ''' <summary>
    ''' The clipboard kind follows the figure: an AREA becomes an element block and anything else
    ''' becomes a connector. The ELEMENT parent kind is what the paste checks in this class look
    ''' for.
    ''' </summary>
    Private Overloads Sub pCopyItemSub(ByVal v_recItem As CFigure, ByVal v_bIsCut As Boolean)
        Dim v_recElmCopy As CComElmCopy = CMainCtrl.MdlCopyInfo

        v_recElmCopy.CopyForm = Me.ParentForm
        If v_recItem.PosKind = Pos.CFigure.EPosKind.AREA Then
            v_recElmCopy.SetElmKind(CComElmCopy.EElmKind.ELEMENT_ELM)
        Else
            v_recElmCopy.SetElmKind(CComElmCopy.EElmKind.ELEMENT_CONNECTOR)
        End If
        v_recElmCopy.IsCut = v_bIsCut
        v_recElmCopy.SetElm(v_recItem, Me.DataInfo, CComElmCopy.EParentKind.ELEMENT)
    End Sub
    ''' <summary>
    ''' Group copy or cut. For a cut, the group is deleted with undo before it is stored. Only the
    ''' listed figures reach the clipboard; flows removed along with their blocks by that delete are
    ''' not added to it.
    ''' </summary>
    Private Overloads Sub pCopyItemSub(ByVal v_acsItemList As CFigureList, ByVal v_bIsCut As Boolean, ByVal v_pntBasePos As Point)
        Dim v_recElmCopy As CComElmCopy = CMainCtrl.MdlCopyInfo
        v_recElmCopy.CopyForm = Me.ParentForm
        v_recElmCopy.SetElmKind(CComElmCopy.EElmKind.BOX_GRP)

        If v_bIsCut = True Then
            Me.pDelWithUndoInfo(v_acsItemList, v_pntBasePos)
        End If
        v_recElmCopy.IsCut = v_bIsCut
        v_recElmCopy.SetElm(v_acsItemList, v_pntBasePos, Me.DataInfo, CComElmCopy.EParentKind.ELEMENT)
    End Sub
#End Region 'コピー、貼付

#Region "追加"

    ''' <summary>新しいブロックの追加を行う。</summary>
    Private Sub pAddNewElm(ByVal v_recElm As CLogicElement.CPosAction)
        ' Attaches a new block to this element, initialises its expression under the parent
        ' behaviour, and adds it to the data with an ADD undo entry. The display item is not added
        ' here.
        v_recElm.ParentRec = Me.pDataInfo
        v_recElm.InitExp(Me.pDataInfo.ParentBehaviorInfo)

        '追加
        Me.pAddWithUndoInfo(v_recElm)
    End Sub
    ''' <summary>
    ''' Data-only add with no undo entry. It is used by paste, undo restore and pAddWithUndoInfo.
    ''' </summary>
    Private Sub pAddElm(ByVal v_recElm As CLogicElement.CPosAction)
        Me.pDataInfo.AddActionWithPos(v_recElm)
    End Sub
    Private Sub pAddFlow(ByVal v_recFlow As CLogicElement.CPosConnector)
        Me.pAddFlow(v_recFlow, True)
    End Sub
    ''' <summary>
    ''' Adds the connector to the element's list, updates its arrow item, and refreshes and focuses
    ''' the chart. Undo restore and pAddWithUndoInfo come in through the one-argument overload.
    ''' </summary>
    Private Sub pAddFlow(ByVal v_recFlow As CLogicElement.CPosConnector, ByVal v_bCmbUpdate As Boolean)
        ''Connectorの針の追加
        Me.pDataInfo.ConnectorPosList.AddRec(CType(v_recFlow, CBaseElm))

        Me.pUpdateItemView(v_recFlow)

        Me.pChartRefeshAndFocus()
    End Sub

    ''' <summary>フロー付きの、新しい要素を追加</summary>
    Private Sub pAddNewElmWithFlow(ByVal v_recPosFrom As CRect, ByVal v_bToRight As Boolean)
        ' The base helper creates a new block beside the source, to the right or below, together
        ' with a line reaching it. A Nothing result means nothing was created and nothing is
        ' added.
        Dim v_recLine As CLine
        v_recLine = Me.pMakeBlockWithArw(v_recPosFrom, v_bToRight, False)

        If v_recLine IsNot Nothing Then
            Dim v_recPosTo As Pos.CRect
            v_recPosTo = v_recLine.PosAreaTo

            ' Display items for the block and line are added first. Each is then added to the data
            ' with its own ADD undo entry, so undoing the block and undoing the line are separate
            ' steps.
            Me.pAddItem(v_recPosTo)

            Me.pAddItem(v_recLine)

            Me.pAddWithUndoInfo(v_recPosTo)
            Me.pAddWithUndoInfo(v_recLine)

            ' The line's ends are linked to the source and new block only after both are in the
            ' data, and then its view item is linked to match.
            v_recLine.LinkWithFrArea(v_recPosFrom)
            v_recLine.LinkWithToArea(v_recPosTo)

            v_recLine.LinkViewItem()

            RaiseEvent ItemAddedByMenu(v_recPosTo)
        End If
    End Sub

    ''' <summary>
    ''' Fired when the user draws a block in Elm mode. The figure is added with undo and then its
    ''' view is updated.
    ''' </summary>
    Private Sub pChrtBlockAdd(ByVal v_recPosArea As Pos.CRect) Handles MyBase.BlockAdd
        Me.pAddNewElm(CType(v_recPosArea, CLogicElement.CPosAction))
        Me.pUpdateItemView(v_recPosArea)
    End Sub

    ''' <summary>
    ''' Fired when a flow is drawn in Flow mode. The owner record and the owning connector list are
    ''' set before the figure is added with undo.
    ''' </summary>
    Private Sub pChrtArrowAdd(ByVal v_recPosDir As Pos.CLine) Handles MyBase.ArrowAdd
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
        v_recPosDir.ParentRec = Me.pDataInfo
        v_recPosDir.ParentList = Me.pDataInfo.ConnectorPosList

        '追加
        Me.pAddWithUndoInfo(v_recPosDir)
        Me.m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
    End Sub
    ''' <summary>ダブルクリック時のイベント</summary>
    Private Sub pChrtBlockDblClick(ByVal v_recPosArea As Pos.CRect) Handles MyBase.BlockDblClick
        Me.pViewElmEditPanel(CType(v_recPosArea, CLogicElement.CPosAction))
    End Sub
    ''' <summary>ブロック上で右クリックされた場合</summary>
    Private Sub pBlockRightClick(ByVal v_recPosArea As Pos.CRect, ByVal v_pntPos As Point) Handles MyBase.BlockRightClick
        Me.m_mnuAction.LinkData = v_recPosArea

        If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.ELEMENT) = True Then
            Me.m_mnuAction.MenuEnable(CComMnu.EMenu.PASTE) = True
        Else
            Me.m_mnuAction.MenuEnable(CComMnu.EMenu.PASTE) = False
        End If

        Me.m_mnuAction.RealPos = Me.pnlBoxView.GetRealPosWithScale(v_pntPos)
        Me.m_mnuAction.ShowMenu(Me.pnlBoxView, v_pntPos.X, v_pntPos.Y)
    End Sub
    ''' <summary>Arrow上で右クリックされた場合</summary>
    Private Sub FStdMake_ArrowRightClick(ByVal v_recPosDir As CLine, ByVal v_pntPos As System.Drawing.Point) Handles MyBase.ArrowRightClick
        ' Same preparation as for blocks, applied to the flow menu.
        Me.m_mnuConnector.LinkData = v_recPosDir

        If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.ELEMENT) = True Then
            Me.m_mnuConnector.MenuEnable(CComMnu.EMenu.PASTE) = True
        Else
            Me.m_mnuConnector.MenuEnable(CComMnu.EMenu.PASTE) = False
        End If

        Me.m_mnuConnector.RealPos = Me.pnlBoxView.GetRealPosWithScale(v_pntPos)
        Me.m_mnuConnector.ShowMenu(Me.pnlBoxView, v_pntPos.X, v_pntPos.Y)
    End Sub
    Private Sub F_GrpRightClick(ByVal v_acsPosList As CFigureList, ByVal v_pntPos As System.Drawing.Point, ByVal v_pntBasePos As Point) Handles MyBase.GrpRightClick
        ' The selection and its base point are kept on the menu so later copy, cut and delete act
        ' on exactly this group.
        Me.m_mnuGrp.LinkData = v_acsPosList
        Me.m_mnuGrp.SubInfo = v_pntBasePos

        If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.ELEMENT) = True Then
            Me.m_mnuGrp.MenuEnable(CComMnu.EMenu.PASTE) = True
        Else
            Me.m_mnuGrp.MenuEnable(CComMnu.EMenu.PASTE) = False
        End If

        Me.m_mnuGrp.RealPos = Me.pnlBoxView.GetRealPosWithScale(v_pntPos)
        Me.m_mnuGrp.ShowMenu(Me.pnlBoxView, v_pntPos.X, v_pntPos.Y)
    End Sub
    Private Sub F_MoveEnd(ByVal v_recPos As CFigure) Handles MyBase.MoveEnd
        ' Records a MOVE undo entry once a drag ends. Group drags record the list together with
        ' its base point.
        Me.pSetUndoMoveInfo(EUndoId.MOVE, v_recPos)
    End Sub
    Private Sub F_MoveEndForGrp(ByVal v_acsPosList As CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.MoveEndForGrp
        Me.pSetUndoMoveInfo(EUndoId.MOVE, v_acsPosList, v_pntBasePos)
    End Sub
    ''' <summary>
    ''' Empty-panel menu. Paste, undo and redo are enabled from the current clipboard and undo state
    ''' before it is shown at the clicked point.
    ''' </summary>
    Private Sub F_RightClick(ByVal v_pntPos As System.Drawing.Point) Handles Me.RightClick
        With Me.m_mnuPanel
            If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.ELEMENT) = True Then
                .CanPaste = True
            Else
                .CanPaste = False
            End If
            .CanUndo = Me.pHasUndoInfo()
            .CanRedo = Me.pHasRedoInfo()

            .RealPos = Me.pnlBoxView.GetRealPosWithScale(v_pntPos)
            .ShowMenu(Me.pnlBoxView, v_pntPos.X, v_pntPos.Y)
        End With
    End Sub
#End Region 'Add

#Region "貼付操作"
    ''' <summary>貼付</summary>
    Private Sub pPasteOprt(ByVal v_pntPos As Point)
        ' Does nothing unless the clipboard holds element-chart content. A single figure and a
        ' group take different paths.
        If CMainCtrl.MdlCopyInfo.HasCopyInfoByParentKind(CComElmCopy.EParentKind.ELEMENT) = True Then
            Dim v_recElmCopy As CComElmCopy = CMainCtrl.MdlCopyInfo

            If v_recElmCopy.GetElmKind() <> CComElmCopy.EElmKind.BOX_GRP Then
                Me.pPasteElm(v_recElmCopy.GetElm(), v_pntPos, v_recElmCopy.IsCut)
            Else
                Me.pPasteList(v_recElmCopy.GetElmGrpAcs(), v_pntPos, v_recElmCopy.GetBasePos(), v_recElmCopy.IsCut)

                ' After a group cut is pasted, the stored base point moves to the paste point. A
                ' later paste of the same content is then placed relative to where it now sits.
                If v_recElmCopy.IsCut = True Then
                    v_recElmCopy.UpdateBasePos(v_pntPos)
                End If
            End If

            ' A cut can be pasted only once as a cut; later pastes of the same content are copies.
            ' The whole field is checked for overlaps after a cut paste.
            If v_recElmCopy.IsCut = True Then
                v_recElmCopy.IsCut = False
                Me.pnlBoxView.OverlapChk()
            End If
            Me.pChartRefeshAndFocus()
        End If
    End Sub

    Private Function pPasteElm(ByVal v_recOrgPos As CFigure, ByVal v_pntPos As Point, ByVal v_bIsCut As Boolean) As CFigure
        ' The base helper returns the figure to paste, placed at the paste point. It is added to
        ' the data and view, recorded as an ADD, checked for overlap, and selected.
        Dim v_recNewPos As CFigure = Me.pGetMovedCopyItem(v_recOrgPos, v_pntPos, v_bIsCut)

        Me.pPasteOprtSub(v_recNewPos)

        Me.pSetUndoMoveInfo(EUndoId.ADD, v_recNewPos)
        Me.pOverlapChk(v_recNewPos)

        '新しく追加したものを選択
        Me.pnlBoxView.SelectItem(v_recNewPos.DispItem)

        Return v_recNewPos
    End Function
    ''' <summary>
    ''' For a copy, the figures are duplicated without keys, unlinked from their cloned data, and
    ''' sorted by z-order with the z-order then cleared. A cut reuses the clipboard list itself. In
    ''' both cases keys are cleared, and the group is moved from the base point to the paste point
    ''' before each figure is added.
    ''' </summary>
    Private Function pPasteList(ByVal v_recOrgPosList As CFigureList, ByVal v_pntPos As Point, ByVal v_pntBasePos As Point, ByVal v_bIsCut As Boolean) As CFigureList
        Dim v_recNewPos As CFigureList = v_recOrgPosList

        Dim v_recCopyPos As CFigureList
        If v_bIsCut = False Then
            v_recCopyPos = New CFigureList()
            v_recNewPos.CopyWithoutKey(v_recCopyPos)
            v_recNewPos = v_recCopyPos
        End If

        If v_bIsCut = False Then
            v_recNewPos.SetCloneDataLink(False)
            v_recNewPos.ClearKey()
            v_recNewPos = v_recNewPos.SortByZOrder()
            v_recNewPos.ClearZOrder()
        End If

        v_recNewPos.ClearKey()

        v_recNewPos.MoveItemGrp(v_pntBasePos, v_pntPos)

        With v_recNewPos
            For v_iPosLoop As Integer = 0 To .Count - 1
                Me.pPasteOprtSub(CType(.GetElm(v_iPosLoop), CFigure))
            Next
        End With

        'リンクを更新
        v_recNewPos.ReflectItemLink()

        Me.pOverlapChk(v_recNewPos)

        ' The whole pasted group becomes one ADD undo entry, so a single undo removes all of it.
        Me.pSetUndoMoveInfo(EUndoId.ADD, v_recNewPos, v_pntBasePos)

        '新しく追加したものを選択
        Me.pSelectItemGrp(v_recNewPos)

        v_recNewPos.ReflectItemView()
        Me.pnlBoxView.Refresh()

        Return v_recNewPos
    End Function
    ''' <summary>
    ''' Owner first, then the data list chosen by kind, then the display item.
    ''' </summary>
    Private Sub pPasteOprtSub(ByVal v_recNewPos As CFigure)
        v_recNewPos.ParentRec = Me.pDataInfo
        If v_recNewPos.PosKind = CFigure.EPosKind.AREA Then
            Me.pAddElm(CType(v_recNewPos, CLogicElement.CPosAction))
        Else
            Me.pAddFlow(CType(v_recNewPos, CLogicElement.CPosConnector), False)
        End If

        Me.pAddItem(v_recNewPos)
    End Sub
#End Region

#Region "ZOrderの変更"
    ''' <summary>
    ''' Z-order changes go through the base helper, which records a ZORDER undo entry.
    ''' </summary>
    Private Sub pMoveZOrder(ByVal v_recPos As CFigure, ByVal v_bToTop As Boolean)
        Me.pMoveZOrderWithUndoInfo(EUndoId.ZORDER, v_recPos, v_bToTop)

    End Sub
#End Region '手前に/奥へ

#Region "パネルメニュー"
    ''' <summary>
    ''' The argument arrives as a CMnuElementPnl.EMenu value and is matched by its underlying number
    ''' against CMnuStatePnl.EMenu members. MODE_STATE maps to Elm and MODE_TRANS to Flow, and
    ''' anything else gives Fix.
    ''' </summary>
    Private Function pChangeChrtModeFromMenu(ByVal v_eMenuKey As CMnuStatePnl.EMenu) As EChartEditMode
        Dim v_eModeNew As EChartEditMode = EChartEditMode.Fix
        Select Case v_eMenuKey
            Case CMnuStatePnl.EMenu.MODE_FIX
                v_eModeNew = EChartEditMode.Fix
            Case CMnuStatePnl.EMenu.MODE_MOVE
                v_eModeNew = EChartEditMode.Move
            Case CMnuStatePnl.EMenu.MODE_STATE
                v_eModeNew = EChartEditMode.Elm
            Case CMnuStatePnl.EMenu.MODE_TRANS
                v_eModeNew = EChartEditMode.Flow
        End Select

        Return v_eModeNew
    End Function
    Private Sub m_mnuPanel_MenuClick(ByVal v_eMenuKey As CMnuElementPnl.EMenu) Handles m_mnuPanel.MenuClick
        Select Case v_eMenuKey
            Case CMnuElementPnl.EMenu.PASTE
                Me.pPasteOprt(Me.m_mnuPanel.RealPos)
            Case CMnuElementPnl.EMenu.MODE_FIX, CMnuElementPnl.EMenu.MODE_MOVE, CMnuElementPnl.EMenu.MODE_ELM, CMnuElementPnl.EMenu.MODE_FLOW
                ' The new mode is applied through the EditMode setter, so the field's own mode
                ' changes too, and listeners are then told of the change.
                Me.EditMode = Me.pChangeChrtModeFromMenu(v_eMenuKey)
                RaiseEvent EditModeChangedByMenu(Me.EditMode)
            Case CMnuElementPnl.EMenu.UNDO
                Me.pUndoOprt()
            Case CMnuElementPnl.EMenu.REDO
                Me.pRedoOprt()
            Case Else
                ' Element-kind items add a new block at the clicked point. An unlisted key returns
                ' here without adding anything.
                Dim v_eElmKind As CActionBase.EElmType = CActionBase.EElmType.CODE

                Select Case v_eMenuKey
                    Case CMnuElementPnl.EMenu.LOGIC_ELM
                        v_eElmKind = CActionBase.EElmType.ELM
                    Case CMnuElementPnl.EMenu.LOGIC_STATE
                        v_eElmKind = CActionBase.EElmType.STATE
                    Case CMnuElementPnl.EMenu.LOGIC_TRUTH
                        v_eElmKind = CActionBase.EElmType.TRUTH
                    Case CMnuElementPnl.EMenu.G_IF
                        v_eElmKind = CActionBase.EElmType.G_IF
                    Case CMnuElementPnl.EMenu.G_IF_ELSE
                        v_eElmKind = CActionBase.EElmType.G_IF_ELSE
                    Case CMnuElementPnl.EMenu.G_IF_ELSE_IF
                        v_eElmKind = CActionBase.EElmType.G_MULTI_COND
                    Case CMnuElementPnl.EMenu.G_CASE
                        v_eElmKind = CActionBase.EElmType.G_CASE

                    Case CMnuElementPnl.EMenu.G_LOOP
                        v_eElmKind = CActionBase.EElmType.LOOP_WHILE
                    Case CMnuElementPnl.EMenu.G_LOOP_CNT
                        v_eElmKind = CActionBase.EElmType.LOOP_FOR
                    Case CMnuElementPnl.EMenu.CODE
                        v_eElmKind = CActionBase.EElmType.CODE
                    Case Else
                        Return
                End Select

                Dim v_recNewPos As CLogicElement.CPosAction
                v_recNewPos = CType(Me.pMakeNewPosArea(), CLogicElement.CPosAction)

                ' New blocks are 50 by 50 at the clicked chart point: a click at (120,80) gives
                ' the area (120,80) to (170,130).
                v_recNewPos.Area = New Rectangle(Me.m_mnuPanel.RealPos, New Size(50, 50))

                ' The display item is added before the data add and undo entry. The view update
                ' then places the block, and the chosen kind is applied last.
                Me.pAddItem(v_recNewPos)

                Me.pAddNewElm(v_recNewPos)

                'ユーザーが選んだ場所にブロックを移動
                Me.pUpdateItemView(v_recNewPos)

                v_recNewPos.SetExp(v_eElmKind)
                v_recNewPos.ReflectToDispObj()

                Me.pnlBoxView.Refresh()

        End Select
    End Sub
#End Region

#Region "UnDo"

    ''' <summary>
    ''' Undo entries are stored under the numeric text of these values, so "2" read back through
    ''' CInt means MOVE.
    ''' </summary>
    Private Enum EUndoId
        ADD
        DEL
        MOVE
        ZORDER
    End Enum

    ''' <summary>
    ''' ADD is undone by deleting and returns at once, skipping the overlap check. DEL is undone by
    ''' restoring the figures, and the flag tells the overlap check that they were added back. MOVE
    ''' and ZORDER restore the previous state through the base helpers.
    ''' </summary>
    Protected Overrides Function pUndoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean
        Dim v_eUnDoId As EUndoId = CInt(v_sKey)

        Dim v_recPos As CFigure = Nothing
        Dim v_bIsAddAfter As Boolean = False
        Select Case v_eUnDoId
            Case EUndoId.ADD
                'ADDの逆になる。
                v_recPos = Me.pDelFromUndoInfo(v_oInfo)
                Return True

            Case EUndoId.DEL
                v_recPos = Me.pAddFromUndoInfo(v_oInfo)
                v_bIsAddAfter = True

            Case EUndoId.MOVE
                v_recPos = Me.pMoveUndo(v_oInfo)

            Case EUndoId.ZORDER
                v_recPos = Me.pMoveZOrderUndo(v_oInfo)

        End Select

        Me.pOverlapChkAfterUndoOprt(v_oInfo, v_recPos, v_bIsAddAfter)

        Return True
    End Function
    ''' <summary>
    ''' Mirror of pUndoOprt: a redone ADD restores the figures, and a redone DEL deletes them and
    ''' returns without the overlap check.
    ''' </summary>
    Protected Overrides Function pRedoOprt(ByVal v_sKey As String, ByVal v_oInfo As Object) As Boolean
        Dim v_eUnDoId As EUndoId = CInt(v_sKey)

        Dim v_recPos As CFigure = Nothing
        Dim v_bIsAddAfter As Boolean = False
        Select Case v_eUnDoId
            Case EUndoId.ADD
                v_recPos = Me.pAddFromUndoInfo(v_oInfo)
                v_bIsAddAfter = True

            Case EUndoId.DEL
                v_recPos = Me.pDelFromUndoInfo(v_oInfo)

                Return True

            Case EUndoId.MOVE
                v_recPos = Me.pMoveRedo(v_oInfo)

            Case EUndoId.ZORDER
                v_recPos = Me.pMoveZOrderRedo(v_oInfo)

        End Select

        Me.pOverlapChkAfterUndoOprt(v_oInfo, v_recPos, v_bIsAddAfter)

        Return True
    End Function

#Region "undo/redo"
    ''' <summary>
    ''' Puts a figure back into the element's data by kind and then adds its display item. Restoring
    ''' a flow also refreshes and focuses the chart.
    ''' </summary>
    Private Sub pRestoreItem(ByVal v_recPos As CFigure)
        If v_recPos.PosKind = CFigure.EPosKind.AREA Then
            Me.pAddElm(CType(v_recPos, CLogicElement.CPosAction))
        Else
            Me.pAddFlow(CType(v_recPos, CLogicElement.CPosConnector))
        End If
        Me.pnlBoxView.AddItem(v_recPos.DispItem)
    End Sub
    ''' <summary>
    ''' Removes a figure by kind. A block's display item goes before its data, and a flow's data
    ''' goes before its arrow.
    ''' </summary>
    Private Sub pDelItem(ByVal v_recPos As CFigure)
        If v_recPos.PosKind = CFigure.EPosKind.AREA Then
            Me.pDelElm(CType(v_recPos, CLogicElement.CPosAction))
        Else
            Me.pDelFlow(CType(v_recPos, CLogicElement.CPosConnector))
        End If
    End Sub
#End Region

#Region "追加操作関連"

    Private Sub pSetUndoInf(ByVal v_eKey As EUndoId, ByVal v_oInfo As Object)
        ' The key is stored as an integer so it can be read back with CInt in pUndoOprt and
        ' pRedoOprt.
        Me.pSetUndoInfo(CInt(v_eKey), v_oInfo)
    End Sub

    ''' <summary>追加時操作を伴う追加（UnDoInfo有）</summary>
    Private Sub pAddWithUndoInfo(ByVal v_recPos As CFigure)
        Me.pSetUndoMoveInfo(EUndoId.ADD, v_recPos)
        If v_recPos.PosKind = CFigure.EPosKind.AREA Then
            Me.pAddElm(CType(v_recPos, CLogicElement.CPosAction))
        Else
            Me.pAddFlow(CType(v_recPos, CLogicElement.CPosConnector))
        End If
    End Sub

    Private Function pAddFromUndoInfo(ByVal v_oInfo As Object) As CFigure
        ' pMoveUndo yields one figure for a single-item entry and Nothing for a group. In the
        ' group case the list is fetched and each figure is restored, and the method returns
        ' Nothing.
        Dim v_recPos As CFigure = Me.pMoveUndo(v_oInfo)
        If Not IsNothing(v_recPos) Then
            Me.pRestoreItem(v_recPos)
        Else
            Dim v_acsPos As CFigureList = Me.pGetUndoPosListIfGrp(v_oInfo)

            With v_acsPos
                For v_iPos As Integer = 0 To .Count - 1
                    Me.pRestoreItem(.GetElm(v_iPos))
                Next
            End With
        End If
        Return v_recPos
    End Function
#End Region

#Region "削除操作関連"
    Private Sub pDelWithUndoInfo(ByVal v_recPos As CFigure)
        ' A block with flows is deleted as a group, which takes its flows along.
        If v_recPos.PosKind = CFigure.EPosKind.AREA AndAlso CType(v_recPos, CRect).PosDirInList.Count + CType(v_recPos, CRect).PosDirOutList.Count > 0 Then
            Dim acsPos As New CFigureList
            acsPos.AddRecordWithoutKey(v_recPos)
            Me.pDelWithUndoInfo(acsPos, v_recPos.Location)
            Return
        End If
        ' A connector, or a block with no flows, is recorded as a single DEL entry and then
        ' removed.
        Me.pSetUndoMoveInfo(EUndoId.DEL, v_recPos)

        Me.pDelItem(v_recPos)
    End Sub
    Private Sub pDelWithUndoInfo(ByVal v_acsPosList As CFigureList, ByVal v_pntBasePos As Point)
        ' The flows into and out of a deleted block go with it, in the same undo entry. The
        ' caller's list (a cut group's clipboard) is left as it was.
        Dim acsDel As New CFigureList
        For Each recPos As CFigure In v_acsPosList
            acsDel.AddRecordWithoutKey(recPos)
        Next
        ' Flows are collected from each listed block, in both directions. Deleting block A with
        ' flow F in and G out turns [A] into [A, F, G]. A flow shared by two listed blocks is
        ' added only once.
        For Each recArea As CRect In v_acsPosList.OfType(Of CRect)()
            For Each recFlow As CLine In recArea.PosDirInList.Cast(Of CLine)().Concat(recArea.PosDirOutList.Cast(Of CLine)())
                If Not acsDel.ElmExistsByObj(recFlow) Then acsDel.AddRecordWithoutKey(recFlow)
            Next
        Next
        v_acsPosList = acsDel
        ' The expanded list is the one recorded, so undo restores the blocks and their flows
        ' together.
        Me.pSetUndoMoveInfo(EUndoId.DEL, v_acsPosList, v_pntBasePos)

        With CType(v_acsPosList, CFigureList)
            For v_iPos As Integer = 0 To .Count - 1
                Dim v_recPos As CFigure = CType(.GetElm(v_iPos), CFigure)
                Me.pDelItem(v_recPos)
            Next
        End With
    End Sub
    Private Function pDelFromUndoInfo(ByVal v_oInfo As Object) As CFigure
        ' Mirror of pAddFromUndoInfo: a single figure or each figure of a group entry is removed,
        ' and Nothing is returned for groups.
        Dim v_recPos As CFigure = Me.pMoveUndo(v_oInfo)
        If Not IsNothing(v_recPos) Then
            Me.pDelItem(v_recPos)
        Else
            Dim v_acsPos As CFigureList = Me.pGetUndoPosListIfGrp(v_oInfo)

            With v_acsPos
                For v_iPos As Integer = 0 To .Count - 1
                    Me.pDelItem(.GetElm(v_iPos))
                Next
            End With
        End If
        Return v_recPos
    End Function

#End Region

#End Region

#Region "キー操作"
    ''' <summary>
    ''' Keyboard delete, copy, cut and paste go through the same helpers as the menus, so undo and
    ''' clipboard behaviour match.
    ''' </summary>
    Private Sub bcpnlChartPanel_ItemDelKeyDn(ByVal v_recPos As CFigure) Handles MyBase.ItemDelKeyDn
        Me.pDelWithUndoInfo(v_recPos)
    End Sub

    Private Sub F_ItemGrpDelKeyDn(ByVal v_acsPosList As CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.ItemGrpDelKeyDn
        Me.pDelWithUndoInfo(v_acsPosList, v_pntBasePos)
    End Sub

    Private Sub F_KeyCtrlC(ByVal v_recPos As CFigure) Handles MyBase.KeyCtrlC
        Me.pCopyItem(v_recPos)
    End Sub
    Private Sub F_KeyCtrlX(ByVal v_recPos As CFigure) Handles MyBase.KeyCtrlX
        Me.pCutItem(v_recPos)
    End Sub
    Private Sub F_KeyCtrlCForGrp(ByVal v_acsPosList As CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.KeyCtrlCForGrp
        Me.pCopyItemSub(v_acsPosList, False, v_pntBasePos)
    End Sub
    Private Sub F_KeyCtrlXForGrp(ByVal v_acsPosList As CFigureList, ByVal v_pntBasePos As Point) Handles MyBase.KeyCtrlXForGrp
        Me.pCopyItemSub(v_acsPosList, True, v_pntBasePos)
    End Sub
    Private Sub F_KeyCtrlV(ByVal v_iX As Integer, ByVal v_iY As Integer) Handles MyBase.KeyCtrlV
        ' The x and y from the key event are passed straight through as the paste point.
        Me.pPasteOprt(New Point(v_iX, v_iY))
    End Sub
#End Region 'Keyイベント

    ''' <summary>
    ''' Every repaint of this control also repaints the box-view field.
    ''' </summary>
    Private Sub TLogicElementConts_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Me.pnlBoxView.Refresh()
    End Sub


    Private Sub TLogicElementConts_KeyCtrlPlus(ByVal v_oKeyCode As System.Windows.Forms.Keys, ByVal v_iX As Integer, ByVal v_iY As Integer) Handles MyBase.KeyCtrlPlus
        Dim v_eElmKind As CActionBase.EElmType = CActionBase.EElmType.CODE

        Select Case v_oKeyCode
            Case Keys.O
                v_eElmKind = CActionBase.EElmType.CODE
            Case Keys.I
                v_eElmKind = CActionBase.EElmType.G_IF
            Case Keys.E
                v_eElmKind = CActionBase.EElmType.G_IF_ELSE
            Case Keys.M
                v_eElmKind = CActionBase.EElmType.G_MULTI_COND

            Case Keys.L
                v_eElmKind = CActionBase.EElmType.G_CASE

            Case Keys.W
                v_eElmKind = CActionBase.EElmType.LOOP_WHILE
            Case Keys.F
                v_eElmKind = CActionBase.EElmType.LOOP_FOR

            Case Keys.P
                v_eElmKind = CActionBase.EElmType.ELM
            Case Keys.D
                v_eElmKind = CActionBase.EElmType.STATE
            Case Keys.T
                v_eElmKind = CActionBase.EElmType.TRUTH

            Case Keys.G
            Case Keys.H
            Case Keys.J
            Case Keys.K
            Case Keys.N
            Case Keys.Q
            Case Keys.R
            Case Keys.S

        End Select


        Dim v_recNewPos As CLogicElement.CPosAction
        v_recNewPos = CType(Me.pMakeNewPosArea(), CLogicElement.CPosAction)

        ' Ctrl+W at (40,60) creates a while-loop block covering (40,60) to (90,110). The point is
        ' used as given.
        v_recNewPos.Area = New Rectangle(New Point(v_iX, v_iY), New Size(50, 50))

        Me.pAddItem(v_recNewPos)

        Me.pAddNewElm(v_recNewPos)

        'ユーザーが選んだ場所にブロックを移動
        Me.pUpdateItemView(v_recNewPos)

        v_recNewPos.SetExp(v_eElmKind)
        v_recNewPos.ReflectToDispObj()

        Me.pnlBoxView.Refresh()
    End Sub

End Class
