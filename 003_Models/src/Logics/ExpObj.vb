' Lays out the boxes of a code-structure diagram and draws dashed links between function boxes.
' CFuncGrpExp is a group whose position list holds CFuncBoxPosInf entries. Sizing runs as a
' recursion between the group's SetBoxSizeByText and each position's SetBoxSizeByText, and layout
' runs the same way through ModifyLayout. After stacking, ModifyLayout picks a caller/callee tree,
' a three-column file view or wrapped columns, by the code element's kind. MakeFuncLinkArrowAll
' then finds each related function's box through its FuncMapExp and TmpPosNode, and adds arrows
' made by the shared CFuncBoxItemCreator to the display items, so those items and TmpPosNode must
' already be set.
Imports System.Drawing
Imports CodeStruct
Imports CodeStruct.CodeElm
Imports Models.Mdl
Imports Models.Mdl.Pos
Imports BoxView
Imports Util

Namespace Logics

    ''' <summary>
    ''' Group of boxes whose constructor installs a CFuncBoxPosAcs, so every position it creates is
    ''' a CFuncBoxPosInf; the layout loops below cast their entries to that type.
    ''' </summary>
    Public Class CFuncGrpExp
        Inherits CBoxExpGrp

        '----------------------------------------------
        '   Box Item Creator
        '----------------------------------------------
        Private Shared ms_ItemViewMgr As CFuncBoxItemCreator
        ''' <summary>
        ''' One creator is shared by every CFuncGrpExp instance; it is built on the first read of
        ''' this property and reused after that.
        ''' </summary>
        Public Overrides ReadOnly Property ItemCreator() As CComBoxviewMakeItem
            Get
                If IsNothing(ms_ItemViewMgr) Then
                    ms_ItemViewMgr = New CFuncBoxItemCreator
                End If
                Return ms_ItemViewMgr
            End Get
        End Property

        '----------------------------------------------
        '   Make Func Link Arrow
        '----------------------------------------------
        Public Sub MakeFuncLinkArrowAll()
            ' Entry point for link arrows; what is walked depends on the kind of code element this
            ' group shows.
            Select Case CodeElm.ElmKind
                Case CBase.EElmKind.FILE, CBase.EElmKind.DIR
                    ' Every direct child of a file or namespace is cast to CFuncGrpExp, so these
                    ' children must be groups. BLOCK and other kinds get no arrows.
                    For Each oBoxPos As CBoxExpGrp.CBoxPosInf In m_acsBoxPosList
                        DirectCast(oBoxPos.Box, CFuncGrpExp).MakeFuncLinkArrow()
                    Next
                Case CBase.EElmKind.CLAS
                    MakeFuncLinkArrow()
                Case CBase.EElmKind.FUNC
                    MakeFuncLinkArrow()
                Case CBase.EElmKind.BLOCK
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Walks positions depth-first: group boxes recurse, and every other box is handled as a
        ''' function, so each non-group box here must hold a CBlockFunc or the cast in the overload
        ''' fails.
        ''' </summary>
        Public Sub MakeFuncLinkArrow()
            For Each vObjX As CBoxExpGrp.CBoxPosInf In m_acsBoxPosList
                If vObjX.Box.IsGrp Then
                    DirectCast(vObjX.Box, CFuncGrpExp).MakeFuncLinkArrow()
                Else
                    MakeFuncLinkArrow(vObjX)
                End If
            Next
        End Sub

        ''' <summary>
        ''' For each function in this box's CallingFuncList, draws one arrow from that function's
        ''' box to this box. A function is skipped when it has no mapped box or its box has no
        ''' TmpPosNode, so only functions placed on the current diagram get links.
        ''' </summary>
        Public Sub MakeFuncLinkArrow(ByVal oBoxPos As CFuncGrpExp.CBoxPosInf)
            Dim tFuncElm As CBlockFunc = DirectCast(oBoxPos.Box.CodeElm, CBlockFunc)

            'called func
            For Each tCalledFuncElm As CBlockFunc In tFuncElm.CallingFuncList
                If Not tCalledFuncElm.FuncMapExp Is Nothing Then
                    Dim oTargetBoxPos As CFuncGrpExp.CBoxPosInf = DirectCast(tCalledFuncElm.FuncMapExp, CBoxExp).TmpPosNode
                    If Not oTargetBoxPos Is Nothing Then
                        pSetFuncLink(oTargetBoxPos, oBoxPos)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Both positions must carry CItemFuncBox display items, and the creator must hand back a
        ''' CItemLink; CFuncBoxItemCreator.GetNewArrow guarantees the latter. The arrow is owned by
        ''' the source item's manager and is anchored on the right side of the target.
        ''' </summary>
        Private Sub pSetFuncLink(ByVal v_oPosFr As CFuncGrpExp.CBoxPosInf, ByVal v_oPosTo As CFuncGrpExp.CBoxPosInf)
            Dim oArw As CFuncBoxItemCreator.CItemLink = DirectCast(Me.ItemCreator.GetNewArrow, CFuncBoxItemCreator.CItemLink)

            Dim oItFr As CFuncBoxItemCreator.CItemFuncBox = DirectCast(v_oPosFr.DispItem, CFuncBoxItemCreator.CItemFuncBox)
            Dim oItTo As CFuncBoxItemCreator.CItemFuncBox = DirectCast(v_oPosTo.DispItem, CFuncBoxItemCreator.CItemFuncBox)

            oItFr.Mgr.AddItem(oArw)

            oItFr.SetArrowLinkByFixPos(oArw, oItTo, CElmBox.EArwLinkSide.RIGHT)

            ' Visibility comes from the IS_VIEW_FUNC_LINK setting, falling back to "True"; CBool
            ' raises an exception on a value it cannot read as a Boolean.
            oArw.Visible = CBool(CMainCtrl.AppConfInfo.GetVal("IS_VIEW_FUNC_LINK", CStr(True)))
        End Sub

        '-------------------------------------------------
        '   Modify Layout
        '-------------------------------------------------
        Public Function SetBoxSizeByText(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            ' Sizes each child from its text first, then stacks the children at x=5 with 5 pixels
            ' above each. The result is the widest right edge and the last bottom. Example:
            ' heights 20 and 30 give tops 5 and 30, so the returned height is 60. The parent
            ' position uses this size to grow its own area.
            Dim szRtn As Size = New Size(0, 0)
            For Each oBox As CFuncBoxPosInf In Me.m_acsBoxPosList
                '   set self size
                oBox.SetBoxSizeByText(g)
                '   move to
                Dim pntMoveTo As Point = New Point(5, szRtn.Height + 5)
                oBox.MoveToWithChild(pntMoveTo)
                '   get size
                Dim rctX As Rectangle = oBox.Area
                szRtn.Width = Math.Max(szRtn.Width, rctX.Right)
                szRtn.Height = rctX.Bottom
            Next
            Return szRtn
        End Function

        '-------------------------------------------------
        '   Modify Layout
        '-------------------------------------------------
        Public Function ModifyLayout() As System.Drawing.Size
            'get box size
            Dim szRtn As Size = New Size(0, 0)
            ' First pass stacks the children as SetBoxSizeByText does, but calls each child's
            ' ModifyLayout after moving it, so nested groups are laid out bottom-up before this
            ' group rearranges them.
            For Each oBox As CFuncBoxPosInf In Me.m_acsBoxPosList
                Dim pntMoveTo As Point = New Point(5, szRtn.Height + 5)
                oBox.MoveTo(pntMoveTo)
                oBox.ModifyLayout()
                Dim rctX As Rectangle = oBox.Area
                szRtn.Width = Math.Max(szRtn.Width, rctX.Right)
                szRtn.Height = rctX.Bottom
            Next

            '   move all box         
            Select Case Me.CodeElm.ElmKind
                ' A function group is rebuilt as caller/callee columns around its own position.
                Case CBase.EElmKind.FUNC : szRtn = Me.ModifyLayoutForFuncTree()
                ' Classes and blocks with five or fewer children keep the stacked layout and the
                ' size from the first pass.
                Case CBase.EElmKind.CLAS, CBase.EElmKind.BLOCK : If m_acsBoxPosList.Count > 5 Then szRtn = Me.ModifyLayoutForFile()
                Case Else : szRtn = Me.ModifyLayoutStd()
            End Select
            Return szRtn
        End Function

        '-----------------------------------------------------

        Private Function pExtractFuncList(ByVal v_oFuncList As CList, ByVal v_oTargetList As CList) As CList
            ' Moves the positions that show a listed function out of v_oTargetList and into the
            ' result, in the order of v_oFuncList. Because each match is removed, a position can
            ' end up in at most one returned list, which is what lets the level-by-level loops in
            ' ModifyLayoutForFuncTree end.
            Dim oListRtn As CList = New CList
            For Each tTagtFuncElm As CBlockFunc In v_oFuncList
                For Each oPosInf As CFuncGrpExp.CBoxPosInf In v_oTargetList
                    If tTagtFuncElm.Equals(oPosInf.Box.CodeElm) Then
                        oListRtn.Add(oPosInf, Nothing)
                        v_oTargetList.RemoveByObj(oPosInf)
                    End If
                Next
            Next
            Return oListRtn
        End Function

        ''' <summary>
        ''' Builds the next level by following CallingFuncList from every position already in
        ''' lstCallingList, taking only positions still left in v_oTargetList.
        ''' </summary>
        Private Function pExtractCalligFuncList(ByVal lstCallingList As CList, ByVal v_oTargetList As CList) As CList
            Dim oListRtn As CList = New CList
            For Each oPosInf As CFuncGrpExp.CBoxPosInf In lstCallingList
                Dim tFuncElm As CBlockFunc = DirectCast(oPosInf.Box.CodeElm, CBlockFunc)
                Dim oCurLst As CList = Me.pExtractFuncList(tFuncElm.CallingFuncList, v_oTargetList)
                oListRtn.AddList(oCurLst)
            Next
            Return oListRtn
        End Function

        ''' <summary>
        ''' Same as pExtractCalligFuncList, but follows FuncCallList to build the next level.
        ''' </summary>
        Private Function pExtractFuncCallList(ByVal lstCallingList As CList, ByVal v_oTargetList As CList) As CList
            Dim oListRtn As CList = New CList
            For Each oPosInf As CFuncGrpExp.CBoxPosInf In lstCallingList
                Dim tFuncElm As CBlockFunc = DirectCast(oPosInf.Box.CodeElm, CBlockFunc)
                Dim oCurLst As CList = Me.pExtractFuncList(tFuncElm.FuncCallList, v_oTargetList)
                oListRtn.AddList(oCurLst)
            Next
            Return oListRtn
        End Function

        '#1521 
        Public Function ModifyLayoutForFuncTree() As System.Drawing.Size
            ' Places this group's own position in one column, CallingFuncList levels in columns to
            ' its left and FuncCallList levels in columns to its right. Column i starts at x = i *
            ' widest-function-width + 10. Example: with the widest function 100 wide and two left
            ' levels, the columns sit at 10, 120 and 230, and the own position at 230. Positions
            ' reached by neither chain keep their first-pass place.
            Dim tFuncElm As CBlockFunc = DirectCast(Me.PosNode.Box.CodeElm, CBlockFunc)

            '   Product Target List
            Dim oOtherList As CList = New CList
            For Each oPosInf As CFuncGrpExp.CBoxPosInf In Me.m_acsBoxPosList
                ' The own position is excluded here because it is seeded alone as the starting
                ' column.
                If oPosInf.Equals(Me.PosNode) Then Continue For
                oOtherList.Add(oPosInf, Nothing)
            Next

            '   Product Target List
            Dim oListList As CList = New CList
            Dim oCurLst As CList
            oCurLst = New CList
            oCurLst.Add(Me.PosNode, Nothing)
            oListList.Add(oCurLst, Nothing)

            '   Extract Func List
            oCurLst = Me.pExtractFuncList(tFuncElm.CallingFuncList, oOtherList)
            ' Each new level goes in front, so the level farthest from the own position ends up
            ' leftmost.
            Do While oCurLst.Count > 0
                oListList.InsertFirst(oCurLst, Nothing)
                oCurLst = Me.pExtractCalligFuncList(oCurLst, oOtherList)
            Loop

            '   Extract Call Func List
            oCurLst = Me.pExtractFuncList(tFuncElm.FuncCallList, oOtherList)
            ' Levels are appended, so the deepest FuncCallList level ends up rightmost.
            Do While oCurLst.Count > 0
                oListList.Add(oCurLst, Nothing)
                oCurLst = Me.pExtractFuncCallList(oCurLst, oOtherList)
            Loop

            '   Get Left Pos
            Dim iLeftBase As Integer = Me.pGetPosMaxWidth
            For iList As Integer = 0 To oListList.Count - 1
                Dim lstTarget As CList = DirectCast(oListList(iList), CList)
                Me.pRayoutPos(lstTarget, iList * iLeftBase + 10)
                lstTarget.Clear()
            Next
            '   Ajust Area Size
            Return Me.pAjustAreaSize
        End Function

        Public Function ModifyLayoutForFile() As System.Drawing.Size
            ' Sorts function boxes into three columns. lstCalledList is the left column,
            ' lstCallInsideFuncList the middle and lstCallingList the right, and lstOtherList
            ' holds functions without any call flag. The first flag that matches decides the
            ' column. Boxes that are not functions are neither sorted nor moved.
            Dim lstCalledList As CList = New CList
            Dim lstCallingList As CList = New CList
            Dim lstCallInsideFuncList As CList = New CList
            Dim lstOtherList As CList = New CList
            For Each oBoxPos As CFuncGrpExp.CBoxPosInf In Me.m_acsBoxPosList
                If oBoxPos.Box.CodeElm.ElmKind <> CBase.EElmKind.FUNC Then Continue For
                Dim oFuncElm As CBlockFunc = DirectCast(oBoxPos.Box.CodeElm, CBlockFunc)
                Dim lstStore As CList
                If oFuncElm.IsCalledByOutside Then
                    lstStore = lstCalledList
                ElseIf oFuncElm.IsCalledByInside Then
                    lstStore = lstCallInsideFuncList
                ElseIf oFuncElm.IsCallingInside Then
                    lstStore = lstCalledList
                ElseIf oFuncElm.IsCallingOutside Then
                    lstStore = lstCallingList
                Else
                    lstStore = lstOtherList
                End If
                lstStore.Add(oBoxPos, Nothing)
            Next
            ' In debug builds, stops when one position appears twice in the right column.
            Me.pDebugChk(lstCallingList)

            ' An empty left column takes the whole middle column, which closes the gap.
            If lstCalledList.Count = 0 Then
                For Each oPosInf As CFuncGrpExp.CBoxPosInf In lstCallInsideFuncList
                    lstCalledList.Add(oPosInf, Nothing)
                Next
                lstCallInsideFuncList.Clear()
            End If
            ' This runs after the shift above, so with no outside callers and no inside callees at
            ' all, the right column ends up in the middle and the right column ends up empty.
            If lstCallInsideFuncList.Count = 0 Then
                For Each oPosInf As CFuncGrpExp.CBoxPosInf In lstCallingList
                    lstCallInsideFuncList.Add(oPosInf, Nothing)
                Next
                lstCallingList.Clear()
            End If

            '   insertg inside calling func PosInf
            Dim lstExtFuncList As CList = New CList
            ' Inside callees of middle-column functions move to the right column. A callee is
            ' added only if it is in the middle column and not yet in the right column.
            For Each oFuncPos As CFuncGrpExp.CBoxPosInf In lstCallInsideFuncList
                ' A middle-column function pulls its inside callees out of the middle. They are
                ' collected first and removed after the loop so the middle list is not changed
                ' while it is being walked.
                Dim tFuncElm2 As CBlockFunc = DirectCast(oFuncPos.Box.CodeElm, CBlockFunc)
                If Not tFuncElm2.IsCallingInside Then Continue For
                Dim lstInsiteCalling As CList = tFuncElm2.GetInsideCallingFunc
                For Each tInsideCallingElm As CBlockFunc In lstInsiteCalling
                    Dim oExtFunexp As CBoxExp = DirectCast(tInsideCallingElm.FuncMapExp, CBoxExp)
                    Dim oExtFuncBosPos As CBoxPosInf = oExtFunexp.TmpPosNode
                    If Not oExtFuncBosPos Is Nothing _
                    AndAlso lstCallInsideFuncList.ContainsByObj(oExtFuncBosPos) _
                    AndAlso Not lstCallingList.ContainsByObj(oExtFuncBosPos) Then
                        lstExtFuncList.Add(oExtFuncBosPos, Nothing)
                        lstCallingList.Add(oExtFuncBosPos, Nothing)
                    End If
                Next
            Next
            For Each oExtFuncBosPos As CFuncGrpExp.CBoxPosInf In lstExtFuncList
                lstCallInsideFuncList.RemoveByObj(oExtFuncBosPos)
            Next
            lstExtFuncList.Clear()

            '   switch calling & called
            Dim lstUseCalliingList As CList = lstCallInsideFuncList
            ' These two variables are aliases, not copies. When the middle column is empty and the
            ' left column holds fewer than 5 entries, filling the middle means adding to the left
            ' column. The same applies to the right column below.
            If lstUseCalliingList.Count = 0 AndAlso lstCalledList.Count < 5 Then lstUseCalliingList = lstCalledList

            Dim lsrUseCallingSideList2 As CList = lstCallingList
            If lsrUseCallingSideList2.Count = 0 AndAlso lstUseCalliingList.Count < 5 Then lsrUseCallingSideList2 = lstUseCalliingList

            '   put other items
            For Each oPosInf2 As CFuncGrpExp.CBoxPosInf In lstOtherList
                If lstCalledList.Count > lstUseCalliingList.Count Then
                    If lstUseCalliingList.Count > lsrUseCallingSideList2.Count Then
                        lsrUseCallingSideList2.Add(oPosInf2, Nothing)
                    Else
                        lstUseCalliingList.Add(oPosInf2, Nothing)
                    End If
                Else
                    If lstCalledList.Count > lsrUseCallingSideList2.Count Then
                        lsrUseCallingSideList2.Add(oPosInf2, Nothing)
                    Else
                        lstCalledList.Add(oPosInf2, Nothing)
                    End If
                End If
            Next
            lstOtherList.Clear()

            ' Columns start at x = 10, width + 10 and 2 * width + 10, where width is the widest
            ' function box plus a 10-pixel gap.
            Dim iLeftBase As Integer = Me.pGetPosMaxWidth
            'rayout Calling
            Me.pRayoutPos(lstCalledList, 10)
            Me.pRayoutPos(lstCallInsideFuncList, iLeftBase + 10)
            Me.pRayoutPos(lstCallingList, iLeftBase * 2 + 10)

            lstCalledList.Clear()
            lstCallInsideFuncList.Clear()
            lstCallingList.Clear()
            Return Me.pAjustAreaSize
        End Function

        ''' <summary>
        ''' Only function boxes count toward the width. Example: widths 80 and 120 give 130, and a
        ''' list with no functions gives 10.
        ''' </summary>
        Private Function pGetPosMaxWidth() As Integer
            Dim iMaxWidth As Integer = 0
            For Each oPos As CFuncGrpExp.CBoxPosInf In Me.m_acsBoxPosList
                If oPos.Box.CodeElm.ElmKind <> CBase.EElmKind.FUNC Then Continue For
                iMaxWidth = Math.Max(iMaxWidth, oPos.Area.Width)
            Next
            iMaxWidth = iMaxWidth + 10
            Return iMaxWidth
        End Function

        Private Function pAjustAreaSize() As System.Drawing.Size
            ' Measures from the origin over every position, including any the layout above did not
            ' move.
            Dim szRtn As Size = New Size(0, 0)
            For Each oBox As CFuncGrpExp.CBoxPosInf In Me.m_acsBoxPosList
                szRtn.Width = Math.Max(szRtn.Width, oBox.Area.Right)
                szRtn.Height = Math.Max(szRtn.Height, oBox.Area.Bottom)
            Next
            Return szRtn
        End Function

        ''' <summary>
        ''' Stacks the listed positions top-down at x = v_iLeft. The first one sits at y=5, and each
        ''' later one sits 5 pixels below the previous bottom. Nested boxes move along with their
        ''' parents.
        ''' </summary>
        Private Sub pRayoutPos(ByVal v_lstTarget As CList, ByVal v_iLeft As Integer)
            Dim pntBase As Point
            pntBase.X = v_iLeft
            Dim oNowPos As CFuncGrpExp.CFuncBoxPosInf = Nothing
            For Each oPos As CFuncGrpExp.CFuncBoxPosInf In v_lstTarget
                If oNowPos Is Nothing Then
                    pntBase.Y = 5
                Else
                    pntBase.Y = oNowPos.Area.Bottom + 5
                End If
                oPos.MoveToWithChild(pntBase)
                Dim iNowTop As Integer = oPos.DispItemAsBox.Rect.Top
                Dim o As Object = oPos.DispItemAsBox.Txt
                oNowPos = oPos
            Next
        End Sub

        '   Std 
        Public Function ModifyLayoutStd() As System.Drawing.Size
            ' Rewraps the stacked children into columns so that the block becomes less tall than a
            ' 4:6 width-to-height shape.
            Dim Asp_X As Integer = 4
            Dim Asp_Y As Integer = 6
            Dim dblRatio As Double = Asp_X / Asp_Y
            Dim szRtn As Size = New Size(0, 0)
            For Each oBox As CBoxExpGrp.CBoxPosInf In Me.m_acsBoxPosList
                szRtn.Width = Math.Max(szRtn.Width, oBox.Area.Right)
                szRtn.Height = Math.Max(szRtn.Height, oBox.Area.Bottom)
            Next

            Dim bwTarget As Size = szRtn
            ' Doubles the width and halves the height until the height/width ratio drops to about
            ' 0.667, or until the width passes 1280. Example: a 200x1600 stack becomes 400x800 and
            ' then 800x400, so each column may reach 400 high. With an empty list, 0/0 is NaN and
            ' the loop is skipped.
            Do While bwTarget.Height / bwTarget.Width > dblRatio
                bwTarget.Width *= 2
                bwTarget.Height /= 2
                If bwTarget.Width > 1280 Then Exit Do
            Loop

            Dim iMaxPosHeight As Integer = bwTarget.Height
            Dim iNowTop As Integer = 0
            Dim pntNowPosOnBlock As Point = New Point(0, iNowTop)

            szRtn = New Size(0, 0)
            For Each oBox As CFuncBoxPosInf In Me.m_acsBoxPosList
                ' The check runs before a box is placed, so a column can grow past the limit by
                ' one box. A new column starts at the current widest right edge, 5 pixels over,
                ' back at y=5.
                If pntNowPosOnBlock.Y > iMaxPosHeight Then
                    pntNowPosOnBlock.X = szRtn.Width : pntNowPosOnBlock.Y = iNowTop
                End If

                Dim pntRelativeToModule1 As Point = New Point(pntNowPosOnBlock.X + 5, pntNowPosOnBlock.Y + 5)
                oBox.MoveToWithChild(pntRelativeToModule1)
                szRtn.Width = Math.Max(szRtn.Width, oBox.Area.Right)
                szRtn.Height = Math.Max(szRtn.Height, oBox.Area.Bottom)

                pntNowPosOnBlock.Y = oBox.Area.Bottom
            Next

            Return szRtn
        End Function

        ''' <summary>
        ''' Compares every pair of entries once, which costs O(n^2), and returns False at the first
        ''' repeated entry.
        ''' </summary>
        Private Function pDebugChk(ByVal v_lstChk As CList) As Boolean
            With v_lstChk
                For i2 As Integer = 0 To .Count - 1
                    Dim oPosCur As CFuncGrpExp.CBoxPosInf = .Item(i2)

                    For i As Integer = i2 + 1 To .Count - 1
                        If .Item(i).Equals(oPosCur) Then
                            Debug.Assert(False)
                            Return False
                        End If
                    Next
                Next
            End With
            Return True
        End Function

        '-------------------------------------------------
        '   Constructor
        '-------------------------------------------------
        Friend Shared Function GetNewRec() As CBaseElm
            ' The constructor is private, so this is the only way to build a group; positions
            ' create nested groups through this function.
            Return New CFuncGrpExp
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            ' Returns a new empty group; nothing is copied from this one here.
            Return Me.GetNewRec()
        End Function

        Private Sub New()
            ' Both lists are pointed back at this group, which CFuncBoxPosAcs.pGetNewRec passes on
            ' to each new position as its ParentRec.
            Me.m_acsBoxPosList = New CFuncBoxPosAcs
            Me.m_acsLinePosList = New CLineList
            Me.m_acsBoxPosList.ParentRec = Me
            Me.m_acsLinePosList.ParentRec = Me
        End Sub

        '-------------------------------------------------
        '   Box Position List
        '-------------------------------------------------
        Public Class CFuncBoxPosAcs
            Inherits CBoxExpGrp.CBoxPosAcs
            ''' <summary>
            ''' Every position made through this list is a CFuncBoxPosInf bound to this list and to
            ''' the owning group. The DirectCasts in the group's layout code depend on this.
            ''' </summary>
            Protected Overrides Function pGetNewRec() As CBaseElm
                Dim oRes As CBoxExpGrp.CBoxPosInf = CType(CFuncGrpExp.CFuncBoxPosInf.GetNewRec, CBoxExpGrp.CBoxPosInf)
                oRes.ParentList = Me
                oRes.ParentRec = Me.ParentRec
                Return oRes
            End Function
        End Class

        ''' <summary>
        ''' Position of one box inside a group. It records the caption size and moves its own
        ''' display rectangle together with any nested positions.
        ''' </summary>
        Public Class CFuncBoxPosInf
            Inherits CBoxExpGrp.CBoxPosInf
            ''' <summary>
            ''' Caption size saved by SetBoxSizeByText. ModifyLayout starts from this value, so text
            ''' sizing must run first or boxes begin at zero size.
            ''' </summary>
            Private m_szTextArea As Size

            '-----------------------------------------------------------
            '   Modify Layout, with child
            '-----------------------------------------------------------
            Public Sub SetBoxSizeByText(ByVal g As System.Drawing.Graphics)
                'set self size
                Dim szTarget As System.Drawing.Size = Me.pDispBox.CalcStringSize(g, Me.Box.Nm)
                ' The horizontal padding is four text margins and the vertical padding is two.
                ' Example: a TextMargin of 3 turns a 50x12 caption into 74x18.
                Dim iMargin As Integer = Me.pDispBox.TextMargin * 2
                szTarget.Width += iMargin * 2
                szTarget.Height += (iMargin)

                Me.m_szTextArea = szTarget

                'get child box size
                If Me.Box.IsGrp Then
                    Dim oGrp As CFuncGrpExp = DirectCast(Me.Box, CFuncGrpExp)
                    Dim szBlock As Size = oGrp.SetBoxSizeByText(g)

                    ' Nested display items are shifted below the caption, starting from this box's
                    ' location.
                    Dim pntMvBase As Point = Me.Location : pntMvBase.Y += szTarget.Height
                    For Each oItem As CElm In Me.pDispBox.ChildItems
                        oItem.MoveItemWithChild(pntMvBase)
                    Next
                    ' The box grows to the wider of caption and nested block, adds the block's
                    ' height below the caption, and adds a 5-pixel margin on both axes.
                    szTarget.Width = Math.Max(szTarget.Width, szBlock.Width)
                    szTarget.Height += szBlock.Height
                    szTarget.Width += 5
                    szTarget.Height += 5
                End If

                Me.Area = New Rectangle(Me.Location, szTarget)
            End Sub

            Public Sub ModifyLayout()
                ' Recomputes the area from the saved caption size plus the nested group's freshly
                ' laid-out block.
                Dim szBlockInside As Size = Me.m_szTextArea
                If Me.Box.IsGrp Then
                    Dim oGrp As CFuncGrpExp = DirectCast(Me.Box, CFuncGrpExp)
                    Dim szBlock As Size = oGrp.ModifyLayout()

                    ' The nested layout places children near the origin (x=5, y=5). Moving them by
                    ' this box's location plus the caption height puts them inside this box.
                    Dim pntMvBase As Point = Me.Location : pntMvBase.Y += szBlockInside.Height
                    For Each oPos As CFuncBoxPosInf In oGrp.BoxPosList
                        oPos.MoveWithDiffWithChild(pntMvBase)
                    Next

                    szBlockInside.Width = Math.Max(szBlockInside.Width, szBlock.Width)
                    szBlockInside.Height += szBlock.Height
                    szBlockInside.Width += 5
                    szBlockInside.Height += 5
                End If
                Me.Area = New Rectangle(Me.Location, szBlockInside)
            End Sub

            ''' <summary>
            ''' Turns an absolute target into an offset. Example: moving from (5,5) to (120,5)
            ''' shifts this box and all nested boxes by (115,0).
            ''' </summary>
            Public Sub MoveToWithChild(ByVal v_pntPos As Point)
                Dim pntPosOld As Point = Me.Location
                Dim pntDiff As Point = New Point(v_pntPos.X - pntPosOld.X, v_pntPos.Y - pntPosOld.Y)
                Me.MoveWithDiffWithChild(pntDiff)
            End Sub

            Public Sub MoveWithDiffWithChild(ByVal v_pntDiff As Point)
                ' After MoveWith, the display rectangle is set to the new Area so the drawn box
                ' matches the model.
                Me.MoveWith(v_pntDiff)
                Me.DispItemAsBox.Rect = Me.Area

                If Not Me.Box.IsGrp Then Exit Sub

                Me.MoveChildWithDiff(v_pntDiff)
            End Sub

            Public Sub MoveChildWithDiff(ByVal v_pntDiff As Point)
                ' Each nested position moves by the same offset and passes it on to its own
                ' children, so a whole subtree keeps its inner arrangement.
                If Not Me.Box.IsGrp Then Exit Sub
                With DirectCast(Me.Box, CBoxExpGrp)
                    For Each oPos As CFuncGrpExp.CFuncBoxPosInf In .BoxPosList
                        oPos.MoveWithDiffWithChild(v_pntDiff)
                    Next
                End With
            End Sub

            '-------------------------------------------------
            '   Model Relation
            '-------------------------------------------------
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()
            End Sub

            Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
                MyBase.SetInfoToNode(v_ndGroup)
            End Sub

            Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
                MyBase.GetInfoByNode(v_ndGroup)
            End Sub

            Public Overrides Sub SetMdlLink()
                MyBase.SetMdlLink()
            End Sub

            Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
                If MyBase.HasDiff(v_mdlData) Then Return True
                Return False
            End Function

            Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
                MyBase.Copy(v_mdlData)
                Dim oBoxPos As CBoxExpGrp.CBoxPosInf = CType(v_mdlData, CBoxExpGrp.CBoxPosInf)

            End Sub

            Public Overrides Sub DeleteOprt()
                ' Deletion goes to the box itself; the base class DeleteOprt is not called from
                ' here.
                Me.Box.DeleteOprt()
            End Sub

            '-------------------------------------------------
            '   Constructor
            '-------------------------------------------------
            Friend Shared Shadows Function GetNewRec() As CBaseElm
                Return New CFuncBoxPosInf
            End Function

            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
                Dim strDscn As String = ""
                ' For directories, classes, blocks and functions, adds the element's overview code
                ' as one child node unless it is empty. Other kinds add nothing.
                Select Case Me.Box.CodeElm.ElmKind
                    Case CBase.EElmKind.DIR, CBase.EElmKind.CLAS, CBase.EElmKind.BLOCK, CBase.EElmKind.FUNC
                        strDscn = DirectCast(Me.Box.CodeElm, CBlock).GetOverviewCode
                        If strDscn <> "" Then v_oRootNode.AddChild(strDscn, "")
                End Select
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return Me.GetNewRec()
            End Function

            Protected Overrides Function pCreateBox(ByVal v_bIsGrp As Boolean) As CBoxExp
                ' Group boxes are created as CFuncGrpExp so nested groups use this file's layout;
                ' all other boxes come from the base class.
                If v_bIsGrp Then
                    Return CFuncGrpExp.GetNewRec
                Else
                    Return MyBase.pCreateBox(v_bIsGrp)
                End If
            End Function

            Private Sub New()
            End Sub
        End Class


        ''' <summary>
        ''' Line position for links. The constructor clears HasMemoAnyPos, and the description tree
        ''' gets an empty child node before the base entries.
        ''' </summary>
        Public Class CLinkPosInf
            Inherits CBoxExpGrp.CLinePosInf

            '-------------------------------------------------
            '   Model Relation
            '-------------------------------------------------
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()
            End Sub

            '-------------------------------------------------
            '   Constructor
            '-------------------------------------------------
            Friend Shared Shadows Function GetNewRec() As CBaseElm
                Return New CLinkPosInf
            End Function

            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
                v_oRootNode.AddChild("", "")
                MyBase.pSetDscnTree(v_oRootNode)
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return Me.GetNewRec()
            End Function

            Private Sub New()
                Me.HasMemoAnyPos = False
            End Sub
        End Class

    End Class

    '-------------------------------------------------
    '   Box Listem Creator 
    '-------------------------------------------------
    Public Class CFuncBoxItemCreator
        Inherits CBoxItemCreator
        ''' <summary>
        ''' Exposes pGetNewArrow, so every arrow from this creator is a CItemLink, the type
        ''' pSetFuncLink casts to.
        ''' </summary>
        Public Overrides Function GetNewArrow() As CElmLine
            Return pGetNewArrow()
        End Function

        Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
            ' Every box item is a CItemFuncBox, the type pSetFuncLink expects from DispItem.
            Return New CItemFuncBox
        End Function

        Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
            Return New CItemLink
        End Function

        ''' <summary>
        ''' Box item on a white background whose foreground draws only the title.
        ''' </summary>
        Public Class CItemFuncBox
            Inherits CBoxItemCreator.CItemBox
            Public DbgStr As String = ""
            Protected Overrides Sub pDrawForeGround(ByVal g As System.Drawing.Graphics)
                MyBase.pPutTitle(g)
            End Sub

            Public Overrides Sub DrawUpdate(ByVal g As System.Drawing.Graphics)
                MyBase.DrawUpdate(g)
            End Sub

            Public Sub New()
                Me.BgColor = Color.White
            End Sub
        End Class

        Public Class CItemLink
            Inherits CBoxItemCreator.CItemLine
            ''' <summary>
            ''' Links are drawn as slate-blue dash-dotted lines with no fill.
            ''' </summary>
            Public Sub New()
                Me.BorderColor = Color.SlateBlue
                Me.NoBg = True
                Me.LineStyle = CElmLine.ELineStyle.DashDotted
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Base diagram box. CodeElm is the code element shown, PosNode is the box's own position, used
    ''' by the function tree as its starting column, and TmpPosNode is the position that link
    ''' drawing and the file layout look up from a function's FuncMapExp.
    ''' </summary>
    Public Class CBoxExp
        Inherits CBaseElm

        Public CodeElm As CodeStruct.CodeElm.CBase

        Public TmpPosNode As CBoxExpGrp.CBoxPosInf

        Public PosNode As CBoxExpGrp.CBoxPosInf

        ''' <summary>
        ''' Code in this file casts any box whose IsGrp is True to a group type, so only group
        ''' classes may return True.
        ''' </summary>
        Public Overridable ReadOnly Property IsGrp As Boolean
            Get
                Return False
            End Get
        End Property

        '-------------------------------------------------
        '   Model Relation
        '-------------------------------------------------
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
        End Sub

        Public Overrides Sub SetMdlLink()
        End Sub

        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True
            Dim oBoxExpGrp As CBoxExpGrp = TryCast(v_mdlData, CBoxExpGrp)
            Return False
        End Function

        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            Dim oBoxExpGrp As CBoxExpGrp = TryCast(v_mdlData, CBoxExpGrp)

        End Sub

        Public Overrides Sub DeleteOprt()
            MyBase.DeleteOprt()
        End Sub

        '-------------------------------------------------
        '   Constructor
        '-------------------------------------------------
        Friend Shared Shadows Function GetNewRec() As CBaseElm
            Return New CBoxExp
        End Function

        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            Return Me.GetNewRec()
        End Function

        ''' <summary>
        ''' This box offers no edit form.
        ''' </summary>
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function
    End Class

End Namespace
