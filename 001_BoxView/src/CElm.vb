' Base class for drawable items held by a manager object. Each item keeps style settings, a
' containment tree of child items, and a keyed list of related memo boxes that follow it when it
' is drawn, moved, saved or given a manager. DrawUpdate saves the graphics smoothing mode, turns
' antialiasing on, runs the overridable background, image and foreground steps, restores the mode,
' and then draws each visible related item with this item's offset and scale. DrawTo sets that
' offset and scale for one draw only, and the pCalcMod helpers apply them to positions and sizes.
' Text drawing can paint yellow boxes behind each occurrence of the manager panel's highlight
' text, measuring wrapped occurrences one line at a time.
Option Strict On

''' <summary>
''' Geometry and hit members return defaults here (Location and Rect give empty values, ChkHit gives
''' False), so subclasses override them. m_eItemKind is never assigned in this class, so it keeps
''' its default BLOCK unless a subclass sets it.
''' </summary>
Public Class CElm

    ''' <summary>
    ''' Half the side of the square hit area built around each resize point.
    ''' </summary>
    Const CHK_RAD As Integer = 4
    ''' <summary>
    ''' Friend so the manager can set it directly; setting it through Mgr instead also passes it on
    ''' to the related items.
    ''' </summary>
    Friend m_oMgr As CElmMgr
    Protected m_eItemKind As EItemKind
    Private m_sNm As String = ""
    Protected m_sText As String = ""
    Protected m_sSubTitle As String = ""
    Private m_oLinkObj As Object = Nothing
    Private m_fntFont As Font = Nothing
    Private m_fntSubFont As Font = Nothing
    Private m_clrFontColor As Color = Color.DarkSlateGray
    Private m_clrFontBorderColor As Color = Color.Black
    ''' <summary>
    ''' Starts at -1, and AddChildItemToMgr puts it back to -1 before handing an item to the
    ''' manager.
    ''' </summary>
    Private m_iZOrderIdx As Integer = -1
    Private m_sToolTipText As String = ""
    ''' <summary>
    ''' Drawn by pDrawImage: fitted into the item's area when ImageSizeFill is set, otherwise placed
    ''' at m_rctImageRect relative to the item's drawn area.
    ''' </summary>
    Protected m_oImage As Image
    Protected m_rctImageRect As Rectangle
    Private m_bImageSizeFill As Boolean = False
    Private m_iImageFillMargin As Integer = 10
    Private m_oParentItem As CElm = Nothing
    ''' <summary>
    ''' Unkeyed 1-based Collection of contained items, filled by ContainItem and emptied by
    ''' ContainBreakItem or ClrFullLink.
    ''' </summary>
    Private m_colChildItems As New Collection
    ''' <summary>
    ''' Related memo boxes keyed by their Nm. They are drawn after this item and moved, saved and
    ''' given the manager along with it.
    ''' </summary>
    Private m_colRelItems As New Collection
    ''' <summary>
    ''' Set only on the memo side by AddRelMemo. ViewFont and GetResizePointsToRelParent climb
    ''' through it.
    ''' </summary>
    Private m_oRelParent As CElm
    Private m_bNoHitCheck As Boolean = False
    ''' <summary>
    ''' Filled by pSaveSmoothingMode at the start of DrawUpdate, so image drawing and the end of the
    ''' draw can restore the caller's mode.
    ''' </summary>
    Private m_eSmgMode As Drawing2D.SmoothingMode
    ''' <summary>
    ''' pDrawText saves the caller's pixel offset mode here and puts it back after drawing the
    ''' string.
    ''' </summary>
    Private m_ePxlOfstMode As Drawing2D.PixelOffsetMode
    Private m_bIsMod As Boolean = False
    Private m_bMakeByClick As Boolean = True
    Private m_szDefSize As Size
    Private m_clrBgColor As Color = Color.Aqua
    Private m_clrBorderColor As Color = Color.Gray
    Private m_bNoBg As Boolean = False
    Private m_bNoFrame As Boolean = False
    Protected m_bHasShadow As Boolean = True
    ''' <summary>
    ''' Offset and scale for the current draw only. DrawTo sets them and then returns them to (0,0)
    ''' and (1,1).
    ''' </summary>
    Protected m_pntOffsetPos As New Point(0, 0)
    Protected m_fpntDrawRate As New PointF(1.0F, 1.0F)
    ''' <summary>
    ''' Last-resort font shared by every instance, used by ViewFont when no manager is attached.
    ''' </summary>
    Private Shared ms_fntBaseFont As Font = New Font("MS UI Gothic", 9)
    Private m_bVisible As Boolean = True

    Public Event ContainLinkBroken(ByVal v_oBlk As CElmBox, ByVal v_oChild As CElm)

    Public Enum EItemKind
        BLOCK
        ARROW
        TABLE
        GROUP
    End Enum

    ''' <summary>
    ''' A resize handle of an owner item: its edge point, the square hit area around that point, and
    ''' an integer key supplied by the creator.
    ''' </summary>
    Public Class ResizePnt
        Private m_oOwnerItem As CElm
        Private m_ptEdgePnt As PointF
        Private m_rctArea As Rectangle
        Private m_iKeyIdx As Integer

        Public Sub New(ByVal v_oOwnerItem As CElm, ByVal v_ptEdgePnt As PointF, ByVal v_iKeyIdx As Integer)
            m_oOwnerItem = v_oOwnerItem
            m_ptEdgePnt = v_ptEdgePnt
            m_iKeyIdx = v_iKeyIdx

            With m_ptEdgePnt
                ' The area is centred on the edge point with CInt rounding. For example, edge
                ' (50.6, 30.2) gives the rectangle (47, 26, 8, 8).
                Me.Area = New Rectangle(CInt(.X - CElm.CHK_RAD), CInt(.Y - CElm.CHK_RAD), CElm.CHK_RAD * 2, CElm.CHK_RAD * 2)
            End With
        End Sub

        Public Property OwnerItem() As CElm
            Get
                Return m_oOwnerItem
            End Get
            Set(ByVal value As CElm)
                m_oOwnerItem = value
            End Set
        End Property

        Public Property Area() As Rectangle
            Get
                Return m_rctArea
            End Get
            Set(ByVal value As Rectangle)
                m_rctArea = value
            End Set
        End Property

        Public Property EdgePnt() As PointF
            Get
                Return m_ptEdgePnt
            End Get
            Set(ByVal value As PointF)

            End Set
        End Property

        Public Property KeyIdx() As Integer
            Get
                Return m_iKeyIdx
            End Get
            Set(ByVal value As Integer)
                m_iKeyIdx = value
            End Set
        End Property

    End Class

    Public Property Mgr() As CElmMgr
        Get
            Return m_oMgr
        End Get
        Set(ByVal value As CElmMgr)
            ' Each related item's own setter repeats this step, so the manager reaches memos of
            ' memos at any depth.
            m_oMgr = value
            For Each oRelItem As CElm In RelItems
                oRelItem.Mgr = Mgr
            Next
        End Set
    End Property

    Public ReadOnly Property ItemKind() As EItemKind
        Get
            Return m_eItemKind
        End Get
    End Property

    Public Property Nm() As String
        Get
            Return m_sNm
        End Get
        Set(ByVal value As String)
            m_sNm = value
        End Set
    End Property

    Public Property LinkObj() As Object
        Get
            Return m_oLinkObj
        End Get
        Set(value As Object)
            m_oLinkObj = value
        End Set
    End Property

    Public Property Txt() As String
        Get
            Return m_sText
        End Get
        Set(ByVal value As String)
            m_sText = value
        End Set
    End Property

    Public Property LabelTxt() As String
        Get
            Return m_sSubTitle
        End Get
        Set(ByVal value As String)
            m_sSubTitle = value
        End Set
    End Property

    Public Overridable Property BgColor() As Color
        Get
            Return m_clrBgColor
        End Get
        Set(ByVal value As Color)
            m_clrBgColor = value
        End Set
    End Property

    Public Overridable Property BorderColor() As Color
        Get
            Return m_clrBorderColor
        End Get
        Set(ByVal value As Color)
            m_clrBorderColor = value
        End Set
    End Property

    Public Property NoBg() As Boolean
        Get
            Return m_bNoBg
        End Get
        Set(ByVal value As Boolean)
            m_bNoBg = value
        End Set
    End Property

    Public Property NoFrame() As Boolean
        Get
            Return m_bNoFrame
        End Get
        Set(ByVal value As Boolean)
            m_bNoFrame = value
        End Set
    End Property

    Public Property HasShadow() As Boolean
        Get
            Return m_bHasShadow
        End Get
        Set(ByVal value As Boolean)
            m_bHasShadow = value
        End Set
    End Property

    Public Property NoHitCheck() As Boolean
        Get
            ' Hidden items report True whatever the stored flag holds, so they are skipped by hit
            ' and resize-point checks.
            If Visible = False Then
                Return True
            End If
            Return m_bNoHitCheck
        End Get
        Set(ByVal value As Boolean)
            m_bNoHitCheck = value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return m_fntFont
        End Get
        Set(ByVal value As Font)
            m_fntFont = value
        End Set
    End Property

    Public ReadOnly Property ViewFont() As Font
        Get
            ' Fallback order: own font; then, for BLOCK items, the RelParent's resolved font or
            ' else the manager's block font; for every other kind, the manager's arrow font; then
            ' the manager's base font; then the shared default.
            If IsNothing(m_fntFont) = False Then
                Return m_fntFont
            Else
                Select Case ItemKind
                    Case EItemKind.BLOCK
                        ' A memo box with no font of its own takes whatever its owner resolves,
                        ' recursively up the RelParent chain.
                        If IsNothing(Me.RelParent) = False Then
                            Return Me.RelParent.ViewFont
                        ElseIf Not (IsNothing(m_oMgr) OrElse IsNothing(m_oMgr.BaseBlkFont)) Then
                            Return m_oMgr.BaseBlkFont
                        End If
                    Case Else
                        If Not (IsNothing(m_oMgr) OrElse IsNothing(m_oMgr.BaseArwFont)) Then
                            Return m_oMgr.BaseArwFont
                        End If
                End Select

                ' Reached when no kind-specific base font is available, including a BLOCK whose
                ' manager has no BaseBlkFont.
                If IsNothing(m_oMgr) = False Then
                    Return m_oMgr.BaseFont
                Else
                    Return ms_fntBaseFont
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property ViewSubFont() As Font
        Get
            If IsNothing(m_fntSubFont) = False Then
                Return m_fntSubFont
            Else
                ' Without a sub font, sub text uses the same resolved font as the main text.
                Return ViewFont
            End If
        End Get
    End Property

    Public Property SubFont() As Font
        Get
            Return m_fntSubFont
        End Get
        Set(ByVal value As Font)
            m_fntSubFont = value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return m_clrFontColor
        End Get
        Set(ByVal value As Color)
            m_clrFontColor = value
        End Set
    End Property

    Public Property FontBorderColor() As Color
        Get
            Return m_clrFontBorderColor
        End Get
        Set(ByVal value As Color)
            m_clrFontBorderColor = value
        End Set
    End Property

    Public Overridable Property Left() As Integer
        Get
            ' Left and Top are derived from Location, so a subclass only needs to override
            ' Location for both to work.
            Return Me.Location.X
        End Get
        Set(ByVal value As Integer)
            Me.Location = New Point(value, Me.Location.Y)
        End Set
    End Property

    Public Overridable Property Top() As Integer
        Get
            Return Me.Location.Y
        End Get
        Set(ByVal value As Integer)
            Me.Location = New Point(Me.Location.X, value)
        End Set
    End Property

    Public Overridable Property Location() As Point
        Get
            ' The base returns Point.Empty, (0,0), so Left, Top and MoveItemTo need a subclass
            ' override to give real positions.
            Return Nothing
        End Get
        Set(ByVal value As Point)
            Dim oPnt As Point = Me.Location
            ' Moves only when the point actually changes. MoveItemTo turns the absolute target
            ' into a delta.
            If oPnt.X <> value.X Or oPnt.Y <> value.Y Then
                MoveItemTo(value)
            End If
        End Set
    End Property

    Public Overridable Property Rect() As Rectangle
        Get
            ' The base returns an empty Rectangle, which IsContained and pCalcModArea then use as
            ' it stands.
            Return Nothing
        End Get
        Set(ByVal value As Rectangle)
        End Set
    End Property

    Public Property ZOrderIdx() As Integer
        Get
            Return m_iZOrderIdx
        End Get
        Set(ByVal value As Integer)
            m_iZOrderIdx = value
        End Set
    End Property

    Public Overridable Property ToolTipText() As String
        Get
            Return m_sToolTipText
        End Get
        Set(value As String)
            m_sToolTipText = value
        End Set
    End Property

    Public Property ParentItem() As CElm
        Get
            Return m_oParentItem
        End Get
        Set(ByVal value As CElm)
            m_oParentItem = value
        End Set
    End Property

    Public ReadOnly Property ChildItemCnt() As Integer
        Get
            Return m_colChildItems.Count
        End Get
    End Property

    Public ReadOnly Property ChildItems() As Collection
        Get
            Return m_colChildItems
        End Get
    End Property

    Public ReadOnly Property RelItems() As Collection
        Get
            Return m_colRelItems
        End Get
    End Property

    Public ReadOnly Property RelParent() As CElm
        Get
            Return m_oRelParent
        End Get
    End Property

    Public Property MakeByClick() As Boolean
        Get
            Return m_bMakeByClick
        End Get
        Set(ByVal value As Boolean)
            m_bMakeByClick = value
        End Set
    End Property

    Public Property DefSize() As Size
        Get
            Return m_szDefSize
        End Get
        Set(ByVal value As Size)
            m_szDefSize = value
        End Set
    End Property

    Public Property ImageSizeFill() As Boolean
        Get
            Return m_bImageSizeFill
        End Get
        Set(ByVal value As Boolean)
            m_bImageSizeFill = value
        End Set
    End Property

    Public Overridable Property Visible() As Boolean
        Get
            Return m_bVisible
        End Get
        Set(value As Boolean)
            m_bVisible = value
        End Set
    End Property

    Public Property ImageFillMargin() As Integer
        Get
            Return m_iImageFillMargin
        End Get
        Set(ByVal value As Integer)
            m_iImageFillMargin = value
        End Set
    End Property

    Public Function IsMemoItem() As Boolean
        With Me
            ' Precondition: any item of kind BLOCK must be a CElmBox, or DirectCast throws
            ' InvalidCastException.
            Select Case .ItemKind
                Case EItemKind.BLOCK
                    Return DirectCast(Me, CElmBox).IsMemo
                Case Else
                    Return False
            End Select
        End With
    End Function

    Public Overridable Sub ClrFullLink(ByVal v_bRaiseEvent As Boolean)
        ' CType of Nothing yields Nothing, so the cast is harmless when there is no parent. A
        ' parent that is not a CElmBox throws InvalidCastException.
        Dim oBlk As CElmBox = CType(Me.ParentItem, CElmBox)
        If IsNothing(Me.ParentItem) = False Then
            ' Both sides of the link are cleared before the event is raised, so handlers already
            ' see the item detached.
            oBlk.ChildItemRemove(Me)
            Me.ParentItem = Nothing
            If v_bRaiseEvent Then
                pRaiseContainLinkBroken(oBlk, Me)
            End If
        End If
    End Sub

    Public Function IsMod() As Boolean
        Return m_bIsMod
    End Function

    ''' <summary>
    ''' True when this item is v_oItem itself or any ancestor on v_oItem's ParentItem chain. At the
    ''' root the function falls through and returns its default, False.
    ''' </summary>
    Public Function ChkParentEqual(ByVal v_oItem As CElm) As Boolean
        If Me.Equals(v_oItem) Then
            Return True
        End If
        If IsNothing(v_oItem.ParentItem) = False Then
            ' Example: with chain C -> B -> A, calling A.ChkParentEqual(C) checks C, then B, then
            ' A, and returns True.
            Return ChkParentEqual(v_oItem.ParentItem)
        End If
    End Function

    Public Overridable Sub SetDefSize()
    End Sub

    Public Sub SetRelItemsAutoSize(ByVal v_bAutoSize As Boolean)
        With Me.RelItems
            For i As Integer = 0 To .Count - 1
                ' Every related item must be a CElmBox. The zero-based loop index is shifted by
                ' one for the 1-based Collection.
                CType(.Item(i + 1), CElmBox).AutoSize = v_bAutoSize
            Next
        End With
    End Sub

    Public Sub AddRelMemo(ByVal v_itmMemo As CElmBox)
        v_itmMemo.IsMemo = True
        ' Collection.Add throws ArgumentException if another related item already uses this name
        ' as its key.
        m_colRelItems.Add(v_itmMemo, v_itmMemo.Nm)
        v_itmMemo.m_oRelParent = Me
        ' Mgr is assigned after RelParent, and its setter passes the manager on to the memo's own
        ' related items.
        v_itmMemo.Mgr = Me.Mgr
    End Sub

    Public Sub AddChildItemToMgr(ByVal v_bRecur As Boolean)
        If Me.ChildItemCnt = 0 Then
            Exit Sub
        End If
        For Each oItem As CElm In Me.ChildItems
            ' Each child, and with v_bRecur every descendant, is reset to -1 before being
            ' registered. Mgr must not be Nothing.
            oItem.ZOrderIdx = -1
            Me.Mgr.AddItem(oItem)
            If v_bRecur Then
                If oItem.ChildItems.Count > 0 Then
                    oItem.AddChildItemToMgr(v_bRecur)
                End If
            End If
        Next
    End Sub

    Public Function GetBaseItemIfGrp() As CElm
        With Me
            If .ItemKind = EItemKind.GROUP Then
                ' Groups stand in for their BaseItem, so callers get the underlying item.
                ' Non-group items return themselves.
                Return DirectCast(Me, CElmGrp).BaseItem
            Else
                Return Me
            End If
        End With
    End Function

    Public Sub ContainItem(ByVal v_oChildItem As CElm)
        ' Keeps both sides of the containment link. There is no check for an existing parent or a
        ' duplicate entry.
        Me.ChildItemAdd(v_oChildItem)
        v_oChildItem.ParentItem = Me
    End Sub

    Public Sub ContainBreakItem(ByVal v_oChildItem As CElm)
        Me.ChildItemRemove(v_oChildItem)
        v_oChildItem.ParentItem = Nothing
    End Sub

    Public Function ChildItemGet(ByVal v_iIdx As Integer) As CElm
        ' Takes a zero-based index over the 1-based Collection, so ChildItemGet(0) is the first
        ' child. An out-of-range index throws.
        Return CType(m_colChildItems.Item(v_iIdx + 1), CElm)
    End Function

    Public Sub ChildItemAdd(ByVal v_oItem As CElm)
        m_colChildItems.Add(v_oItem)
    End Sub

    Public Sub ChildItemRemove(ByVal v_oItem As CElm)
        With Me.m_colChildItems
            For i As Integer = 1 To .Count
                Dim oItem As CElm = CType(.Item(i), CElm)
                If v_oItem.Equals(oItem) Then
                    ' Exit For is required: the loop bound was fixed at the original Count, so
                    ' after Remove shifts the items, continuing would read past the end. Only the
                    ' first match is removed, and an absent item leaves the list unchanged.
                    .Remove(i)
                    Exit For
                End If
            Next
        End With
    End Sub

    Public Function ChildItemChk(ByVal v_oItem As CElm) As Boolean
        With Me.m_colChildItems
            For i As Integer = 1 To .Count
                Dim oItem As CElm = CType(.Item(i), CElm)
                If v_oItem.Equals(oItem) Then
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Depth-first search: direct children are checked first, then each child's subtree in order.
    ''' </summary>
    Public Function ChildItemChkFull(ByVal v_oItem As CElm) As Boolean
        If ChildItemChk(v_oItem) Then
            Return True
        End If
        With Me.m_colChildItems
            For i As Integer = 0 To .Count - 1
                Dim oItem As CElm = CType(.Item(i + 1), CElm)
                If oItem.ChildItemChkFull(v_oItem) Then
                    Return True
                End If
            Next
            Return False
        End With
    End Function

    Public Sub SetImage(ByVal v_oImage As Image, ByVal v_rctArea As Rectangle)
        m_oImage = v_oImage
        m_rctImageRect = v_rctArea
    End Sub

    Public Sub SetImageAsFill(ByVal v_oImage As Image, ByVal v_iMargin As Integer)
        m_oImage = v_oImage
        ImageSizeFill = True
        ImageFillMargin = v_iMargin
    End Sub

    ''' <summary>
    ''' An empty body returns False, so items without an override are never hit.
    ''' </summary>
    Public Overridable Function ChkHit(ByVal v_iX As Integer, ByVal v_iY As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Checks only the direct related items and returns the first hit in collection order, or
    ''' Nothing.
    ''' </summary>
    Public Function ChkHitRel(ByVal v_iX As Integer, ByVal v_iY As Integer) As CElm
        With Me.RelItems
            For i As Integer = 1 To .Count
                Dim oItem As CElm = CType(.Item(i), CElm)
                If oItem.ChkHit(v_iX, v_iY) Then
                    Return oItem
                End If
            Next
            Return Nothing
        End With
    End Function

    Public Sub SetSelected()
        ' Shows a constant message box and changes no state.
        MsgBox("‚Ü‚¾Žg—p‚Å‚«‚È‚¢" & ChrW(&H81) & "BƒAƒCƒeƒ€‚©‚çƒ`ƒƒ" & ChrW(&H81) & "[ƒg‚ÌŽQ" & ChrW(&H8F) & "Æ‚ª•K—v" & ChrW(&H81) & "I" & ChrW(&H81) & "I")
    End Sub

    Public Overridable Sub UpdateCurSor(ByVal v_oResizePnt As ResizePnt)
    End Sub

    Public Overridable Sub MoveItemTo(ByVal v_pntToPos As Point)
        ' Example: moving from Location (10,20) to (15,5) passes the delta (5,-15) to
        ' MoveItemWith.
        Dim oPnt As Point = Me.Location
        MoveItemWith(New Point(v_pntToPos.X - oPnt.X, v_pntToPos.Y - oPnt.Y))
    End Sub

    ''' <summary>
    ''' The base moves only the related memo boxes, each cast to CElmBox, by the same delta.
    ''' </summary>
    Public Overridable Sub MoveItemWith(ByVal v_pntDiff As Point)
        With Me.m_colRelItems
            For i As Integer = 1 To .Count
                CType(.Item(i), CElmBox).MoveItemWith(v_pntDiff)
            Next
        End With
    End Sub

    Public Overridable Sub MoveItemWithChild(ByVal v_pntDiff As Point)
        ' Moves this item, then every descendant through the containment tree, all by the same
        ' delta.
        MoveItemWith(v_pntDiff)
        For Each oChildItem As CElm In Me.ChildItems
            oChildItem.MoveItemWithChild(v_pntDiff)
        Next
    End Sub

    ''' <summary>
    ''' In this class it does the same as MoveItemWith, as a separately overridable entry point.
    ''' </summary>
    Public Overridable Sub MoveItemWithOwn(ByVal v_pntDiff As Point)
        With Me.m_colRelItems
            For i As Integer = 1 To .Count
                CType(.Item(i), CElmBox).MoveItemWith(v_pntDiff)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The base has no position of its own to save and only passes the call to children and related
    ''' items.
    ''' </summary>
    Public Overridable Sub SaveCurPos()
        For Each oChild As CElm In Me.m_colChildItems
            oChild.SaveCurPos()
        Next
        For Each oChild As CElm In Me.m_colRelItems
            oChild.SaveCurPos()
        Next
    End Sub

    Public Overridable Function HasLastPos() As Boolean
        Return False
    End Function

    Friend Overridable Sub ResizeItem(ByVal v_pntMousePos As Point, ByVal v_oResizePnt As ResizePnt, ByVal v_oResizeCtrl As CResizeLib)
    End Sub

    Public Function MakeGrpItem() As CElmGrp
        Dim oGrp As New CElmGrp
        oGrp.MakeGrpByParentItem(Me)
        Return oGrp
    End Function

    Public Overridable Function CanContain(ByVal v_oItem As CElm) As Boolean
        Return True
    End Function

    Public Overridable Function CanContainAny() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Edges count as inside. For example, Rect (10,10,20,20) is contained in (0,0,30,30), because
    ''' Right 30 is not greater than 30.
    ''' </summary>
    Public Function IsContained(ByVal v_rctArea As Rectangle) As Boolean
        Dim rctArea As Rectangle = Me.Rect
        If rctArea.Left < v_rctArea.Left Then
            Return False
        ElseIf rctArea.Right > v_rctArea.Right Then
            Return False
        ElseIf rctArea.Top < v_rctArea.Top Then
            Return False
        ElseIf rctArea.Bottom > v_rctArea.Bottom Then
            Return False
        End If
        Return True
    End Function

    Public Overridable Sub DrawUpdate(ByVal g As Graphics)
        ' Antialiasing is on for the overridable steps, and the caller's mode is restored before
        ' related items draw and save it again.
        pSaveSmoothingMode(g)
        pSetSmoothingModeToAntiArias(g)

        pDrawBackGround(g)
        pDrawImage(g)
        pDrawForeGround(g)

        pResetSmoothingMode(g)

        With Me.m_colRelItems
            For i As Integer = 1 To .Count
                Dim oRelItem As CElm = CType(.Item(i), CElm)
                If oRelItem.Visible Then
                    ' Related items draw after this item's foreground, so they appear on top and
                    ' inherit any offset and scale set by DrawTo.
                    oRelItem.DrawTo(Me.m_pntOffsetPos, Me.m_fpntDrawRate, g)
                End If
            Next
        End With
    End Sub

    Public Sub DrawTo(ByVal v_pntOffset As Point, ByVal g As Graphics)
        Me.m_pntOffsetPos = v_pntOffset
        DrawUpdate(g)
        ' The reset keeps a later DrawUpdate from reusing this offset.
        Me.m_pntOffsetPos = New Point(0, 0)
    End Sub

    Public Sub DrawTo(ByVal v_pntOffset As Point, ByVal v_fpntRate As PointF, ByVal g As Graphics)
        Me.m_pntOffsetPos = v_pntOffset
        Me.m_fpntDrawRate = v_fpntRate
        DrawUpdate(g)
        Me.m_pntOffsetPos = New Point(0, 0)
        Me.m_fpntDrawRate = New PointF(1.0F, 1.0F)
    End Sub

    Public Function CalcStringSize(ByVal g As Graphics, ByVal v_sStr As String) As Size
        ' Measures with a 1000-wide layout, so longer text wraps. ToSize truncates the fractional
        ' size.
        Return pCalcStringSize(g, v_sStr, 1000, Me.ViewFont).ToSize
    End Function

    Protected Sub pRaiseContainLinkBroken(ByVal v_oBlk As CElmBox, ByVal v_oChild As CElm)
        RaiseEvent ContainLinkBroken(v_oBlk, v_oChild)
    End Sub

    Protected Sub pSaveSmoothingMode(ByVal g As Graphics)
        m_eSmgMode = g.SmoothingMode
    End Sub

    Protected Sub pSetSmoothingModeToAntiArias(ByVal g As Graphics)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    End Sub

    Protected Sub pResetSmoothingMode(ByVal g As Graphics)
        g.SmoothingMode = m_eSmgMode
    End Sub

    Friend Overridable Sub GetResizePoints(ByVal v_colPntF As Collection)
    End Sub

    ''' <summary>
    ''' Collects points from related items only, never this item's own: upward through RelParents if
    ''' this is a memo, otherwise downward through all related descendants.
    ''' </summary>
    Friend Sub GetResizePointsOfRelItem(ByVal v_colPntF As Collection)
        If Me.RelParent IsNot Nothing Then
            GetResizePointsToRelParent(v_colPntF)
        Else
            GetResizePointsToRelChild(v_colPntF)
        End If
    End Sub

    Friend Sub GetResizePointsToRelParent(ByVal v_colPntF As Collection)
        If Me.RelParent IsNot Nothing Then
            With Me.RelParent
                ' A relative with NoHitCheck, or hidden, adds no points, but the walk still
                ' continues past it.
                If .NoHitCheck = False Then
                    .GetResizePoints(v_colPntF)
                End If
                .GetResizePointsToRelParent(v_colPntF)
            End With
        End If
    End Sub

    Friend Sub GetResizePointsToRelChild(ByVal v_colPntF As Collection)
        For Each oRelItem As CElm In Me.RelItems
            With oRelItem
                If .NoHitCheck = False Then
                    oRelItem.GetResizePoints(v_colPntF)
                End If
                oRelItem.GetResizePointsToRelChild(v_colPntF)
            End With
        Next
    End Sub

    Protected Overridable Sub pDrawBackGround(ByVal g As Graphics)
    End Sub

    Protected Overridable Sub pDrawForeGround(ByVal g As Graphics)
    End Sub

    Protected Overridable Sub pDrawImage(ByVal g As Graphics)
        If IsNothing(m_oImage) = False Then
            ' The image is drawn with the caller's saved smoothing mode, then antialiasing is
            ' turned back on for the later drawing steps.
            pResetSmoothingMode(g)

            Dim oPjPos As Point, oPjSize As Size
            Dim oPjArea As Rectangle = pCalcModArea()
            If Me.ImageSizeFill Then
                ' Fill mode insets by the margin on every side. Area (0,0,100,60) with margin 10
                ' gives position (10,10) and size 80x40.
                oPjPos = New Point(oPjArea.Left + Me.ImageFillMargin, oPjArea.Top + Me.ImageFillMargin)
                oPjSize = New Size(oPjArea.Width - 2 * ImageFillMargin, oPjArea.Height - 2 * Me.ImageFillMargin)
            Else
                Dim oRct As Rectangle = pCalcModArea(m_rctImageRect)
                ' When an offset is set, pCalcModArea has already added it to oRct, so subtracting
                ' it leaves the image placed relative to the drawn area. For example, item Rect at
                ' (10,20) with offset (100,0) draws at (110,20), and image rect (5,5) then lands
                ' at (115,25).
                oPjPos = New Point(oPjArea.Left + oRct.Left - m_pntOffsetPos.X, oPjArea.Top + oRct.Top - m_pntOffsetPos.Y)
                oPjSize = oRct.Size
            End If
            Dim oRctDraw As New Rectangle(oPjPos, oPjSize)
            g.DrawImage(m_oImage, oRctDraw)

            pSetSmoothingModeToAntiArias(g)
        End If
    End Sub

    Protected Function pCalcModArea() As Rectangle
        Return pCalcModArea(Me.Rect)
    End Function

    Protected Function pCalcModArea(ByVal v_rctFrom As Rectangle) As Rectangle
        Dim oRct As Rectangle = v_rctFrom
        ' The location is scaled and shifted only when an offset is set. The size is scaled
        ' whenever either rate differs from 1.
        If m_pntOffsetPos.X <> 0 Or m_pntOffsetPos.Y <> 0 Then
            oRct.Location = pCalcModPos(oRct.Location)
        End If
        If m_fpntDrawRate.X <> 1 Or m_fpntDrawRate.Y <> 1 Then
            oRct.Size = New Size(CInt(oRct.Width * m_fpntDrawRate.X), CInt(oRct.Height * m_fpntDrawRate.Y))
        End If
        Return oRct
    End Function

    Protected Function pCalcModPos(ByVal v_pntPos As Point) As Point
        Dim oPntF As PointF = CType(v_pntPos, PointF)
        oPntF = pCalcModPos(oPntF)
        ' Point.Round rounds each coordinate to the nearest integer.
        Return Point.Round(oPntF)
    End Function

    Protected Function pCalcModPos(ByVal v_pntPos As PointF) As PointF
        Dim oPntF As PointF = v_pntPos
        ' Scaling comes before the shift. For example, (10,20) with rate (2,0.5) and offset
        ' (100,0) becomes (20,10) and then (120,10).
        If m_fpntDrawRate.X <> 1 Or m_fpntDrawRate.Y <> 1 Then
            oPntF.X = CSng(oPntF.X * m_fpntDrawRate.X)
            oPntF.Y = CSng(oPntF.Y * m_fpntDrawRate.Y)
        End If
        If Me.m_pntOffsetPos.X <> 0 Or Me.m_pntOffsetPos.Y <> 0 Then
            oPntF.X = CSng(oPntF.X + Me.m_pntOffsetPos.X)
            oPntF.Y = CSng(oPntF.Y + Me.m_pntOffsetPos.Y)
        End If
        Return oPntF
    End Function

    Protected Sub pDrawImage(ByVal g As Graphics, ByVal v_oImage As Image, ByVal v_rctArea As Rectangle)
        ' Same smoothing swap as pDrawImage: the caller's mode is used for the bitmap, then
        ' antialiasing is restored.
        pResetSmoothingMode(g)
        g.DrawImage(v_oImage, v_rctArea)
        pSetSmoothingModeToAntiArias(g)
    End Sub

    Protected Sub pDrawTitle(ByVal g As Graphics, ByVal v_rctArea As Rectangle)
        pDrawText(g, Me.Txt, v_rctArea)
    End Sub

    Protected Sub pDrawLabel(ByVal g As Graphics, ByVal v_rctArea As Rectangle)
        pDrawText(g, Me.LabelTxt, v_rctArea)
        ' The label text gets a one-pixel gray frame around its area. Titles drawn by pDrawTitle
        ' get none.
        Using oPen As New Pen(Color.Gray, 1)
            g.DrawRectangle(oPen, v_rctArea)
        End Using
    End Sub

    Protected Function pCalcStringSize(ByVal g As Graphics, ByVal v_sStr As String, ByVal v_iWidth As Integer, ByVal v_fntFont As Font) As SizeF
        ' A default StringFormat, so the width only limits wrapping.
        Dim oStrFmt As New StringFormat
        Return g.MeasureString(v_sStr, v_fntFont, v_iWidth, oStrFmt)
    End Function

    Protected Sub pDrawText(ByVal g As Graphics, ByVal v_sText As String, ByVal v_rctStrArea As RectangleF)
        pDrawText(g, v_sText, v_rctStrArea, 0)
    End Sub

    Protected Sub pDrawText(ByVal g As Graphics, ByVal v_sText As String, ByVal v_rctStrArea As RectangleF, ByVal v_iMargin As Integer)
        Dim oStrFmt As New StringFormat
        pDrawText(g, v_sText, v_rctStrArea, v_iMargin, oStrFmt)
    End Sub

    Protected Sub pDrawText(ByVal g As Graphics, ByVal v_sText As String, ByVal v_rctStrArea As RectangleF, ByVal v_iMargin As Integer, ByVal v_oStringFormat As StringFormat)
        pDrawText(g, v_sText, v_rctStrArea, v_iMargin, Me.ViewFont, Me.FontColor, Me.FontBorderColor, v_oStringFormat)
    End Sub

    Protected Sub pDrawText(ByVal g As Graphics, ByVal v_sText As String, ByVal v_rctStrArea As RectangleF, ByVal v_iMargin As Integer, ByVal v_fntFont As Font, ByVal v_clrFont As Color, ByVal v_clrFrm As Color, ByVal v_oStringFormat As StringFormat)
        Dim rctArea As RectangleF
        ' Empty text returns before the pixel offset mode is touched, so there is nothing to
        ' restore.
        If v_sText.Length = 0 Then
            Exit Sub
        End If

        rctArea = v_rctStrArea
        ' The margin shrinks every side. For example, area (0,0,100,40) with margin 5 gives
        ' (5,5,90,30).
        rctArea.Location = New Point(CInt(rctArea.Left + v_iMargin), CInt(rctArea.Top + v_iMargin))
        rctArea.Size = New Size(CInt(rctArea.Width - 2 * v_iMargin), CInt(rctArea.Height - 2 * v_iMargin))
        m_ePxlOfstMode = g.PixelOffsetMode
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        ' Highlighting needs a Mgr. The highlight is filled before DrawString, so the text
        ' is drawn over the yellow.
        If IsNothing(m_oMgr) = False AndAlso IsNothing(m_oMgr.PanelBase) = False Then
            Dim sHighlightTxt As String = m_oMgr.PanelBase.HighlightText
            ' Empty highlight text, or text with no occurrence, skips measuring altogether.
            If sHighlightTxt.Length > 0 Then
                If v_sText.IndexOf(sHighlightTxt) >= 0 Then
                    pSetHighlight(g, v_sText, sHighlightTxt, rctArea, v_fntFont, v_oStringFormat)
                End If
            End If
        End If
        ' The brush is disposed right after DrawString. The pixel mode is restored only after it.
        Using oBrush As New SolidBrush(v_clrFont)
            g.DrawString(v_sText, v_fntFont, oBrush, rctArea, v_oStringFormat)
        End Using
        g.PixelOffsetMode = m_ePxlOfstMode
    End Sub

    Private Sub pSetHighlight(ByVal g As Graphics, ByVal v_sText As String, ByVal v_sHighlight As String, ByVal v_rctStrArea As RectangleF, ByVal v_fntFont As Font, ByVal v_oStringFormat As StringFormat)
        Dim iSIdx As Integer = v_sText.IndexOf(v_sHighlight)
        Dim colHitRect As New Collection
        Do Until iSIdx < 0
            MakeTargetStrRectList(g, v_sText, v_sHighlight, iSIdx, v_rctStrArea, v_fntFont, v_oStringFormat, colHitRect)
            ' The search resumes after the end of each match, so overlapping matches are not
            ' repeated. For example, "aaaa" with "aa" finds indices 0 and 2.
            iSIdx = v_sText.IndexOf(v_sHighlight, iSIdx + v_sHighlight.Length)
        Loop
        ' All boxes are filled together once every occurrence has been measured.
        For Each oRct As RectangleF In colHitRect
            g.FillRectangle(Brushes.Yellow, Rectangle.Round(oRct))
        Next
    End Sub

    ''' <summary>
    ''' Splits one occurrence into per-line rectangles when word wrap breaks it across lines, and
    ''' appends them to v_colRectFList.
    ''' </summary>
    Private Sub MakeTargetStrRectList(ByVal g As Graphics, ByVal v_sText As String, ByVal v_sTarget As String, ByVal v_iStart As Integer, ByVal v_rctStrArea As RectangleF, ByVal v_fntFont As Font, ByVal v_oStrFmt As StringFormat, ByVal v_colRectFList As Collection)
        Dim sText As String = v_sText
        Dim rctStrArea As RectangleF = v_rctStrArea
        Dim iStart As Integer = v_iStart
        Dim iTgtLen As Integer = v_sTarget.Length
        Dim iRgLen As Integer = iTgtLen
        ' pGetRegionRectF may shorten iRgLen through ByRef to the part that fits on the first
        ' line.
        Dim rct As RectangleF = pGetRegionRectF(g, sText, iStart, iRgLen, rctStrArea, v_fntFont, v_oStrFmt)
        v_colRectFList.Add(rct)
        sText = sText.Substring(iStart + iRgLen)
        Do Until iRgLen >= iTgtLen
            ' Each later piece is measured from the start of the leftover text, with the layout
            ' area moved down to the previous piece's bottom. Example: a 10-character target whose
            ' first line holds 6 gives pieces of 6, then 4.
            rctStrArea.Y = rct.Bottom
            iTgtLen -= iRgLen
            iRgLen = iTgtLen
            rct = pGetRegionRectF(g, sText, 0, iRgLen, rctStrArea, v_fntFont, v_oStrFmt)
            v_colRectFList.Add(rct)
            sText = sText.Substring(iRgLen)
        Loop
    End Sub

    ''' <summary>
    ''' Returns the box of the longest prefix of the range that stays on the start character's line,
    ''' and returns that prefix length through r_iLen.
    ''' </summary>
    Private Function pGetRegionRectF(ByVal g As Graphics, ByVal v_sText As String, ByVal v_iStart As Integer, ByRef r_iLen As Integer, ByVal v_rctStrArea As RectangleF, ByVal v_fntFont As Font, ByVal v_oStrFmt As StringFormat) As RectangleF
        Try
            Dim iLen As Integer = r_iLen
            Dim rctRes As RectangleF = pGetRegionRectFSub(g, v_sText, v_iStart, iLen, v_rctStrArea, v_fntFont, v_oStrFmt)
            Dim rctChr As RectangleF = pGetRegionRectFSub(g, v_sText, v_iStart, 1, v_rctStrArea, v_fntFont, v_oStrFmt)
            Dim iMinusLen As Integer = 0
            ' A range that wraps has a union box starting further left or standing taller than its
            ' first character's box, so characters are dropped from the end until X and height
            ' match within 2.
            Do Until Math.Abs(rctRes.X - rctChr.X) <= 2 And Math.Abs(rctRes.Height - rctChr.Height) <= 2
                iMinusLen += 1
                rctRes = pGetRegionRectFSub(g, v_sText, v_iStart, iLen - iMinusLen, v_rctStrArea, v_fntFont, v_oStrFmt)
            Loop
            r_iLen = iLen - iMinusLen
            Return rctRes
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes a single measurable range into the caller's StringFormat, which keeps that range
    ''' afterwards, and returns the bounds of the first measured region.
    ''' </summary>
    Private Function pGetRegionRectFSub(ByVal g As Graphics, ByVal v_sText As String, ByVal v_iStart As Integer, ByVal v_iLen As Integer, ByVal v_rctStrArea As RectangleF, ByVal v_fntFont As Font, ByVal v_oStrFmt As StringFormat) As RectangleF
        Try
            Dim oRanges As CharacterRange() = {New CharacterRange(v_iStart, v_iLen)}
            v_oStrFmt.SetMeasurableCharacterRanges(oRanges)
            Dim oRegions As Region() = g.MeasureCharacterRanges(v_sText, v_fntFont, v_rctStrArea, v_oStrFmt)
            Dim oResRct As RectangleF = oRegions(0).GetBounds(g)
            Return oResRct
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Maps an old coordinate while one edge stays at v_iFix and the other moves from v_iFr to
    ''' v_iTo. Points strictly between the edges scale proportionally, and other points shift by the
    ''' edge's movement.
    ''' </summary>
    Protected Function pCalcMovePos(ByVal v_iFix As Integer, ByVal v_iFr As Integer, ByVal v_iTo As Integer, ByVal v_iOld As Integer) As Integer
        Dim iNew As Integer = v_iOld
        ' Equal edges would mean dividing by zero, so the old value is returned unchanged.
        If v_iFr = v_iFix Then
            Return iNew
        ElseIf v_iFr > v_iFix Then
            If v_iFr > v_iOld And v_iFix < v_iOld Then
                ' Example: v_iFix=0, v_iFr=100, v_iTo=200, v_iOld=50 gives 0 + 200/100*50 = 100.
                ' VB's / divides as floating point, and CInt rounds to the nearest integer, with
                ' halves going to the even value.
                iNew = CInt(v_iFix + (v_iTo - v_iFix) / (v_iFr - v_iFix) * (v_iOld - v_iFix))
                Return iNew
            End If
        Else
            If v_iFr < v_iOld And v_iFix > v_iOld Then
                iNew = CInt(v_iFix + (v_iTo - v_iFix) / (v_iFr - v_iFix) * (v_iOld - v_iFix))
                Return iNew
            End If
        End If
        ' Points outside the span move with the edge. With the same edges, v_iOld=150 gives 150 +
        ' 100 = 250.
        iNew = iNew + v_iTo - v_iFr
        Return iNew
    End Function

    ''' <summary>
    ''' Inclusive range test that accepts the ends in either order, so pChkPos(5, 10, 0) is True.
    ''' </summary>
    Protected Function pChkPos(ByVal v_iChkPos As Integer, ByVal v_iFr As Integer, ByVal v_iTo As Integer) As Boolean
        Dim iFr As Integer = v_iFr
        Dim iTo As Integer = v_iTo
        If v_iFr > v_iTo Then
            iFr = v_iTo
            iTo = v_iFr
        End If
        If v_iChkPos >= iFr And v_iChkPos <= iTo Then
            Return True
        Else
            Return False
        End If
    End Function

    Protected Function pChkWidth(ByVal v_iFr As Integer, ByVal v_iTo As Integer, ByVal v_iChkWidth As Integer) As Boolean
        ' True when the two positions are at most v_iChkWidth apart. For example, 10 and 13 with
        ' width 3 gives True.
        If Math.Abs(v_iFr - v_iTo) <= v_iChkWidth Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
