''' <summary>
''' Groups drawing elements so they can be moved, resized, saved and drawn as one element. Members
''' are kept in Items, keyed by Nm. Arrows that are not members but start or end on a member block
''' are kept apart in LinkFroms and LinkTos, so a move or resize shifts only their attached end. A
''' group built by MakeGrpByParentItem takes its bounds, cursor and resizing from that parent, the
''' base item. Otherwise its bounds come from a running box over the members, which AddItem and
''' ResetArea build and MoveItemWith shifts.
''' </summary>
Public Class CElmGrp
    Inherits CElm

    Private m_colItems As New Collection
    Private m_colLinkFroms As New Collection
    Private m_colLinkTos As New Collection
    Private m_itmBaseItem As CElm = Nothing

    ''' <summary>
    ''' Starts at the opposite extremes so the first ReflectItemSize call takes the item's own
    ''' edges; with no members the corners keep these values, which is why Rect checks Items.Count.
    ''' </summary>
    Private m_pntAreaFrom As New Point(Integer.MaxValue, Integer.MaxValue)
    Private m_pntAreaTo As New Point(Integer.MinValue, Integer.MinValue)

    Public ReadOnly Property Items() As Collection
        Get
            Return m_colItems
        End Get
    End Property

    Public ReadOnly Property LinkFroms() As Collection
        Get
            Return m_colLinkFroms
        End Get
    End Property

    Public ReadOnly Property LinkTos() As Collection
        Get
            Return m_colLinkTos
        End Get
    End Property

    Public ReadOnly Property HasBaseItem() As Boolean
        Get
            If IsNothing(m_itmBaseItem) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property BaseItem() As CElm
        Get
            Return m_itmBaseItem
        End Get
    End Property

    ''' <summary>
    ''' With a base item, the parent's rectangle is used. Otherwise the box runs between the area
    ''' corners, one pixel outside every member: one member with Left 10, Top 20, Right 50 and
    ''' Bottom 60 gives location (9,19) and size 42x42. The setter ignores its value.
    ''' </summary>
    Public Overrides Property Rect() As Rectangle
        Get
            If HasBaseItem Then
                Return BaseItem.Rect
            ElseIf Items.Count > 0 Then
                Return New Rectangle(m_pntAreaFrom, New Size(m_pntAreaTo.X - m_pntAreaFrom.X, m_pntAreaTo.Y - m_pntAreaFrom.Y))
            Else
                Return New Rectangle
            End If
        End Get
        Set(ByVal Value As Rectangle)
        End Set
    End Property

    ''' <summary>
    ''' Without a base item this is the top-left area corner, so it only holds a real position once
    ''' a member has been reflected. The setter ignores its value.
    ''' </summary>
    Public Overrides Property Location() As Point
        Get
            If HasBaseItem Then
                Return BaseItem.Location
            Else
                Return m_pntAreaFrom
            End If
        End Get
        Set(ByVal Value As Point)
        End Set
    End Property

    ''' <summary>
    ''' Collection.Add raises an error on a key that is already present, so two members with the
    ''' same Nm cannot both be added.
    ''' </summary>
    Friend Sub AddItem(ByVal v_oItem As CElm)
        Items.Add(v_oItem, v_oItem.Nm)
        ReflectItemSize(v_oItem)
    End Sub

    ''' <summary>
    ''' Only ever widens the box; shrinking takes ResetArea. With on these fields changes the stored
    ''' Point structures in place, because they are fields and not properties.
    ''' </summary>
    Friend Sub ReflectItemSize(ByVal v_oItem As CElm)
        With m_pntAreaFrom
            .X = Math.Min(v_oItem.Left - 1, .X)
            .Y = Math.Min(v_oItem.Top - 1, .Y)
        End With
        With m_pntAreaTo
            .X = Math.Max(v_oItem.Rect.Right + 1, .X)
            .Y = Math.Max(v_oItem.Rect.Bottom + 1, .Y)
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the box from nothing, so it also shrinks after members got smaller or moved apart.
    ''' </summary>
    Public Sub ResetArea()
        With m_pntAreaFrom
            .X = Integer.MaxValue
            .Y = Integer.MaxValue
        End With
        With m_pntAreaTo
            .X = Integer.MinValue
            .Y = Integer.MinValue
        End With
        For Each oItem As CElm In m_colItems
            ReflectItemSize(oItem)
        Next
    End Sub

    Public Overrides Sub SaveCurPos()
        If HasBaseItem Then
            Call m_itmBaseItem.SaveCurPos()
        Else
            For Each oItem As CElm In m_colItems
                Call oItem.SaveCurPos()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Leaves the base item and the area corners unchanged.
    ''' </summary>
    Public Sub Init()
        m_colItems.Clear()
        m_colLinkFroms.Clear()
        m_colLinkTos.Clear()
    End Sub

    ''' <summary>
    ''' A memo item that has a related parent counts as part of the group when that parent is a
    ''' member; matching uses Equals.
    ''' </summary>
    Public Function HasThisItem(ByVal v_oItem As CElm) As Boolean
        Dim oItm As CElm = v_oItem
        If oItm.IsMemoItem() AndAlso Not IsNothing(oItm.RelParent) Then
            oItm = oItm.RelParent
        End If
        For Each oMultiItm As CElm In m_colItems
            If oMultiItm.Equals(oItm) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds the parent first and then all descendants, depth first. The area corners are not
    ''' updated here, since Rect and Location are read from the base item. Link arrows are gathered
    ''' only when the parent is a block.
    ''' </summary>
    Public Sub MakeGrpByParentItem(ByVal v_itmParent As CElm)
        Init()
        m_itmBaseItem = v_itmParent
        m_colItems.Add(v_itmParent, v_itmParent.Nm)
        pSetChildItem(v_itmParent)
        If v_itmParent.ItemKind = EItemKind.BLOCK Then
            SetLinkArw()
        End If
    End Sub

    ''' <summary>
    ''' Only block members carry start and end arrows, so only they are scanned.
    ''' </summary>
    Friend Sub SetLinkArw()
        For Each oItem As CElm In m_colItems
            If oItem.ItemKind = EItemKind.BLOCK Then
                pSetLinkArwSub(oItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each member moves itself fully, while outside arrows move only the end that touches the
    ''' group.
    ''' </summary>
    Public Overrides Sub MoveItemWith(ByVal v_pntDiff As Point)
        With m_colItems
            For i As Integer = 1 To .Count
                DirectCast(.Item(i), CElm).MoveItemWithOwn(v_pntDiff)
            Next
        End With
        With m_colLinkFroms
            For i As Integer = 1 To .Count
                DirectCast(.Item(i), CElmLine).EdgeMoveWithFr(v_pntDiff)
            Next
        End With
        With m_colLinkTos
            For i As Integer = 1 To .Count
                DirectCast(.Item(i), CElmLine).EdgeMoveWithTo(v_pntDiff)
            Next
        End With
        MyBase.MoveItemWith(v_pntDiff)

        ' With a base item, Rect follows that item, which has already moved, so only the
        ' free-standing box is shifted.
        If Not HasBaseItem Then
            With m_pntAreaFrom
                .X += v_pntDiff.X
                .Y += v_pntDiff.Y
            End With
            With m_pntAreaTo
                .X += v_pntDiff.X
                .Y += v_pntDiff.Y
            End With
        End If
    End Sub

    ''' <summary>
    ''' Without a base item, a fresh CResizeLib picks the cursor.
    ''' </summary>
    Public Overrides Sub UpdateCurSor(ByVal v_oResizePnt As ResizePnt)
        If HasBaseItem Then
            Call BaseItem.UpdateCurSor(v_oResizePnt)
        Else
            Dim oResize As New CResizeLib
            Call oResize.UpdateCurSor(v_oResizePnt)
        End If
    End Sub

    Friend Overrides Sub ResizeItem(ByVal v_pntMousePos As Point, _
                                    ByVal v_oResizePnt As ResizePnt, _
                                    ByVal v_oResizeCtrl As CResizeLib)
        If HasBaseItem Then
            Call BaseItem.ResizeItem(v_pntMousePos, v_oResizePnt, v_oResizeCtrl)
        Else
            ' Rect is read from the area corners, which keep their old values until ResetArea at
            ' the end, so every mapping and Contains test below uses the bounds from before the
            ' resize.
            v_oResizeCtrl.MakeInfo(Rect, v_oResizePnt, v_pntMousePos)
            For Each oItem As CElm In m_colItems
                With oItem
                    Select Case .ItemKind
                        Case EItemKind.BLOCK
                            Dim oItemBlock As CElmBox = DirectCast(oItem, CElmBox)
                            Dim rct As Rectangle = oItemBlock.Rect
                            Dim pntFr As Point = v_oResizeCtrl.CalcNewPos(rct.Location)
                            Dim pntTo As Point = v_oResizeCtrl.CalcNewPos(New Point(rct.Right, rct.Bottom))
                            ' Mapping both corners and taking their difference makes width and
                            ' height follow the new corners; the difference Point is converted to
                            ' a Size.
                            oItemBlock.Rect = New Rectangle(pntFr, CType(New Point(pntTo.X - pntFr.X, pntTo.Y - pntFr.Y), Drawing.Size))
                        Case EItemKind.ARROW
                            Dim oItemLine As CElmLine = DirectCast(oItem, CElmLine)
                            ' Each end of a member arrow moves only if it lies inside the old
                            ' bounds.
                            If Rect.Contains(oItemLine.StartPnt) _
                            Then
                                Call oItemLine.EdgeMoveFr(v_oResizeCtrl.CalcNewPos(oItemLine.StartPnt))
                            End If
                            If Rect.Contains(oItemLine.EndPnt) _
                            Then
                                Call oItemLine.EdgeMoveTo(v_oResizeCtrl.CalcNewPos(oItemLine.EndPnt))
                            End If
                    End Select
                End With
            Next
            ' For outside arrows, only the end on the group's side moves, and only when it lies
            ' inside the old bounds.
            For Each oItm As CElm In m_colLinkFroms
                Dim oItemLine As CElmLine = DirectCast(oItm, CElmLine)
                If Rect.Contains(oItemLine.StartPnt) _
                Then
                    Call oItemLine.EdgeMoveFr(v_oResizeCtrl.CalcNewPos(oItemLine.StartPnt))
                End If
            Next
            For Each oItm As CElm In m_colLinkTos
                Dim oItemLine As CElmLine = DirectCast(oItm, CElmLine)
                If Rect.Contains(oItemLine.EndPnt) _
                Then
                    Call oItemLine.EdgeMoveTo(v_oResizeCtrl.CalcNewPos(oItemLine.EndPnt))
                End If
            Next
            ResetArea()
        End If
    End Sub

    ''' <summary>
    ''' CResizeLib adds the group's handles to the collection after the base class has filled it.
    ''' </summary>
    Friend Overrides Sub GetResizePoints(ByVal v_colResizePoints As Collection)
        MyBase.GetResizePoints(v_colResizePoints)
        Dim oRszeCtrl As New CResizeLib
        Call oRszeCtrl.MakeResizePoints(Me, v_colResizePoints)
    End Sub

    Public Sub DrawItemToThisArea(ByVal g As Graphics, ByVal v_rctArea As Rectangle)
        Dim pntTo As Point = v_rctArea.Location
        Dim pntLoc As Point = Location
        Dim sizMltpl As New PointF
        Dim sizItm As Size = Rect.Size
        ' The scale compares the target area with the span from the origin to the group's far
        ' corner: area 200x100 with Location (50,20) and size 150x80 gives 200/200 and 100/100, so
        ' a scale of 1 on both axes.
        sizMltpl.X = v_rctArea.Size.Width / (pntLoc.X + sizItm.Width)
        sizMltpl.Y = v_rctArea.Size.Height / (pntLoc.Y + sizItm.Height)

        Dim itmLoc As Point = Location
        ' CInt rounds halves to even, so 25 / 2 = 12.5 becomes 12; the drawing origin is shifted
        ' back by half the group's location.
        itmLoc.X = CInt(itmLoc.X / 2)
        itmLoc.Y = CInt(itmLoc.Y / 2)
        pntTo = pntTo - CType(itmLoc, Size)

        For Each oMlti As CElm In m_colItems
            ' Each member is handed the group's Mgr before it draws.
            oMlti.Mgr = Mgr
            oMlti.DrawTo(pntTo, sizMltpl, g)
        Next

    End Sub

    ''' <summary>
    ''' Descends only into block children, so children of other kinds are not added; a repeated Nm
    ''' raises an error from Collection.Add.
    ''' </summary>
    Private Sub pSetChildItem(ByVal v_itmParent As CElm)
        For i As Integer = 0 To v_itmParent.ChildItemCnt - 1
            Dim oChild As CElm = v_itmParent.ChildItemGet(i)
            m_colItems.Add(oChild, oChild.Nm)
            If oChild.ItemKind = EItemKind.BLOCK Then
                pSetChildItem(oChild)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Arrows that are already members are skipped, because they move with the items. The key check
    ''' stops an arrow that touches two member blocks from being added twice.
    ''' </summary>
    Private Sub pSetLinkArwSub(ByVal v_oBlk As CElmBox)
        With DirectCast(v_oBlk, CElmBox)
            For Each oLineArw As CElmLine In .StartLinkArrows
                If Not m_colItems.Contains(oLineArw.Nm) Then
                    With m_colLinkFroms
                        If Not .Contains(oLineArw.Nm) Then
                            Call .Add(oLineArw, oLineArw.Nm)
                        End If
                    End With
                End If
            Next
            For Each oLineArw As CElmLine In .EndLinkArrows
                If Not m_colItems.Contains(oLineArw.Nm) Then
                    With m_colLinkTos
                        If Not .Contains(oLineArw.Nm) Then
                            Call .Add(oLineArw, oLineArw.Nm)
                        End If
                    End With
                End If
            Next
        End With
    End Sub

    Public Sub New()
        ' Marks the element as a group for callers that branch on ItemKind.
        m_eItemKind = CElm.EItemKind.GROUP
    End Sub

End Class
