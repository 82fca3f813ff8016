' Keeps the diagram's items (blocks, arrows, memos and groups) in one ordered list whose position
' is both drawing order and z order, with separate side lists for blocks, memos and arrows, and
' draws, hit-tests and renders them to a bitmap. After an item is added, moved or reordered,
' OverlapChk dispatches to the block or arrow check. That check links each arrow end to the
' front-most non-memo block behind the arrow that holds the end point. In LINK_AND_CONTAIN mode it
' also nests items in the nearest enclosing block. Every link or nesting change raises events, and
' the early-exit scans rely on ZOrderIdx rising along the list, which pUpdateZOrder restores.
Imports System.Drawing.Drawing2D

Public Class CElmMgr
    ''' <summary>
    ''' Selects an arrow end. Values are cast to TField.EArrowLinkEdge by number, so StartOfArrow
    ''' and EndOfArrow must keep the same numeric values as that enum.
    ''' </summary>
    Friend Enum EArrowLinkPos
        StartOfArrow = 0
        EndOfArrow = 1
        BothArrow = 2
    End Enum
    ''' <summary>
    ''' Result of pBlockLinkChk. NO_OVERLAP must stay 0, because pBlockLinkChkChild treats any value
    ''' above 0 as a hit and stops searching.
    ''' </summary>
    Private Enum ELinkChkKind
        NO_OVERLAP = 0
        NEW_LINK = 1
        EXISTING_LINK = 2
    End Enum
    ''' <summary>
    ''' Result of pChkRectOverlap. CONTAIN requires strict containment on all four sides.
    ''' </summary>
    Private Enum EOverlapKind
        NO_OVERLAP = 0      '  重なっていない
        OVERLAP = 1         '  重なっている
        CONTAIN = 2         '  包含している
    End Enum
    ''' <summary>
    ''' NO_CHK makes the block and arrow checks return at once. Only LINK_AND_CONTAIN also runs the
    ''' parent/child containment checks, so NO_CONTAIN keeps arrow-end linking only.
    ''' </summary>
    Friend Enum EOverlapChkMode
        NO_CHK = 0          '  重なりチェックを行わない
        NO_CONTAIN = 1      '  重なりチェックのみ行い、包含関係のチェックは行わない
        LINK_AND_CONTAIN = 2
    End Enum

    ''' <summary>
    ''' Master list, 1-based and keyed by item name. List order is draw order, so later items are
    ''' drawn on top, and pUpdateZOrder sets each ZOrderIdx to its position minus one.
    ''' </summary>
    Private m_colItemList As Collection = New Collection        '  アイテム(TElm)のリスト
    ''' <summary>
    ''' Naming counter for new items. It only grows until Clear, so names stay unique as collection
    ''' keys even after removals.
    ''' </summary>
    Private m_iItemMaxIdx As Integer = 0                        '  最大のアイテムインデックス
    ''' <summary>
    ''' Holds non-memo blocks only. Memos go to m_colMemos and arrows to m_colArrows, and every item
    ''' in a side list is also in m_colItemList under the same key.
    ''' </summary>
    Private m_colBlocks As Collection = New Collection          '  ブロックのリスト
    Private m_colArrows As Collection = New Collection          '  矢線のリスト
    Private m_colMemos As Collection = New Collection           '  メモのリスト
    Private m_eOverlapChkMode As EOverlapChkMode = EOverlapChkMode.NO_CHK   '  重なり、包含チェックモード
    ''' <summary>
    ''' Grows in pAreaUpdate on each add. Removals do not shrink it until AreaUpdate rebuilds it
    ''' from scratch.
    ''' </summary>
    Private m_rctArea As Rectangle                              '  全図形を包含する領域
    Private m_clrBgColor As Color = Color.Transparent           '  背景カラー

    Private m_fntBaseFont As Font = New Font("MS UI Gothic", 9)     '  ブロックの文字フォント
    Private m_fntBaseBlkFont As Font = New Font("MS UI Gothic", 9)  '  ブロックの文字フォント
    Private m_fntBaseArwFont As Font = New Font("MS UI Gothic", 9)  '  矢線の文字フォント
    Private m_oPanelBase As TFieldSub                                '  パネル
    ''' <summary>
    ''' Shift applied to each added item, but only when X or Y is positive.
    ''' </summary>
    Private m_pntOffsetOnAdd As Point = New Point(0, 0)             '  アイテム追加時のずらし量

    ''' <summary>
    ''' Raised for a block whose arrow links changed. pOverlapChkBlock raises it once per check,
    ''' while the link helpers raise it once per change.
    ''' </summary>
    Public Event ItemOverlapUpdate(ByVal v_itmBlock As CElmBox)
    ''' <summary>
    ''' ItemOverlap and ItemOverlapBroken report which arrow end was linked or released.
    ''' </summary>
    Friend Event ItemOverlap(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As CElmLine, ByVal v_eLinkPos As EArrowLinkPos)
    Friend Event ItemOverlapBroken(ByVal v_itmBlock As CElmBox, ByVal v_itmArw As CElmLine, ByVal v_eLinkPos As EArrowLinkPos)
    ''' <summary>
    ''' ItemContain and ItemContainBroken report the parent block and the item nested in or released
    ''' from it.
    ''' </summary>
    Public Event ItemContain(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm)
    Public Event ItemContainBroken(ByVal v_oParentBlock As CElmBox, ByVal v_oItem As CElm)

    ''' <summary>
    ''' Read by every check. Switching to NO_CHK leaves existing links and nestings as they are.
    ''' </summary>
    Friend Property OverlapChkMode() As EOverlapChkMode
        Get
            Return m_eOverlapChkMode
        End Get
        Set(ByVal Value As EOverlapChkMode)
            m_eOverlapChkMode = Value
        End Set
    End Property

    Public ReadOnly Property ItemCnt() As Integer
        Get
            Return m_colItemList.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the live master list, not a copy. Adding or removing through it bypasses the side
    ''' lists, naming and z renumbering.
    ''' </summary>
    Public ReadOnly Property ItemList() As Collection
        Get
            Return m_colItemList
        End Get
    End Property

    Public Property PanelBase() As TFieldSub
        Get
            Return m_oPanelBase
        End Get
        Set(ByVal Value As TFieldSub)
            m_oPanelBase = Value
        End Set
    End Property

    Public Property BaseFont() As Font
        Get
            Return m_fntBaseFont
        End Get
        Set(ByVal Value As Font)
            m_fntBaseFont = Value
        End Set
    End Property

    Public Property BaseBlkFont() As Font
        Get
            Return m_fntBaseBlkFont
        End Get
        Set(ByVal Value As Font)
            m_fntBaseBlkFont = Value
        End Set
    End Property

    Public Property BaseArwFont() As Font
        Get
            Return m_fntBaseArwFont
        End Get
        Set(ByVal Value As Font)
            m_fntBaseArwFont = Value
        End Set
    End Property

    Public Property OffsetOnAdd() As Point
        Get
            Return m_pntOffsetOnAdd
        End Get
        Set(ByVal Value As Point)
            m_pntOffsetOnAdd = Value
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_clrBgColor
        End Get
        Set(ByVal Value As Color)
            m_clrBgColor = Value
        End Set
    End Property

    ' -- 先頭のアイテムを取得する
    Public Function GetFirstItem() As CElm
        If m_colItemList.Count = 0 Then
            Return Nothing
        End If
        Return CType(m_colItemList.Item(1), CElm)
    End Function

    '  -- 終端のアイテムを取得する
    Public Function GetLastItem() As CElm
        With m_colItemList
            If .Count = 0 Then
                Return Nothing
            End If
            Return CType(.Item(.Count), CElm)
        End With
    End Function

    '  -- 隣のアイテムを取得する
    Public Function GetNextItem(ByVal v_oItem As CElm) As CElm
        ' Linear search by Equals. Returns Nothing when the item is last or not in the list at
        ' all.
        With m_colItemList
            For iLoop As Integer = 1 To .Count
                If CType(.Item(iLoop), CElm).Equals(v_oItem) Then
                    If iLoop = .Count Then
                        Return Nothing
                    End If
                    Return CType(.Item(iLoop + 1), CElm)
                End If
            Next iLoop
        End With
        Return Nothing
    End Function

    '  -- 1つ前のアイテムを取得する
    Public Function GetPrevItem(ByVal v_oItem As CElm) As CElm
        ' Linear search by Equals. Returns Nothing when the item is first or not found.
        With m_colItemList
            For iLoop As Integer = 1 To .Count
                If CType(.Item(iLoop), CElm).Equals(v_oItem) Then
                    If iLoop = 1 Then
                        Return Nothing
                    End If
                    Return CType(.Item(iLoop - 1), CElm)
                End If
            Next iLoop
        End With
        Return Nothing
    End Function

    '  -- クリア
    Public Sub Clear()
        ' Also resets the name counter, so new items are named from Item_0 again. Fonts, colour,
        ' offset and area are kept.
        m_colItemList.Clear()
        m_iItemMaxIdx = 0
        m_colArrows.Clear()
        m_colBlocks.Clear()
        m_colMemos.Clear()
    End Sub

    '  -- ブロックアイテム数を取得する
    Public Function BlkCnt() As Integer
        Return m_colBlocks.Count
    End Function

    '  -- ブロックアイテムを取得する
    '     [ 戻り ] nothing 取得できなかった
    Public Function GetBlk(ByVal v_iIdx As Integer) As CElmBox
        With m_colBlocks
            ' Takes a 0-based index and converts it to the collection's 1-based one. Only the
            ' upper bound is checked, so callers must pass a non-negative index.
            If v_iIdx < .Count Then
                Return CType(.Item(v_iIdx + 1), CElmBox)
            Else
                Return Nothing
            End If
        End With
    End Function

    '  -- 矢線アイテム数を取得する
    Public Function ArwCnt() As Integer
        Return m_colArrows.Count
    End Function

    '  -- 矢線アイテムを取得する
    '     [ 戻り ] nothing 取得できなかった
    Public Function GetArw(ByVal v_iIdx As Integer) As CElmLine
        ' Same 0-based convention as GetBlk, applied to the arrow list.
        If v_iIdx < m_colArrows.Count Then
            Return CType(m_colArrows.Item(v_iIdx + 1), CElmLine)
        Else
            Return Nothing
        End If
    End Function

    '  -- 描画のための領域を返す
    Public Function GetDrawArea() As Rectangle
        Return m_rctArea
    End Function

    '  -- 描画のための領域を更新する
    '     [ 戻り ] 領域
    Public Function AreaUpdate() As Rectangle
        ' Restarting from an empty rectangle at the origin means X and Y can only end at zero or
        ' below. Width and Height become extents from the origin (see pAreaUpdate).
        With m_rctArea
            .X = 0
            .Y = 0
            .Width = 0
            .Height = 0
        End With
        With m_colItemList
            For iLoop As Integer = 1 To .Count
                pAreaUpdate(CType(.Item(iLoop), CElm))
            Next iLoop
        End With
        Return m_rctArea
    End Function

    '  -- アイテムを追加する
    Public Sub AddItem(ByVal v_oItem As CElm)
        ' Assigns the manager and a fresh name, inserts by ZOrderIdx, applies the add offset,
        ' files the item in its kind list and grows the area. The name is the key in every list,
        ' so it must be set before any Add.
        With v_oItem
            '  名前付け
            .Mgr = Me
            .Nm = "Item_" & m_iItemMaxIdx
            ' A negative ZOrderIdx means unset. The item is then appended at the end of the list,
            ' so it is drawn on top, and takes the counter value as its index.
            If .ZOrderIdx < 0 Then
                '  未設定の場合は一番後ろに加える
                '     ※ 子アイテムの追加の場合に行う。
                .ZOrderIdx = m_iItemMaxIdx
                m_colItemList.Add(v_oItem, v_oItem.Nm)
            Else
                '  指定の場所に挿入する
                '     ※ 子アイテムをコピー追加する場合に行う。
                With m_colItemList
                    Dim bAdded As Boolean = False
                    ' Inserts before the first item whose index is not smaller. Example: with
                    ' indexes 0, 1, 2, a new item with 1 goes in at position 2. The tie triggers
                    ' renumbering, so the new item becomes 1, old 1 becomes 2 and old 2 becomes 3.
                    ' A new item with 5, where no index is that large, is appended and keeps 5.
                    For iLoop As Integer = 1 To .Count()
                        With CType(.Item(iLoop), CElm)
                            If .ZOrderIdx >= v_oItem.ZOrderIdx Then
                                m_colItemList.Add(v_oItem, v_oItem.Nm, iLoop)
                                bAdded = True
                                If .ZOrderIdx = v_oItem.ZOrderIdx Then
                                    pUpdateZOrder()
                                End If
                                Exit For
                            End If
                        End With
                    Next iLoop
                    If bAdded = False Then
                        .Add(v_oItem, v_oItem.Nm)
                    End If
                End With
            End If
        End With
        ' Incremented on both paths so the next item gets a different name.
        m_iItemMaxIdx += 1

        '  アイテムの移動があれば行う。
        With m_pntOffsetOnAdd
            ' Either positive component triggers the move. An offset whose components are both
            ' zero or negative is ignored.
            If .X > 0 Or .Y > 0 Then
                v_oItem.MoveItemWith(m_pntOffsetOnAdd)
            End If
        End With

        '  追加
        Select Case v_oItem.ItemKind
        Case CElm.EItemKind.BLOCK
            ' Memos go to their own list, so BlkCnt and GetBlk never return them.
            If CType(v_oItem, CElmBox).IsMemo Then
                m_colMemos.Add(v_oItem, v_oItem.Nm)
            Else
                m_colBlocks.Add(v_oItem, v_oItem.Nm)
            End If
        Case CElm.EItemKind.ARROW
            m_colArrows.Add(v_oItem, v_oItem.Nm)
        End Select

        '  更新
        pAreaUpdate(v_oItem)
    End Sub

    '  -- メモの追加
    Public Sub AddMemo(ByVal v_itmMemo As CElmBox)
        ' Sets the flag before AddItem, because AddItem picks the memo list from IsMemo.
        v_itmMemo.IsMemo = True
        AddItem(v_itmMemo)
    End Sub

    '  -- アイテムの削除
    '     オブジェクトも削除する。
    Public Sub DelItem(ByVal v_oItem As CElm)
        ' Differs from RemoveItem only in clearing the related items first.
        v_oItem.RelItems.Clear()
        RemoveItem(v_oItem)
    End Sub

    '  -- アイテムの削除
    '     リストからの削除のみ行う。
    Public Sub RemoveItem(ByVal v_oItem As CElm)
        '  一覧から削除
        pDelItemFromList(m_colItemList, v_oItem)

        '  種別ごとの対応
        Select Case v_oItem.ItemKind
        ' The item has already left the master list at this point. So the parent recheck and the
        ' renumbering below no longer see it.
        Case CElm.EItemKind.BLOCK
            With CType(v_oItem, CElmBox)
                If .IsMemo = False Then
                    '  メモでなければ
                    '  ブロックを削除する
                    pDelItemFromList(m_colBlocks, v_oItem)
                    '  リンクを解除する
                    .ClrFullLink(False)
                    '  親ブロックがあれば
                    '  オーバーラップチェックを行う
                    If IsNothing(.ParentItem) = False Then
                        ' The former parent is rechecked against the items that remain.
                        pOverlapChkBlock(CType(.ParentItem, CElmBox))
                    End If
                Else
                    '  メモならば
                    '  メモを削除する
                    pDelItemFromList(m_colMemos, v_oItem)
                End If
            End With
        Case CElm.EItemKind.ARROW
            '  矢線を削除する
            pDelItemFromList(m_colArrows, v_oItem)
            '  リンクを解除する
            v_oItem.ClrFullLink(False)
        End Select

        '  ZOrder更新
        pUpdateZOrder()
    End Sub

    '  -- 全てのアイテムをもつグループを取得する
    Public Function GetAllItemAsGrp() As CElmGrp
        ' Adds straight to the group's Items. Unlike MakeByItemGrp, it skips the group's AddItem,
        ' SetLinkArw and ResetArea.
        Dim oGrp As CElmGrp = New CElmGrp

        For Each oItm As CElm In m_colItemList
            oGrp.Items.Add(oItm)
        Next

        Return oGrp
    End Function


    Public Sub OverlapChk()
        ' Runs the single-item check on every item in list order. Later items are checked after
        ' earlier ones have already relinked.
        For Each v_oItem As CElm In m_colItemList
            OverlapChk(v_oItem)
        Next
    End Sub

    '  -- オーバーラップチェック
    '     オーバーラップ関係にあり、未リンクならリンクする。
    '     オーバーラップを外れ、リンク中ならリンク off する。
    '     アイテムの移動後、または
    '     アイテムのリンク後 が対象。
    Public Sub OverlapChk(ByVal v_oItem As CElm)
        ' Groups are checked member by member, recursively. Any other kind does nothing.
        Select Case v_oItem.ItemKind
        Case CElm.EItemKind.BLOCK
            pOverlapChkBlock(CType(v_oItem, CElmBox))
        Case CElm.EItemKind.ARROW
            pOverlapChkArrow(CType(v_oItem, CElmLine))
        Case CElm.EItemKind.GROUP
            With CType(v_oItem, CElmGrp)
                For Each oItm As CElm In .Items
                    OverlapChk(oItm)
                Next
            End With
        End Select
    End Sub

    '  -- イメージ(Bitmap)を作成する
    '     自身の大きさを有するイメージ(Bitmap)を作成する。
    '     [ 戻り ] Nothing だと失敗
    Public Function MakeBmpImage() As Bitmap
        ' Rebuilds the area first but uses only its size, so content at negative coordinates falls
        ' outside the bitmap.
        Dim rctSize As Rectangle = AreaUpdate()
        Return MakeBmpImage(rctSize.Size)
    End Function

    ' -- イメージ(Bitmap)を作成する
    Public Function MakeBmpImage(ByVal v_szSize As Size) As Bitmap
        ' A zero width or height, as for an empty diagram after AreaUpdate, returns Nothing, since
        ' Bitmap rejects zero sizes.
        If v_szSize.Width = 0 Or v_szSize.Height = 0 Then
            Return Nothing
        End If

        Dim bmpImage As Bitmap = New Bitmap(v_szSize.Width, v_szSize.Height)
        Dim gr As Graphics = Graphics.FromImage(bmpImage)
        DrawItem(gr)
        gr.Dispose()

        Return bmpImage
    End Function

    '  -- オーバーラップしているか
    '     [ 戻り ] 結果
    Friend Function IsOverlaped(ByVal v_oBlk As CElmBox, ByVal v_oArw As CElmLine, ByVal v_eLinkPos As EArrowLinkPos) As Boolean
        ' Calls the link check with linking disabled, so nothing changes. Returns true when the
        ' end would be linked now or is already linked to this block.
        Return pBlockLinkChk(v_oBlk, v_oArw, v_eLinkPos, False) <> ELinkChkKind.NO_OVERLAP
    End Function

    '  -- zoder 変更
    '     [希望] v_eZOrder 位置
    Public Sub MoveZOder(ByVal v_oItem As CElm, ByVal v_eZOrder As TField.EZorderMode)
        ' TO_BACK moves the item to list position 0, drawn first. Any other mode moves it to the
        ' last position, drawn on top.
        If v_eZOrder = TField.EZorderMode.TO_BACK Then
            ChangeZOder(v_oItem, 0)
        Else
            ChangeZOder(v_oItem, m_colItemList.Count - 1)
        End If

    End Sub

    '  -- zorder 変更
    '     [希望] v_iZOrder 位置
    Public Sub ChangeZOder(ByVal v_oItem As CElm, ByVal v_iZOrder As Integer)
        ' Removal first shrinks the list, so a target beyond the new last index appends. Example:
        ' with 5 items and target 4, Count is 4 after removal and 4 > 3, so the item is appended
        ' and renumbering gives it 4. Target 0 inserts it before the first item.
        With m_colItemList
            '  取り外し
            .Remove(v_oItem.Nm)

            '  希望するZOderに挿入する
            If v_iZOrder > .Count - 1 Then
                .Add(v_oItem, v_oItem.Nm)
            Else
                .Add(v_oItem, v_oItem.Nm, v_iZOrder + 1)
            End If
            pUpdateZOrder()

            ' Children are copied out before ClrFullLink(True), so the checks below still reach
            ' each of them. They are checked from last to first, and the item itself is checked
            ' last.
            If v_oItem.ChildItemCnt > 0 Then
                Dim oChildList As Collection = New Collection
                For iIdx As Integer = 0 To v_oItem.ChildItemCnt - 1
                    oChildList.Add(v_oItem.ChildItemGet(iIdx))
                Next

                v_oItem.ClrFullLink(True)
                For iLoop As Integer = oChildList.Count To 1 Step -1
                    OverlapChk(CType(oChildList.Item(iLoop), CElm))
                Next
            End If
        End With

        OverlapChk(v_oItem)
    End Sub

    '  -- 移動
    '     グループ内の要素を相対座標により移動する。
    '  [v_pointDiff] 移動量
    Public Sub MoveItem(ByVal v_pntDiff As Point)
        ' Moves every item in the master list by the same amount. No overlap check runs here.
        For Each oItem As CElm In m_colItemList
            oItem.MoveItemWith(v_pntDiff)
        Next
    End Sub

    '  -- アイテムの描画
    Public Sub DrawItem(ByVal g As Graphics)
        ' Paints the background first, then visible items in list order, so later items paint over
        ' earlier ones. This matches HitTest scanning from the end.
        pFillBackground(g)

        For Each oItm As CElm In m_colItemList
            If oItm.Visible Then
                oItm.DrawUpdate(g)
            End If
        Next
    End Sub

    Private Sub pFillBackground(ByVal g As Graphics)
        ' Shrinks the visible clip by one pixel on each side before building the rounded shape.
        ' The fill is a vertical gradient from white at the top to BgColor at the bottom.
        Dim rctArea As RectangleF = g.VisibleClipBounds()
        rctArea.X += 1
        rctArea.Y += 1
        rctArea.Width -= 2
        rctArea.Height -= 2
        Dim oPath As GraphicsPath = pMakeRoundedRect(rctArea, 50, 50, 0)
        Dim grBrush As Brush = New LinearGradientBrush(rctArea, Color.White, m_clrBgColor, LinearGradientMode.Vertical)
        g.FillPath(grBrush, oPath)
        grBrush.Dispose()
        oPath.Dispose()

        ' The gray stroke (mode 2) covers the left and top edges. The light gray stroke (mode 1)
        ' covers the right and bottom edges and is drawn second, so it overdraws the shared
        ' top-right and bottom-left corner arcs.
        oPath = pMakeRoundedRect(rctArea, 50, 50, 2)
        Using oPen As Pen = New Pen(Color.Gray, 3)
            g.DrawPath(oPen, oPath)
        End Using
        oPath.Dispose()
        oPath = pMakeRoundedRect(rctArea, 50, 50, 1)
        Using oPen As Pen = New Pen(Color.LightGray, 3)
            g.DrawPath(oPen, oPath)
        End Using
        oPath.Dispose()
    End Sub

    Private Function pMakeRoundedRect(ByVal rect As RectangleF, ByVal iArcW As Integer, ByVal iArcH As Integer, ByVal v_iMode As Integer) As GraphicsPath
        ' Make a rounded rectangle path.
        Dim path As GraphicsPath = New GraphicsPath
        path.FillMode = FillMode.Winding

        ' Each arc is a quarter ellipse of iArcW by iArcH. Angles run clockwise from the positive
        ' x axis with y pointing down, so 270 is the top, and consecutive arcs are joined by
        ' straight lines.
        Dim iAngle As Integer = 90

        Select Case v_iMode
        ' Mode 0 is the full outline. The top-right arc is added again so the last segment draws
        ' the top edge.
        Case 0
            path.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, iAngle)
            path.AddArc(rect.Right - iArcW, rect.Bottom - iArcH, iArcW, iArcH, 0, iAngle)
            path.AddArc(rect.Left, rect.Bottom - iArcH, iArcW, iArcH, 90, iAngle)
            path.AddArc(rect.Left, rect.Top, iArcW, iArcH, 180, iAngle)
            path.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, iAngle)
        ' Mode 1 is the top-right, bottom-right and bottom-left corners, giving the right and
        ' bottom edges. Mode 2 is bottom-left, top-left and top-right, giving the left and top
        ' edges.
        Case 1
            path.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, iAngle)
            path.AddArc(rect.Right - iArcW, rect.Bottom - iArcH, iArcW, iArcH, 0, iAngle)
            path.AddArc(rect.Left, rect.Bottom - iArcH, iArcW, iArcH, 90, iAngle)
        Case 2
            path.AddArc(rect.Left, rect.Bottom - iArcH, iArcW, iArcH, 90, iAngle)
            path.AddArc(rect.Left, rect.Top, iArcW, iArcH, 180, iAngle)
            path.AddArc(rect.Right - iArcW, rect.Top, iArcW, iArcH, 270, iAngle)
        End Select

        Return path
    End Function

    '  -- マウスヒットチェック
    '     後ろに配置されているものを優先的に調べていく
    '     [ 戻り ] ヒットアイテム
    Public Function HitTest(ByVal v_pntPos As Point) As CElm
        Dim iPosX As Integer = v_pntPos.X
        Dim iPosY As Integer = v_pntPos.Y

        With m_colItemList
            ' Scans from the last list item, the front, to the first, so the top-most hit wins.
            ' Items with NoHitCheck are skipped together with their related items, and a related
            ' item from ChkHitRel is returned only if it also allows hit checks.
            For iLoop As Integer = .Count() To 1 Step -1
                Dim oItem As CElm = CType(.Item(iLoop), CElm)
                If oItem.NoHitCheck = False Then
                    If oItem.ChkHit(iPosX, iPosY) Then
                        Return oItem
                    End If
                    Dim oRelItem As CElm = oItem.ChkHitRel(iPosX, iPosY)
                    If (IsNothing(oRelItem) = False) AndAlso (oRelItem.NoHitCheck = False) Then
                        Return oRelItem
                    End If
                End If
            Next
        End With

        Return Nothing
    End Function

    '  -- 領域内にあるアイテムグループを返す
    '     [ 戻り ] 包含するアイテムグループ
    Public Function GetContainGrp(ByVal v_rctArea As Rectangle) As CElmGrp
        Dim oGrp As CElmGrp = New CElmGrp

        ' Keeps items whose IsContained is true for the area. The group then sets up its linked
        ' arrows.
        For Each oItm As CElm In m_colItemList
            If oItm.IsContained(v_rctArea) Then
                oGrp.AddItem(oItm)
            End If
        Next

        oGrp.SetLinkArw()

        Return oGrp
    End Function

    '  -- リストからグループを作成する
    '     [ 戻り値 ] 作成グループ
    Public Function MakeItemGrp(ByVal v_colItemList As Collection) As CElmGrp
        Dim oGrp As CElmGrp = New CElmGrp

        ' Builds the group from a caller-given collection rather than by area, then sets up its
        ' linked arrows.
        For Each oItm As CElm In v_colItemList
            oGrp.AddItem(oItm)
        Next

        oGrp.SetLinkArw()

        Return oGrp
    End Function

    '  -- すべてのアイテムをもつグループを返す
    Public Function MakeByItemGrp() As CElmGrp
        ' Same items as GetAllItemAsGrp, but goes through the group's AddItem and also runs
        ' SetLinkArw and ResetArea.
        Dim oGrp As CElmGrp = New CElmGrp

        For Each oItem As CElm In m_colItemList
            oGrp.AddItem(oItem)
        Next

        oGrp.SetLinkArw()
        oGrp.ResetArea()

        Return oGrp
    End Function

    '  -- Zorder の更新
    Private Sub pUpdateZOrder()
        ' Renumbers to 0-based positions. The scans that stop early on ZOrderIdx depend on this
        ' rising order.
        With m_colItemList
            For iLoop As Integer = 1 To .Count
                CType(.Item(iLoop), CElm).ZOrderIdx = iLoop - 1
            Next iLoop
        End With
    End Sub

    '  -- イベントを発生させながら、ブロックアイテムと矢線アイテムをリンクさせる
    '     [v_oBlock]     : ブロックアイテム
    '     [v_oArw]       : 矢線アイテム
    '     [v_eLinkPos]   : リンクさせる矢線アイテムの端
    Private Sub pLinkItemWithEvent(ByVal v_oBlock As CElmBox, ByVal v_oArw As CElmLine, ByVal v_eLinkPos As EArrowLinkPos)
        ' The link is made before the events fire, so handlers see the new state. ItemOverlap
        ' reports the link, then ItemOverlapUpdate reports the block.
        v_oBlock.LinkWithArrow(v_oArw, CType(v_eLinkPos, TField.EArrowLinkEdge))
        RaiseEvent ItemOverlap(v_oBlock, v_oArw, v_eLinkPos)
        RaiseEvent ItemOverlapUpdate(v_oBlock)
    End Sub

    '  -- イベントを発生させながら、ブロックアイテムと矢線アイテムのリンクを解除する
    '     [v_oBlock]     : ブロックアイテム
    '     [v_oArw]       : 矢線アイテム
    '     [v_eLinkPos]   : リンクを解除する矢線アイテムの端
    Private Sub pLinkBreakItemWithEvent(ByVal v_oBlock As CElmBox, ByVal v_oArw As CElmLine, ByVal v_eLinkPos As EArrowLinkPos)
        ' Mirror of pLinkItemWithEvent. The link is broken before ItemOverlapBroken and
        ' ItemOverlapUpdate fire.
        v_oBlock.LinkBreakWithArrow(v_oArw, CType(v_eLinkPos, TField.EArrowLinkEdge))
        RaiseEvent ItemOverlapBroken(v_oBlock, v_oArw, v_eLinkPos)
        RaiseEvent ItemOverlapUpdate(v_oBlock)
    End Sub

    '  -- オーバーラップチェック(ブロックのみ)
    '     オーバーラップ関係にあり、未リンクならリンクする。
    '     オーバーラップを外れ、リンク中ならリンク off する。
    '     自身系列のアイテムだけをチェックする。
    '     ※ アイテムの移動後、関連アイテムのリンク後 に利用する。
    Protected Overridable Sub pOverlapChkBlock(ByVal v_blk As CElmBox)
        ' Runs containment first, then releases links that no longer hold, then adds new ones.
        ' Breaks come before the already-linked lists are gathered, so those lists reflect current
        ' links.
        If OverlapChkMode = EOverlapChkMode.NO_CHK Then
            Exit Sub
        End If
        If v_blk.IsMemo Then
            '  メモ扱いならば
            '  チェックしない
            Exit Sub
        End If

        '  --- 包含関係
        pContainChkBlock(v_blk)

        '  --- ブロック関連線矢に関する関係
        Dim iUpdateCnt As Integer = 0

        '  外れたリンクがあればリンクを切る
        iUpdateCnt += pBlkChkLinkBreak(v_blk, EArrowLinkPos.StartOfArrow)
        ' Each break call adds 0 or 1.
        iUpdateCnt += pBlkChkLinkBreak(v_blk, EArrowLinkPos.EndOfArrow)

        '  重なっている矢線とは
        '  重なっている/いないにかかわらず必ずリンクさせる
        Dim oLinkedArwStartList As Collection = New Collection
        Dim oLinkedArwEndList As Collection = New Collection

        ' Arrows already linked at each end to this block or any nested block, depth-first. They
        ' are keyed by arrow name so Contains can test them.
        pGetLinkArw(v_blk, EArrowLinkPos.StartOfArrow, oLinkedArwStartList)
        pGetLinkArw(v_blk, EArrowLinkPos.EndOfArrow, oLinkedArwEndList)

        ' Scans from the front down to the block's own z index, so items behind the block are
        ' never linked to it. The early exit assumes ZOrderIdx rises along the list.
        For iLoop As Integer = m_colItemList.Count - 1 To 0 Step -1
            Dim oItm As CElm = CType(m_colItemList.Item(iLoop + 1), CElm)

            If oItm.ZOrderIdx < v_blk.ZOrderIdx Then
                Exit For
            End If
            If oItm.ItemKind = CElm.EItemKind.ARROW Then
                Dim oArw As CElmLine = CType(oItm, CElmLine)
                ' Arrows this block reports as its children are skipped.
                If v_blk.ChildItemChk(oArw) Then
                    Continue For
                End If

                If Not oLinkedArwStartList.Contains(oArw.Nm) Then
                    ' The child-first check tries nested blocks before this block, and only a
                    ' NEW_LINK counts as an update.
                    If pBlockLinkChkChild(v_blk, oArw, EArrowLinkPos.StartOfArrow, True) = ELinkChkKind.NEW_LINK Then
                        iUpdateCnt += 1
                    End If
                End If
                If Not oLinkedArwEndList.Contains(oArw.Nm) Then
                    If pBlockLinkChkChild(v_blk, oArw, EArrowLinkPos.EndOfArrow, True) = ELinkChkKind.NEW_LINK Then
                        iUpdateCnt += 1
                    End If
                End If
            End If
        Next

        oLinkedArwStartList.Clear()
        oLinkedArwEndList.Clear()

        ' Raises one update event per check, however many links changed.
        If iUpdateCnt > 0 Then
            '  更新があったならば
            '  通知
            RaiseEvent ItemOverlapUpdate(v_blk)
        End If
    End Sub

    '  -- リストからの削除
    '     [v_colList]  : 対象のリスト
    '     [v_oItem]    : 対象アイテム
    Private Sub pDelItemFromList(ByVal v_colList As Collection, ByVal v_oItem As CElm)
        ' A missing item is ignored and any error is swallowed, so removing from a list the item
        ' was never in does nothing.
        Try
            With v_colList
                If .Contains(v_oItem.Nm) Then
                    .Remove(v_oItem.Nm)
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    '  -- 矢線のリンク(子アイテム中のブロックも含む)取得
    '     *** 再帰処理
    '     [v_blk]          : 対象のブロック
    '     [v_eLinkPos]     : リンクを作成する矢線アイテムの端
    '     [v_colArwList]   : 結果返却のためのコレクション
    Private Sub pGetLinkArw(ByVal v_blk As CElmBox, ByVal v_eLinkPos As EArrowLinkPos, ByVal v_colArwList As Collection)
        '  子アイテム中のブロックアイテムがあればチェック
        Dim iLoopL As Integer
        Dim oChildBlk As CElm
        ' Depth-first through nested blocks, then the block's own links. Results accumulate in the
        ' caller's collection keyed by arrow name.
        For iLoopL = 0 To v_blk.ChildItemCnt - 1
            oChildBlk = v_blk.ChildItemGet(iLoopL)
            If oChildBlk.ItemKind = CElm.EItemKind.BLOCK Then
                pGetLinkArw(CType(oChildBlk, CElmBox), v_eLinkPos, v_colArwList)
            End If
        Next iLoopL

        '  ブロック自身にリンクしている矢線アイテムを確認
        For Each oArw As CElmLine In v_blk.LinkArrows(v_eLinkPos)
            v_colArwList.Add(oArw, oArw.Nm)
        Next
    End Sub

    '  -- 重なっている矢線との接続確認
    '     [v_blk] オーバーラップしているブロック
    '     戻り値  リンク変化回数
    Private Function pBlkChkLinkBreak(ByVal v_blk As CElmBox, ByVal v_eLinkPos As EArrowLinkPos) As Integer
        Dim oArw As CElmLine = Nothing
        ' Set to 1 rather than incremented, so the result is a 0/1 flag, not a count.
        Dim iUpdateCnt As Integer = 0

        Dim iArwIdx As Integer = 0

        With v_blk
            ' The index only advances while the arrow stays linked here. After a break the same
            ' index is read again, so this loop ends only if LinkBreakWithArrow takes the arrow
            ' out of this block's LinkArrows list.
            Do While iArwIdx < .LinkArrows(v_eLinkPos).Count
                oArw = CType(.LinkArrows(v_eLinkPos).Item(iArwIdx + 1), CElmLine)

                '  矢線の端の位置を求める
                Dim pntArwLinkPnt As Point
                If v_eLinkPos = EArrowLinkPos.StartOfArrow Then
                    pntArwLinkPnt = oArw.StartPnt
                Else
                    pntArwLinkPnt = oArw.EndPnt
                End If

                '  矢線とブロックの重なりを確認する
                '  切断対象ならばリンクを解除
                '  リンク解除対象
                '           1. 重なりがない
                '           2. 矢線の位置がブロックのz-order より前にある
                If (oArw.ZOrderIdx < .ZOrderIdx) Or (.Contains(pntArwLinkPnt) = False) Then
                    ' Released when the arrow is behind the block or its end point has left the
                    ' block.
                    .LinkBreakWithArrow(oArw, CType(v_eLinkPos, TField.EArrowLinkEdge))
                    RaiseEvent ItemOverlapBroken(v_blk, oArw, v_eLinkPos)
                    iUpdateCnt = 1
                Else
                    '  より前面にあるブロックが自身からの矢線を覆っていなければ
                    '  矢線のリンクを切り移動する
                    Dim bFind As Boolean = False

                    ' Otherwise scans from the front for a non-memo block behind the arrow that
                    ' holds the end point and for which ChkParentBlock returns False; the link
                    ' moves there. The scan stops at the first block behind this block, so only
                    ' blocks from this block's level up to just behind the arrow can take the
                    ' link.
                    For iLoopB As Integer = m_colItemList.Count - 1 To 0 Step -1
                        Dim oItm As CElm = CType(m_colItemList.Item(iLoopB + 1), CElm)

                        If oItm.ItemKind = CElm.EItemKind.BLOCK Then
                            Dim oChkBlk As CElmBox = CType(oItm, CElmBox)

                            If oChkBlk.IsMemo = False Then
                                '  ブロックの重なりがあれば
                                '  矢線の端を覆っているか確認する
                                '  ※ 重なりが確認された時点で、それより下位のアイテム
                                '     はチェックする必要がない
                                If .ZOrderIdx > oChkBlk.ZOrderIdx Then
                                    Exit For
                                End If
                                If oChkBlk.ZOrderIdx < oArw.ZOrderIdx Then
                                    If (.ChkParentBlock(oChkBlk, v_blk) = False) AndAlso (oChkBlk.Contains(pntArwLinkPnt)) Then
                                        .LinkBreakWithArrow(oArw, CType(v_eLinkPos, TField.EArrowLinkEdge))
                                        RaiseEvent ItemOverlapBroken(v_blk, oArw, v_eLinkPos)
                                        ' The old block's break event fires before the new link is
                                        ' made. The new block gets only ItemOverlapUpdate, not
                                        ' ItemOverlap.
                                        oChkBlk.LinkWithArrow(oArw, CType(v_eLinkPos, TField.EArrowLinkEdge))
                                        RaiseEvent ItemOverlapUpdate(oChkBlk)
                                        iUpdateCnt = 1
                                        bFind = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If bFind = False Then
                        iArwIdx += 1
                    End If
                End If
            Loop
        End With

        Return iUpdateCnt
    End Function

    '  -- 重なっている矢線 vs. ブロック(子アイテムも含む)
    '     結果   1 リンク成功
    '            2 既にリンク確立していた
    Private Function pBlockLinkChkChild(ByVal v_blk As CElmBox, ByVal v_arw As CElmLine, ByVal v_eArwLinkPos As EArrowLinkPos, ByVal v_bWithLink As Boolean) As ELinkChkKind
        Dim oBlk As CElm
        Dim eResult As ELinkChkKind = ELinkChkKind.NO_OVERLAP

        '  子アイテム中のブロックアイテムがあればまず、それを判定する
        For iLoop As Integer = 0 To v_blk.ChildItemCnt - 1
            oBlk = v_blk.ChildItemGet(iLoop)
            Select Case oBlk.ItemKind
                Case CElm.EItemKind.BLOCK
                    eResult = pBlockLinkChkChild(CType(oBlk, CElmBox), v_arw, v_eArwLinkPos, v_bWithLink)
                    If eResult > 0 Then
                        Return eResult
                    End If
            End Select
        Next iLoop

        '  自身が矢線とオーバーラップしていればチェック
        eResult = pBlockLinkChk(v_blk, v_arw, v_eArwLinkPos, v_bWithLink)

        Return eResult
    End Function

    '  -- 重なっている矢線 vs. ブロック
    '     結果   1 リンク成功
    '            2 既にリンク確立していた
    Private Function pBlockLinkChk(ByVal v_blk As CElmBox, ByVal v_arw As CElmLine, ByVal v_eArwLinkPos As EArrowLinkPos, ByVal v_bWithLink As Boolean) As ELinkChkKind
        Dim eResult As ELinkChkKind = ELinkChkKind.NO_OVERLAP

        ' Tests one end. NEW_LINK means linking is allowed, and the link is made only when
        ' v_bWithLink is True. NO_OVERLAP also comes back when the end is inside but the arrow's
        ' current block at that end is in front. Example: the end is linked to a block at z 5 and
        ' this block at z 3 holds the point, so the result is NO_OVERLAP with no change.
        If v_eArwLinkPos = EArrowLinkPos.StartOfArrow Then
            If v_blk.Contains(v_arw.StartPnt) Then
                '  リンク確認
                '  未リンクならば重ならリンクする
                '  ただし
                '  1. 既に同じブロックにリンクされていれば何もしない。
                '  2. 既にリンクされているブロックがより上位にある場合もリンクを行わない。
                If v_blk.LinkArrowChk(v_arw.Nm, TField.EArrowLinkEdge.StartOfArrow) = False Then
                    Dim bLinkOK As Boolean = True
                    If (IsNothing(v_arw.LinkBlockStart) = False) AndAlso (v_arw.LinkBlockStart.ZOrderIdx > v_blk.ZOrderIdx) Then
                        bLinkOK = False
                    End If
                    If bLinkOK Then
                        If v_bWithLink Then
                            ' The arrow's previous block at this end is detached first, so this
                            ' path never leaves the end linked to two blocks.
                            If IsNothing(v_arw.LinkBlockStart) = False Then
                                v_arw.LinkBlockStart.LinkArrowRemove(v_arw, TField.EArrowLinkEdge.StartOfArrow)
                                RaiseEvent ItemOverlapUpdate(v_arw.LinkBlockStart)
                            End If
                            v_blk.LinkWithArrow(v_arw, TField.EArrowLinkEdge.StartOfArrow)
                            RaiseEvent ItemOverlap(v_blk, v_arw, EArrowLinkPos.StartOfArrow)
                        End If
                        eResult = ELinkChkKind.NEW_LINK
                    End If
                Else
                    eResult = ELinkChkKind.EXISTING_LINK
                End If
            End If
        Else
            ' Same rules for the end point, using LinkBlockEnd.
            If v_blk.Contains(v_arw.EndPnt) Then
                '  リンク確認
                '  未リンクならば重ならリンクする
                '  ただし
                '  1. 既に同じブロックにリンクされていれば何もしない。
                '  2. 既にリンクされているブロックがより上位にある場合もリンクを行わない。
                If v_blk.LinkArrowChk(v_arw.Nm, TField.EArrowLinkEdge.EndOfArrow) = False Then
                    Dim bLinkOK As Boolean = True
                    If (IsNothing(v_arw.LinkBlockEnd) = False) AndAlso (v_arw.LinkBlockEnd.ZOrderIdx > v_blk.ZOrderIdx) Then
                        bLinkOK = False
                    End If
                    If bLinkOK Then
                        If v_bWithLink Then
                            If IsNothing(v_arw.LinkBlockEnd) = False Then
                                v_arw.LinkBlockEnd.LinkArrowRemove(v_arw, TField.EArrowLinkEdge.EndOfArrow)
                                RaiseEvent ItemOverlapUpdate(v_arw.LinkBlockEnd)
                            End If
                            v_blk.LinkWithArrow(v_arw, TField.EArrowLinkEdge.EndOfArrow)
                            RaiseEvent ItemOverlap(v_blk, v_arw, EArrowLinkPos.EndOfArrow)
                        End If
                        eResult = ELinkChkKind.NEW_LINK
                    End If
                Else
                    eResult = ELinkChkKind.EXISTING_LINK
                End If
            End If
        End If

        Return eResult
    End Function

    '  -- ブロックの包含関係チェック
    '     戻り値 変更回数
    Private Function pContainChkBlock(ByVal v_oItem As CElm) As Integer
        Dim iChgCnt As Integer = 0

        ' Runs only in LINK_AND_CONTAIN mode. Broken nestings are released first, then the block
        ' finds its own container, then a block that can contain anything adopts items in front of
        ' it; each step adds 0 or 1, so the result is 0 to 3.
        If OverlapChkMode <> EOverlapChkMode.LINK_AND_CONTAIN Then
            '  重なりおよび、包含関係を確認しない設定の場合
            Return iChgCnt
        End If

        '  外れたアイテムがあればリンクを切る
        iChgCnt += pContainLinkBreakChk(v_oItem)

        '  新たに包含されている
        '  複数のアイテムがあればリンクを行う
        iChgCnt += pContainedLinkChk(v_oItem)

        If v_oItem.CanContainAny Then
            '  自身がアイテムを包含できるならば
            '  自身が包含可能なアイテムがあればリンクを行う
            iChgCnt += pContainLinkChk(v_oItem)
        End If

        Return iChgCnt
    End Function

    '  -- 矢線のオーバーラップチェック
    '     オーバーラップ関係にあり、未リンクならリンクする。
    '     オーバーラップを外れ、リンク中ならリンク off する。
    '     アイテムの移動後、関連アイテムのリンク後 に利用する。
    Protected Overridable Sub pOverlapChkArrow(ByVal v_arw As CElmLine)
        If OverlapChkMode = EOverlapChkMode.NO_CHK Then
            Exit Sub
        End If

        '  始端のチェック
        Do
            Dim oBlk As CElmBox = CType(v_arw.LinkBlockStart, CElmBox)
            If IsNothing(oBlk) Then
                Exit Do
            End If

            '  重なっているか確認
            '  重なっていなければ
            '  リンクを解除する。
            If oBlk.ZOrderIdx > v_arw.ZOrderIdx Then
                pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.StartOfArrow)
            ElseIf oBlk.Contains(v_arw.StartPnt) = False Then
                pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.StartOfArrow)
            Else
                If pBlockLinkChkChild(oBlk, v_arw, EArrowLinkPos.StartOfArrow, False) = ELinkChkKind.NEW_LINK Then
                    pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.StartOfArrow)
                End If
            End If

            ' Stops if the arrow is no longer registered in the arrow list after the break events.
            If m_colArrows.Contains(v_arw.Nm) = False Then
                '  移動によって消滅してしまった場合は終了
                Exit Sub
            End If
            Exit Do
        Loop

        '  終端のチェック
        Do
            ' Same handling for the end point and LinkBlockEnd.
            Dim oBlk As CElmBox = CType(v_arw.LinkBlockEnd, CElmBox)
            If IsNothing(oBlk) Then
                Exit Do
            End If

            '  重なっているか確認
            '  重なっていなければ
            '  リンクを解除する。
            If oBlk.ZOrderIdx > v_arw.ZOrderIdx Then
                pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.EndOfArrow)
            ElseIf oBlk.Contains(v_arw.EndPnt) = False Then
                pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.EndOfArrow)
            Else
                If pBlockLinkChkChild(oBlk, v_arw, EArrowLinkPos.EndOfArrow, False) = ELinkChkKind.NEW_LINK Then
                    pLinkBreakItemWithEvent(oBlk, v_arw, EArrowLinkPos.EndOfArrow)
                End If
            End If

            If m_colArrows.Contains(v_arw.Nm) = False Then
                '  移動によって消滅してしまった場合は終了
                Exit Sub
            End If
            Exit Do
        Loop

        '  未リンクの端点の対応
        '     オーバーラップしているブロックを探し、リンクする。
        For iLoop As Integer = m_colItemList.Count - 1 To 0 Step -1
            ' For each free end, the scan runs from the front and links the first non-memo block
            ' behind the arrow that holds the point, so the front-most such block wins. The scan
            ' ends once both ends are linked.
            If (IsNothing(v_arw.LinkBlockStart) = False) And (IsNothing(v_arw.LinkBlockEnd) = False) Then
                Exit For
            End If
            Dim oItm As CElm = CType(m_colItemList.Item(iLoop + 1), CElm)

            If (v_arw.ZOrderIdx > oItm.ZOrderIdx) AndAlso (oItm.ItemKind = CElm.EItemKind.BLOCK) Then
                '  矢線 vs ブロックで
                '  かつ、一つ前にブロックならば
                '  矢線始点の対応
                With CType(oItm, CElmBox)
                    If .IsMemo = False Then
                        If IsNothing(v_arw.LinkBlockStart) Then
                            '  始点がリンクされていなければ
                            If CType(oItm, CElmBox).Contains(v_arw.StartPnt) Then
                                '  始点の重なりがあれば
                                pLinkItemWithEvent(CType(oItm, CElmBox), v_arw, EArrowLinkPos.StartOfArrow)
                            End If
                        End If
                        If IsNothing(v_arw.LinkBlockEnd) Then
                            '  終点がリンクされていなければ
                            If CType(oItm, CElmBox).Contains(v_arw.EndPnt) Then
                                '  終点の重なりがあれば
                                pLinkItemWithEvent(CType(oItm, CElmBox), v_arw, EArrowLinkPos.EndOfArrow)
                            End If
                        End If
                    End If
                End With
            End If
        Next iLoop

        ' Containment runs after linking. Arrows are only checked as possible children, never as
        ' containers.
        pContainChkArrow(v_arw)

    End Sub

    '  -- 矢線の包含関係チェック
    '     戻り値 変更回数
    Private Function pContainChkArrow(ByVal v_oItem As CElm) As Integer
        ' Same as pContainChkBlock without the adopting step.
        Dim iChgCnt As Integer = 0

        If OverlapChkMode <> EOverlapChkMode.LINK_AND_CONTAIN Then
            '  重なりおよび、包含関係を確認しない設定の場合
            Return iChgCnt
        End If

        '  外れたアイテムがあればリンクを切る
        iChgCnt += pContainLinkBreakChk(v_oItem)

        '  新たに包含されている
        '  複数のアイテムがあればリンクを行う
        iChgCnt += pContainedLinkChk(v_oItem)

        Return iChgCnt
    End Function

    '  -- アイテムの包含関係チェック
    '     離脱したや性がなければ、Z Oder 関係目標アイテム(前面にあり)があればリンクを行う
    '     B) ブロックがアイテムを包含する。
    '     [戻り値] 変更 1 / 未変更  0
    Private Function pContainLinkBreakChk(ByVal v_oItem As CElm) As Integer
        Dim iChgCnt As Integer = 0
        Dim oBlk As CElmBox

        ' An item whose rectangle is no longer strictly inside its parent's is released. Touching
        ' an edge counts as outside (see pChkRectOverlap).
        If Not IsNothing(v_oItem.ParentItem) Then
            oBlk = CType(v_oItem.ParentItem, CElmBox)
            If pChkRectOverlap(oBlk.Rect, v_oItem.Rect) <> EOverlapKind.CONTAIN Then
                oBlk.ContainBreakItem(v_oItem)
                RaiseEvent ItemContainBroken(oBlk, v_oItem)
                iChgCnt = 1
            End If
        End If

        '  子アイテムに包含から外れこんでしまうものがあれば
        '  親アイテムから子アイテムを外す
        If v_oItem.ItemKind = CElm.EItemKind.BLOCK Then
            oBlk = CType(v_oItem, CElmBox)
            Dim iLoop As Integer = 0
            ' The index advances only when the child stays. So this loop ends only if
            ' ContainBreakItem drops the child from the block's child list.
            Do While iLoop < v_oItem.ChildItemCnt
                Dim oChild As CElm = v_oItem.ChildItemGet(iLoop)
                If pChkRectOverlap(v_oItem.Rect, oChild.Rect) <> EOverlapKind.CONTAIN Then
                    oBlk.ContainBreakItem(oChild)
                    RaiseEvent ItemContainBroken(CType(v_oItem, CElmBox), oChild)
                    iChgCnt = 1
                Else
                    iLoop += 1
                End If
            Loop
        End If

        Return iChgCnt
    End Function

    '  -- アイテムの包含関係チェック
    '     自身と Z Oder 関係が近い目標アイテム(前面に無し)があれば
    '     自身が目標アイテムを包含していない
    '     自身が目標アイテムを包含できる
    '     ならば リンクする
    '     [戻り値] 変更 1 / 未変更  0
    Private Function pContainLinkChk(ByVal v_oItem As CElm) As Integer
        Dim iChgCnt As Integer = 0

        ' For each non-memo item in front of this one that is not already a descendant and lies
        ' strictly inside its rectangle, that item finds its own container. The container is the
        ' front-most eligible block behind the item, which may be this block or another block
        ' between them in z order.
        For iLoop As Integer = m_colItemList.Count - 1 To 0 Step -1
            Dim oItm As CElm = CType(m_colItemList.Item(iLoop + 1), CElm)

            If oItm.IsMemoItem Then
                '  メモは親子関係成立相手にしない
                Continue For
            End If

            If (v_oItem.ZOrderIdx >= oItm.ZOrderIdx) OrElse _
               (v_oItem.ChildItemChkFull(oItm)) Then
                '  自身の方が前面にある or 子アイテムならば対象外
                Continue For
            ElseIf pChkRectOverlap(v_oItem.Rect, oItm.Rect) = EOverlapKind.CONTAIN Then
                '  Z Oder 関係が近い目標アイテムを包含している
                If pContainedLinkChk(oItm) > 0 Then
                    iChgCnt = 1
                End If
            End If
        Next iLoop

        Return iChgCnt
    End Function

    '  -- 包含アイテムがあればリンクする
    '     [戻り値] 変更 1 / 未変更  0
    Private Function pContainedLinkChk(ByVal v_oItem As CElm) As Integer
        ' Scans from the front and takes the first non-memo block behind the item that CanContain
        ' it and strictly holds its rectangle, so the nearest such block in z order becomes the
        ' parent. Example: blocks at z 1 and 3 both hold an item at z 5, and z 3 is found first.
        For iLoop As Integer = m_colItemList.Count - 1 To 0 Step -1
            Dim oItm As CElm = CType(m_colItemList.Item(iLoop + 1), CElm)

            If (v_oItem.ZOrderIdx > oItm.ZOrderIdx) AndAlso _
                (oItm.ItemKind = CElm.EItemKind.BLOCK) AndAlso _
                (CType(oItm, CElmBox).IsMemo = False) AndAlso _
                (oItm.CanContain(v_oItem) = True) AndAlso _
                (pChkRectOverlap(oItm.Rect, v_oItem.Rect) = EOverlapKind.CONTAIN) Then
                '  自身が対象の前面に存在し、
                '  対象が上記条件にマッチしており、
                '  対象が自身を包含している
                '  ならば包含操作を行う
                If IsNothing(v_oItem.ParentItem) = False Then
                    '  すでに包含されていた場合
                    If oItm.Equals(v_oItem.ParentItem) = False Then
                        '  別アイテムに移動する場合
                        '  この場合一旦外してから改めて包含し直す
                        Dim oParentBlk As CElmBox = CType(v_oItem.ParentItem, CElmBox)
                        ' Re-parenting raises ItemContainBroken for the old parent before
                        ' ItemContain for the new one.
                        oParentBlk.ContainBreakItem(v_oItem)
                        RaiseEvent ItemContainBroken(oParentBlk, v_oItem)
                        oItm.ContainItem(v_oItem)
                        RaiseEvent ItemContain(CType(oItm, CElmBox), v_oItem)
                        Return 1
                    Else
                        Return 0
                    End If
                Else
                    '  既存の包含がないので問答無用で包含する
                    oItm.ContainItem(v_oItem)
                    RaiseEvent ItemContain(CType(oItm, CElmBox), v_oItem)
                    Return 1
                End If
            End If
        Next iLoop

        ' With no container found, an existing parent is kept. Releasing it is left to
        ' pContainLinkBreakChk.
        Return 0
    End Function

    '  -- 包含チェック
    '              v_rctParent の中に v_rctChild が含まれるか
    Private Function pChkRectOverlap(ByVal v_rctParent As Rectangle, ByVal v_rctChild As Rectangle) As EOverlapKind
        ' All tests are strict, and Right and Bottom are X+Width and Y+Height. Example: for a
        ' parent at (0,0,100,100), a child at (100,10,20,20) shares only an edge and gives
        ' NO_OVERLAP. A child at (0,10,20,20) touches the left edge and gives OVERLAP. A child at
        ' (1,1,98,98) has Right 99 < 100 and gives CONTAIN.
        If Not ((v_rctParent.Left < v_rctChild.Right) And (v_rctChild.Left < v_rctParent.Right)) Then
            Return EOverlapKind.NO_OVERLAP
        End If
        If Not ((v_rctParent.Top < v_rctChild.Bottom) And (v_rctChild.Top < v_rctParent.Bottom)) Then
            Return EOverlapKind.NO_OVERLAP
        End If
        If Not ((v_rctParent.Left < v_rctChild.Left) And (v_rctChild.Right < v_rctParent.Right)) Then
            Return EOverlapKind.OVERLAP
        End If
        If Not ((v_rctParent.Top < v_rctChild.Top) And (v_rctChild.Bottom < v_rctParent.Bottom)) Then
            Return EOverlapKind.OVERLAP
        End If

        Return EOverlapKind.CONTAIN
    End Function

    '  -- 領域の更新(自身のみ)
    '  [  v_oItem    ]  更新するアイテム
    Private Sub pAreaUpdate(ByVal v_oItem As CElm)
        ' X and Y only move downward. Width and Height are taken as Right+1 and Bottom+1, extents
        ' from the origin rather than from X/Y. Example: an item at (10,20) sized 30x40 has Right
        ' 40 and Bottom 60, giving Width 41 and Height 61.
        With v_oItem.Rect()
            If .X < m_rctArea.X Then
                m_rctArea.X = .X
            End If
            If .Y < m_rctArea.Y Then
                m_rctArea.Y = .Y
            End If
            If .Right >= m_rctArea.Width Then
                m_rctArea.Width = .Right + 1
            End If
            If .Bottom >= m_rctArea.Height Then
                m_rctArea.Height = .Bottom + 1
            End If
        End With

        '  関連アイテムに
        '  さかのぼった処理を行う
        If v_oItem.RelItems.Count > 0 Then
            ' Related items are folded in recursively, so their rectangles grow the area too.
            With v_oItem.RelItems
                For iLoop As Integer = 1 To .Count
                    pAreaUpdate(CType(.Item(iLoop), CElm))
                Next
            End With
        End If
    End Sub
End Class
