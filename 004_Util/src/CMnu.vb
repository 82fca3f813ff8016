' Wraps a WinForms ContextMenuStrip so callers can build, query and show a popup menu by string
' key instead of by item reference. Items are created as the nested MenuItem type and attached
' either to the strip or under a parent found by key. Each item is also registered in m_lstMenu,
' so every later lookup, removal and property access goes through that key. Selectable items send
' their Click to one handler, which raises MenuClick with the item's key and the tag stored in its
' SubInf. Closing the strip raises Close, then raises Cancel unless the close came from an item
' pick. A parent key must already be registered before children are added under it.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Drawing

Public Class CMnu

#Region "**************** イベント ****************"
    ''' <summary>
    ''' Declared WithEvents so that the Closed handler follows whatever strip is assigned here,
    ''' including the fresh one ClearMenu creates.
    ''' </summary>
    Private WithEvents m_mnuContext As New ContextMenuStrip
    ''' <summary>
    ''' Key-to-item registry for items at every depth, not just top-level ones; it is read both by
    ''' key and by index (MenuVisibleAll, the Closed handler), so it must hold only MenuItem
    ''' instances.
    ''' </summary>
    Private m_lstMenu As New CList
#End Region

#Region "**************** 変数 ****************"
    ''' <summary>
    ''' Caller-owned data carried along with the menu; the class only stores and returns it.
    ''' </summary>
    Private m_oLinkData As Object
    Private m_oSubInfo As Object
    ''' <summary>
    ''' Position relative to the control passed to the control-based ShowMenu; the screen-coordinate
    ''' overload does not update it.
    ''' </summary>
    Private m_pntDisplayPos As Point
    Private m_pntScreenPos As Point
    Private m_pntRealPos As Point
#End Region

#Region " メニュー表示 "
    '**************************************************************************
    '*Function    : ShowMenu
    '*Description : メニューを表示する(フォームからスクリーン)
    '*Arguments   : (I)v_iX
    '               (I)v_iY
    '*Return      : 
    '**************************************************************************
    Public Sub ShowMenu(v_iX As Integer, v_iY As Integer)
        ' Every display path ends here, so m_pntScreenPos always holds the last screen position
        ' the strip was shown at.
        m_pntScreenPos.X = v_iX
        m_pntScreenPos.Y = v_iY

        m_mnuContext.Show(v_iX, v_iY)
    End Sub

    '**************************************************************************
    '*Function    : ShowMenu
    '*Description : メニューを表示する(コントロールからどのコントロール基準か設定)
    '*Arguments   : (I)v_iX
    '               (I)v_iY
    '*Return      : 
    '**************************************************************************
    Public Sub ShowMenu(v_ctlControl As Control, v_iX As Integer, v_iY As Integer)
        ' Stores the control-relative point first, then converts it with PointToScreen. For
        ' example, (10,20) on a control whose client origin is at screen (300,400) opens at
        ' (310,420).
        m_pntDisplayPos.X = v_iX
        m_pntDisplayPos.Y = v_iY

        Dim pntPos As Point = v_ctlControl.PointToScreen(m_pntDisplayPos)

        ShowMenu(pntPos.X, pntPos.Y)
    End Sub

    Public Sub ShowMenuOnStrip(ByVal v_oParent As Control _
                             , ByVal v_oStrip As ToolStripItem _
                             , ByVal v_pntPos As Point)
        ' The item's Bounds origin is added to the requested offset. An item at (40,0) with
        ' v_pntPos (0,22) becomes control-relative (40,22), which places the menu just under that
        ' item when v_oParent is the strip that owns it.
        Dim rectStrip As Rectangle = v_oStrip.Bounds

        ShowMenu(v_oParent, rectStrip.Left + v_pntPos.X, rectStrip.Top + v_pntPos.Y)
    End Sub

    Public Sub CloseMenu()
        m_mnuContext.Close()
    End Sub

    Public Sub ClearMenu()
        m_lstMenu.Clear()
        ' The new strip is assigned before the old one is disposed, so the WithEvents field never
        ' refers to a disposed strip. References obtained earlier from GetContext keep pointing at
        ' the disposed one.
        Dim mnuOld As ContextMenuStrip = m_mnuContext
        m_mnuContext = New ContextMenuStrip
        mnuOld.Dispose()
    End Sub
#End Region

#Region " メニュー追加 "
    ''' <summary>
    ''' Stored in each MenuItem's Tag. The click handler and Clone read LinkData back through a
    ''' cast, so Tag must keep holding this type.
    ''' </summary>
    Private Class SubInf
        Public LinkData As Object = Nothing
        Public CanSelect As Boolean = True
    End Class

    '**************************************************************************
    '*Function    : AddMenu
    '*Description : メニューを追加する
    '*Arguments   : (I)v_sTitle    タイトル
    '               (I)v_sKey      キー
    '*Return      : なし
    '**************************************************************************
    Public Sub AddMenu(v_sTitle As String, v_sKey As String)
        AddMenu("", v_sTitle, v_sKey, Nothing)
    End Sub

    '**************************************************************************
    '*Function    : AddMenu
    '*Description : メニューを追加する
    '*Arguments   : (I)v_sTitle    タイトル
    '               (I)v_sKey      キー
    '*Return      : なし
    '**************************************************************************
    Public Sub AddMenu(v_sParentKey As String, v_sTitle As String, v_sKey As String)
        AddMenu(v_sParentKey, v_sTitle, v_sKey, Nothing)
    End Sub

    ''' <summary>
    ''' Passes False for selectability, so pSetEvent attaches no Click handler and these items never
    ''' raise MenuClick.
    ''' </summary>
    Public Sub AddNoEventMenu(v_sParentKey As String, v_sTitle As String, v_sKey As String)
        AddMenu(v_sParentKey, v_sTitle, v_sKey, Nothing, False)
    End Sub

    Public Sub AddNoEventMenu(v_sTitle As String, v_sKey As String)
        AddNoEventMenu("", v_sTitle, v_sKey)
    End Sub
    Public Sub AddMenu(v_sParentKey As String, v_sTitle As String, v_sKey As String, v_oTag As Object)
        AddMenu(v_sParentKey, v_sTitle, v_sKey, v_oTag, True)
    End Sub

    '**************************************************************************
    '*Function    : AddMenu
    '*Description : メニューを追加する
    '*Arguments   : (I)v_sTitle    タイトル
    '               (I)v_sKey      キー
    '*Return      : なし
    '**************************************************************************
    Public Sub AddMenu(v_sParentKey As String, v_sTitle As String, v_sKey As String, v_oTag As Object, v_bCanSelect As Boolean)
        ' A non-empty parent key is looked up before the new item is built. The key must already
        ' be registered, because the parent is used without a Nothing check.
        Dim itemParent As MenuItem = Nothing
        If (v_sParentKey.Length > 0) Then
            itemParent = CType(m_lstMenu(v_sParentKey), MenuItem)
        End If

        Dim oMenu As MenuItem = pMakeMenu(v_sTitle, v_sKey, v_oTag, v_bCanSelect)

        If (v_sParentKey.Length > 0) Then
            ' Only items added under a parent are forced to text-only display; top-level items
            ' keep the default style.
            oMenu.DisplayStyle = ToolStripItemDisplayStyle.Text
            itemParent.DropDownItems.Add(oMenu)
        Else
            m_mnuContext.Items.Add(oMenu)
        End If

        ' Registration happens after the item is attached, under the same key that became its
        ' Name. RemoveUnderParent, HasThisChild and the clone paths rely on Name and key being
        ' equal.
        m_lstMenu.Add(oMenu, v_sKey)
    End Sub
#End Region

#Region " メニュー削除 "
    Public Sub RemoveMenu(v_sKey As String)
        ' Unknown keys are ignored. For a known key, all descendants are unregistered first, then
        ' the key itself, and then the item is detached from the strip or, for a nested item, from
        ' its OwnerItem's drop-down.
        If m_lstMenu.Contains(v_sKey) Then
            Dim oItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            RemoveUnderParent(v_sKey)
            m_lstMenu.Remove(v_sKey)

            With m_mnuContext.Items
                If .Contains(oItem) Then
                    .Remove(oItem)
                Else
                    CType(oItem.OwnerItem, MenuItem).DropDownItems.Remove(oItem)
                End If
            End With
        End If
    End Sub

    Public Sub RemoveUnderParent(v_sParentKey As String)
        ' Clears the whole subtree below a key but keeps the item itself, registered and attached.
        Dim oItem As MenuItem = CType(m_lstMenu(v_sParentKey), MenuItem)

        If IsNothing(oItem) = False Then
            With oItem.DropDownItems
                For s As Integer = 0 To .Count - 1
                    Dim oSubItem As MenuItem = CType(.Item(s), MenuItem)
                    ' Recurses before unregistering each child, so grandchildren are removed from
                    ' m_lstMenu while the child's own drop-down can still be walked. The loop
                    ' indexes the collection, which is only cleared after the loop.
                    RemoveUnderParent(oSubItem.Name)
                    m_lstMenu.Remove(oSubItem.Name)
                Next s
                .Clear()
            End With
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Default property, so menu("key") = True adds a top-level item whose title and key are both
    ''' "key", and menu("key") = False removes it with its subtree. Setting a value the menu already
    ''' matches does nothing.
    ''' </summary>
    Default Public Property HasMenu(v_sKey As String) As Boolean
        Get
            Return m_lstMenu.Contains(v_sKey)
        End Get
        Set(value As Boolean)
            With m_lstMenu
                If value = True Then
                    If .Contains(v_sKey) = False Then
                        AddMenu(v_sKey, v_sKey)
                    End If
                Else
                    If .Contains(v_sKey) = True Then
                        RemoveMenu(v_sKey)
                    End If
                End If
            End With
        End Set
    End Property

    Public Function HasThisChild(ByVal v_sKey As String, ByVal v_sChildKey As String) As Boolean
        ' HasMenuされている前提
        If m_lstMenu.Contains(v_sKey) = False Then
            Return False
        Else
            ' ContainsKey matches by item Name, which equals the registration key, and checks
            ' direct children only.
            Return CType(m_lstMenu(v_sKey), MenuItem).DropDownItems.ContainsKey(v_sChildKey)
        End If
    End Function

    Public Function HasThisChildRecv(ByVal v_sKey As String, ByVal v_sChildKey As String) As Boolean
        ' HasMenuされている前提
        If m_lstMenu.Contains(v_sKey) = False Then
            Return False
        Else
            Dim oMnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            ' Same check as HasThisChild, but pHasThisChildRecv searches the entire subtree
            ' depth-first.
            Return pHasThisChildRecv(oMnuItem, v_sChildKey)
        End If
    End Function

#Region "メニュー許可 メニュー表示 メニュー見出し"
    Public Property MenuEnable(v_sKey As String) As Boolean
        Get
            ' The getters of MenuEnable, MenuVisible, MenuChecked and MenuTitle return False or an
            ' empty title when the lookup yields Nothing, and their setters then do nothing.
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                Return mnuItem.Enabled
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                mnuItem.Enabled = value
            End If
        End Set
    End Property

    Public Property MenuVisible(v_sKey As String) As Boolean
        Get
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                Return mnuItem.Visible
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                mnuItem.Visible = value
            End If
        End Set
    End Property

    Public Property MenuChecked(v_sKey As String) As Boolean
        Get
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                Return mnuItem.Checked
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                mnuItem.Checked = value
            End If
        End Set
    End Property

    Public Sub MenuVisibleAll()
        ' Walks the registry by index, so items at every depth become visible, not only top-level
        ' ones.
        For i As Integer = 0 To m_lstMenu.Count - 1
            CType(m_lstMenu(i), MenuItem).Visible = True
        Next
    End Sub

    Public Property MenuTitle(v_sKey As String) As String
        Get
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                Return mnuItem.Text
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            Dim mnuItem As MenuItem = CType(m_lstMenu(v_sKey), MenuItem)
            If IsNothing(mnuItem) = False Then
                mnuItem.Text = value
            End If
        End Set
    End Property
#End Region

#Region " メニューマージ "
    Public Sub MergeMenu(v_sParentKey As String, v_oMnu As CMnu)
        ' Moves, rather than copies, the other menu's top-level items into this one. The moved
        ' items keep their Click handlers bound to v_oMnu, so clicks still raise v_oMnu's
        ' MenuClick, and their keys are not added to this registry.
        With v_oMnu.m_mnuContext
            If v_sParentKey.Length > 0 Then
                Dim itemParent As MenuItem = CType(m_lstMenu(v_sParentKey), MenuItem)

                ' Always takes index 0 until the source is empty, because removing an item shifts
                ' the rest down; this keeps the original order.
                Do While (.Items.Count > 0)
                    Dim oItem As MenuItem = CType(.Items(0), MenuItem)

                    .Items.Remove(oItem)

                    itemParent.DropDownItems.Add(oItem)
                Loop
            Else
                Do While (.Items.Count > 0)
                    Dim oItem As MenuItem = CType(.Items(0), MenuItem)

                    .Items.Remove(oItem)

                    m_mnuContext.Items.Add(oItem)
                Loop
            End If
        End With
    End Sub

    '**************************************************************************
    '*Function    : AddMenuFromMenu
    '*Description : メニューをコピーして追加する
    '*Arguments   : (I)v_sParentKey    親キー
    '               (I)v_oMnu          コピー元メニュー
    '*Return      : なし
    '**************************************************************************
    Public Sub AddMenuFromMenu(v_sParentKey As String, v_oMnu As CMnu)
        With v_oMnu.m_mnuContext
            Dim oItem As MenuItem
            Dim oNewItem As MenuItem

            ' Copies under an existing parent only; with an empty parent key nothing is copied.
            ' The source menu is left unchanged.
            If v_sParentKey.Length = 0 Then Exit Sub

            Dim itemParent As MenuItem = CType(m_lstMenu(v_sParentKey), MenuItem)
            For s As Integer = 0 To .Items.Count - 1
                oItem = CType(.Items(s), MenuItem)

                ' Clone carries over text, key, link data and selectability. The copy is wired to
                ' this instance's handler and registered under its Name, and CopyMenu then repeats
                ' this for the whole subtree.
                oNewItem = oItem.Clone()
                pSetEvent(oNewItem)

                m_lstMenu.Add(oNewItem, oNewItem.Name)
                itemParent.DropDownItems.Add(oNewItem)

                CopyMenu(oItem, oNewItem)
            Next s
        End With
    End Sub

    '**************************************************************************
    '*Function    : CopyMenu
    '*Description : メニューをコピーして追加する
    '*Arguments   : (I)v_oItemFr    コピー元
    '               (I)v_oItemTo    コピー先
    '*Return      : なし
    '**************************************************************************
    Public Sub CopyMenu(v_oItemFr As MenuItem, v_oItemTo As MenuItem)
        Dim oItem As MenuItem
        Dim oNewItem As MenuItem

        With v_oItemFr.DropDownItems
            ' Recursive counterpart of AddMenuFromMenu: each child is cloned, wired, registered,
            ' attached under v_oItemTo and then descended into, so the copied tree mirrors the
            ' source's shape and order.
            For s As Integer = 0 To .Count - 1
                oItem = CType(.Item(s), MenuItem)

                oNewItem = oItem.Clone
                pSetEvent(oNewItem)

                m_lstMenu.Add(oNewItem, oNewItem.Name)
                v_oItemTo.DropDownItems.Add(oNewItem)

                CopyMenu(oItem, oNewItem)
            Next s
        End With
    End Sub
#End Region

#Region " 公開 "
    '**************************************************************************
    '*Function    : GetContext
    '*Description : コンテキストメニューを返す
    '*Arguments   : なし
    '*Return      : (O)返り値
    '**************************************************************************
    Public Function GetContext() As ContextMenuStrip
        ' Returns the current strip instance; ClearMenu replaces it, so callers must fetch it
        ' again after clearing.
        GetContext = m_mnuContext
    End Function
#End Region

#Region " 非公開 "
    '**************************************************************************
    '*Function    : pRaiseClickEvent
    '*Description : クリック
    '*Arguments   : (I)v_sMenuKey
    '               (I)v_oTag
    '*Return      : なし
    '**************************************************************************
    Public Event MenuClick(v_sMenuItem As String, v_oTag As Object)
    ''' <summary>
    ''' Overridable so a derived class can intercept or replace the event before MenuClick reaches
    ''' subscribers.
    ''' </summary>
    Protected Overridable Sub pRaiseClickEvent(v_sMenuKey As String, v_oTag As Object)
        RaiseEvent MenuClick(v_sMenuKey, v_oTag)
    End Sub

    '**************************************************************************
    '*Function    : pMakeMenu
    '*Description : メニュー作成
    '*Arguments   : (I)v_sTitle        タイトル
    '               (I)v_sKey          キー
    '               (I)v_oTag          タグ
    '*Return      : なし
    '**************************************************************************
    Private Function pMakeMenu(v_sTitle As String, v_sKey As String, v_oTag As Object, v_bCanSelect As Boolean) As MenuItem
        ' The constructor stores the tag and selectability in a SubInf; pSetEvent then decides
        ' from Selectable whether clicks are wired.
        Dim oMenu As New MenuItem(v_sTitle, v_sKey, v_oTag, v_bCanSelect)

        '  メニュー追加
        pSetEvent(oMenu)

        Return oMenu
    End Function

    Private Sub pSetEvent(v_oMenuItem As MenuItem)
        With v_oMenuItem
            ' Non-selectable items get no handler at all; this is how AddNoEventMenu items stay
            ' silent.
            If .Selectable Then
                AddHandler .Click, AddressOf Me.m_mnuItem_Click
            End If
        End With
    End Sub

    Private Function pHasThisChildRecv(ByVal v_mnuParent As MenuItem, ByVal v_sChildKey As String) As Boolean
        ' Checks the direct children first and only recurses into each child when no direct match
        ' exists, returning on the first hit.
        If v_mnuParent.DropDownItems.ContainsKey(v_sChildKey) Then
            Return True
        Else
            With v_mnuParent.DropDownItems
                For s As Integer = 0 To .Count - 1
                    Dim oMnu As MenuItem = CType(.Item(s), MenuItem)
                    If pHasThisChildRecv(oMnu, v_sChildKey) Then
                        Return True
                    End If
                Next
            End With

            Return False
        End If
    End Function
#End Region

#Region " メニュークリック時イベント"
    '**************************************************************************
    '*Function    : m_mnuItem_Click
    '*Description : クリックされたメニューに対する処理
    '*Arguments   : 
    '*Return      : なし
    '**************************************************************************
    Private WithEvents m_mnuItem As MenuItem
    Private Sub m_mnuItem_Click(sender As Object, e As System.EventArgs) Handles m_mnuItem.Click
        ' The sender's Name is the registration key, and LinkData comes from the SubInf in Tag, so
        ' MenuClick reports exactly the key and tag given to AddMenu.
        Dim oItem As MenuItem = CType(sender, MenuItem)
        With CType(oItem.Tag, SubInf)
            pRaiseClickEvent(oItem.Name, .LinkData)
        End With
    End Sub
#End Region

#Region " メニュークローズ時イベント"
    Public Event Close(v_oMenu As CMnu)
    Public Event Cancel(v_oMenu As CMnu)

    Private Sub m_mnuContext_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles m_mnuContext.Closed
        ' Close is raised on every close, before any Cancel.
        RaiseEvent Close(Me)

        ' Any reason other than an item click or an app focus change counts as a cancel; for
        ' example, Escape (reason Keyboard) raises Close and then Cancel.
        If (e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked) And (e.CloseReason <> ToolStripDropDownCloseReason.AppFocusChange) Then
            RaiseEvent Cancel(Me)
        ElseIf (e.CloseReason = ToolStripDropDownCloseReason.AppFocusChange) Then
            Dim bCancel As Boolean = True
            With m_lstMenu
                ' On a focus change, the menu is treated as cancelled only when no registered item
                ' at any depth is still selected.
                For s As Integer = 0 To .Count - 1
                    If CType(.Item(s), ToolStripMenuItem).Selected = True Then
                        bCancel = False
                    End If
                Next s
            End With

            If (bCancel) Then
                RaiseEvent Cancel(Me)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' LinkData and SubInfo hold caller-owned values that the class only stores and returns.
    ''' </summary>
    Public Property LinkData() As Object
        Get
            Return Me.m_oLinkData
        End Get
        Set(value As Object)
            Me.m_oLinkData = value
        End Set
    End Property

    Public Property SubInfo() As Object
        Get
            Return Me.m_oSubInfo
        End Get
        Set(value As Object)
            Me.m_oSubInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; set only by the control-based ShowMenu.
    ''' </summary>
    Public ReadOnly Property DisplayPos() As Point
        Get
            Return Me.m_pntDisplayPos
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned; nothing in this class sets it.
    ''' </summary>
    Public Property RealPos() As Point
        Set(value As Point)
            Me.m_pntRealPos = value
        End Set
        Get
            Return Me.m_pntRealPos
        End Get
    End Property

    ''' <summary>
    ''' Counts registered items at every depth, not just the top-level entries.
    ''' </summary>
    Public ReadOnly Property MenuCnt() As Integer
        Get
            Return m_lstMenu.Count
        End Get
    End Property

    ''' <summary>
    ''' Menu item that keeps its key in Name and a SubInf in Tag. Selectable controls whether the
    ''' owning CMnu wires its Click.
    ''' </summary>
    Public Class MenuItem
        Inherits ToolStripMenuItem

        Public Sub New(ByVal v_sTitle As String, ByVal v_sKey As String, ByVal v_oTag As Object, ByVal v_bCanSelect As Boolean)
            Dim oSubInf As New SubInf
            oSubInf.LinkData = v_oTag
            oSubInf.CanSelect = v_bCanSelect
            Text = v_sTitle
            Name = v_sKey
            Tag = oSubInf
            ' Selectable mirrors SubInf.CanSelect at construction; changing Selectable later does
            ' not update the SubInf and does not rewire an existing handler.
            If v_bCanSelect Then
                Selectable = True
            Else
                Selectable = False
            End If
        End Sub

        Public Property Selectable() As Boolean
            Get
                Return m_bSelectable
            End Get
            Set(value As Boolean)
                m_bSelectable = value
            End Set
        End Property
        Private m_bSelectable As Boolean = True


        Public Function Clone() As MenuItem
            ' Builds a new SubInf from the same link data, so the clone shares the tag object but
            ' not the SubInf, and it has no drop-down children or Click handler yet.
            Clone = New MenuItem(Text, Name, DirectCast(Tag, SubInf).LinkData, Selectable)
        End Function
    End Class

End Class
