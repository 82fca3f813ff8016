' Wraps the generic menu base with a fixed set of common editing commands keyed by the EMenu
' enumeration, so callers show, enable and toggle items through enum values instead of string
' keys. Every enum-typed property converts the enum with CStr, which yields its numeric text such
' as "100", and forwards to the string-keyed base member of the same name. The Has* properties add
' or remove one item, or a group of related items, through the base AddMenu and RemoveMenu. On a
' click, the overridden raise routine turns a numeric key inside the enum range back into EMenu
' and raises the typed events; any other key goes to the Added* events.
Option Explicit On

Imports Util

Public Class CComMnu
    Inherits CMnu

    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Mnu")

    ''' <summary>
    ''' Values run consecutively from 100, so EDIT is 100, COPY 103, SEARCH 118 and END_OF_MENU 119;
    ''' pRaiseClickEvent uses this contiguous range to tell built-in items from caller-added ones,
    ''' so a member added before END_OF_MENU falls inside it.
    ''' </summary>
    Public Enum EMenu
        EDIT = 100
        INSERT
        DELETE
        COPY
        CUT
        PASTE
        ADD
        UP
        UP_TO_TOP
        DOWN
        DOWN_TO_BOTTOM
        TO_FRONT
        TO_BACK
        TO_LEFT
        TO_RIGHT
        UNDO
        REDO
        CLOSE
        SEARCH
        ''' <summary>
        ''' Upper bound of the click range, and itself inside that range because the Case test uses
        ''' an inclusive To.
        ''' </summary>
        END_OF_MENU
    End Enum

    ''' <summary>
    ''' As the Default property it allows the shorthand mnu(EMenu.EDIT) = False to hide an item; the
    ''' key handed to the base is numeric text, e.g. EMenu.DELETE becomes "102".
    ''' </summary>
    Default Public Overloads Property MenuVisible(ByVal v_eMenu As EMenu) As Boolean
        Get
            Return MyBase.MenuVisible(CStr(v_eMenu))
        End Get
        Set(value As Boolean)
            MyBase.MenuVisible(CStr(v_eMenu)) = value
        End Set
    End Property


    Public Overloads Property MenuEnable(ByVal v_eKey As EMenu) As Boolean
        Set(ByVal Value As Boolean)
            MyBase.MenuEnable(CStr(v_eKey)) = Value
        End Set
        Get
            Return MyBase.MenuEnable(CStr(v_eKey))
        End Get
    End Property

    Public Overloads Property MenuChecked(ByVal v_eMenu As EMenu) As Boolean
        Get
            Return MyBase.MenuChecked(CStr(v_eMenu))
        End Get
        Set(value As Boolean)
            MyBase.MenuChecked(CStr(v_eMenu)) = value
        End Set
    End Property

    Public Overloads Property MenuTitle(ByVal v_eMenu As EMenu) As String
        Get
            Return MyBase.MenuTitle(CStr(v_eMenu))
        End Get
        Set(value As String)
            MyBase.MenuTitle(CStr(v_eMenu)) = value
        End Set
    End Property

    ''' <summary>
    ''' The Has* properties below read this getter, but add and remove through AddMenu and
    ''' RemoveMenu with a title taken from CComWordRes.Inst.
    ''' </summary>
    Public Overloads Property HasMenu(ByVal v_eKey As EMenu) As Boolean
        Get
            Return MyBase.HasMenu(CStr(v_eKey))
        End Get
        Set(value As Boolean)
            MyBase.HasMenu(CStr(v_eKey)) = value
        End Set
    End Property

    ''' <summary>
    ''' The setter adds the item only when absent and removes it only when present, so assigning the
    ''' same value twice leaves the menu unchanged.
    ''' </summary>
    Public Property HasEdit() As Boolean
        Get
            Return HasMenu(EMenu.EDIT)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.EDIT) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.EDIT(), EMenu.EDIT)
                End If
            Else
                If HasMenu(EMenu.EDIT) = True Then
                    MyBase.RemoveMenu(EMenu.EDIT)
                End If
            End If
        End Set
    End Property

    Public Property HasInsert() As Boolean
        Get
            Return HasMenu(EMenu.INSERT)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.INSERT) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.INSERT(), EMenu.INSERT)
                End If
            Else
                If HasMenu(EMenu.INSERT) = True Then
                    MyBase.RemoveMenu(EMenu.INSERT)
                End If
            End If
        End Set
    End Property

    Public Property HasDelete() As Boolean
        Get
            Return HasMenu(EMenu.DELETE)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.DELETE) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.DELETE(), EMenu.DELETE)
                End If
            Else
                If HasMenu(EMenu.DELETE) = True Then
                    MyBase.RemoveMenu(EMenu.DELETE)
                End If
            End If
        End Set
    End Property

    Public Property HasAdd() As Boolean
        Get
            Return HasMenu(EMenu.ADD)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.ADD) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.ADD(), EMenu.ADD)
                End If
            Else
                If HasMenu(EMenu.ADD) = True Then
                    MyBase.RemoveMenu(EMenu.ADD)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The four move items are handled as one group, but only UP is tested, both by the getter and
    ''' to decide whether to add or remove; the other three are taken to follow UP.
    ''' </summary>
    Public Property HasUpDown() As Boolean
        Get
            Return HasMenu(EMenu.UP)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.UP) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.MOVE_UP(), EMenu.UP)
                    MyBase.AddMenu("", CComWordRes.Inst.UP_TO_TOP(), EMenu.UP_TO_TOP)
                    MyBase.AddMenu("", CComWordRes.Inst.MOVE_DOWN(), EMenu.DOWN)
                    MyBase.AddMenu("", CComWordRes.Inst.DOWN_TO_BOTTOM(), EMenu.DOWN_TO_BOTTOM)
                End If
            Else
                If HasMenu(EMenu.UP) = True Then
                    MyBase.RemoveMenu(EMenu.UP)
                    MyBase.RemoveMenu(EMenu.UP_TO_TOP)
                    MyBase.RemoveMenu(EMenu.DOWN)
                    MyBase.RemoveMenu(EMenu.DOWN_TO_BOTTOM)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds COPY and PASTE together but reads only COPY. PASTE is also controlled on its own by
    ''' HasPaste, so after HasCopyPaste = True, HasPaste reads True, and HasPaste = False removes
    ''' PASTE while COPY stays.
    ''' </summary>
    Public Property HasCopyPaste() As Boolean
        Get
            Return HasMenu(EMenu.COPY)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.COPY) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.COPY(), EMenu.COPY)
                    MyBase.AddMenu("", CComWordRes.Inst.PASTE(), EMenu.PASTE)
                End If
            Else
                If HasMenu(EMenu.COPY) = True Then
                    MyBase.RemoveMenu(EMenu.COPY)
                    MyBase.RemoveMenu(EMenu.PASTE)
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter uses the two-argument AddMenu overload (title, key), as do HasPaste, HasLR,
    ''' HasUndoRedo, HasClose and HasSearch.
    ''' </summary>
    Public Property HasCut() As Boolean
        Get
            Return HasMenu(EMenu.CUT)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.CUT) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.CUT(), EMenu.CUT)
                End If
            Else
                If HasMenu(EMenu.CUT) = True Then
                    MyBase.RemoveMenu(EMenu.CUT)
                End If
            End If
        End Set
    End Property

    Public Property HasPaste() As Boolean
        Get
            Return HasMenu(EMenu.PASTE)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.PASTE) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.PASTE(), EMenu.PASTE)
                End If
            Else
                If HasMenu(EMenu.PASTE) = True Then
                    MyBase.RemoveMenu(EMenu.PASTE)
                End If
            End If
        End Set
    End Property

    Public Property HasFrontBack() As Boolean
        Get
            Return HasMenu(EMenu.TO_FRONT)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.TO_FRONT) = False Then
                    MyBase.AddMenu("", CComWordRes.Inst.TO_FRONT(), EMenu.TO_FRONT)
                    MyBase.AddMenu("", CComWordRes.Inst.TO_BACK(), EMenu.TO_BACK)
                End If
            Else
                If HasMenu(EMenu.TO_FRONT) = True Then
                    MyBase.RemoveMenu(EMenu.TO_FRONT)
                    MyBase.RemoveMenu(EMenu.TO_BACK)
                End If
            End If
        End Set
    End Property

    Public Property HasLR() As Boolean
        Get
            Return HasMenu(EMenu.TO_LEFT)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.TO_LEFT) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.TO_LEFT(), EMenu.TO_LEFT)
                    MyBase.AddMenu(CComWordRes.Inst.TO_RIGHT(), EMenu.TO_RIGHT)
                End If
            Else
                If HasMenu(EMenu.TO_LEFT) = True Then
                    MyBase.RemoveMenu(EMenu.TO_LEFT)
                    MyBase.RemoveMenu(EMenu.TO_RIGHT)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' UNDO and REDO are added and removed as a pair; only UNDO is tested.
    ''' </summary>
    Public Property HasUndoRedo() As Boolean
        Get
            Return HasMenu(EMenu.UNDO)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.UNDO) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.UNDO(), EMenu.UNDO)
                    MyBase.AddMenu(CComWordRes.Inst.REDO(), EMenu.REDO)
                End If
            Else
                If HasMenu(EMenu.UNDO) = True Then
                    MyBase.RemoveMenu(EMenu.UNDO)
                    MyBase.RemoveMenu(EMenu.REDO)
                End If
            End If
        End Set
    End Property


    Public Property HasClose() As Boolean
        Get
            Return HasMenu(EMenu.CLOSE)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.CLOSE) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.CLOSE(), EMenu.CLOSE)
                End If
            Else
                If HasMenu(EMenu.CLOSE) = True Then
                    MyBase.RemoveMenu(EMenu.CLOSE)
                End If
            End If
        End Set
    End Property

    Public Property HasSearch() As Boolean
        Get
            Return HasMenu(EMenu.SEARCH)
        End Get
        Set(ByVal v_bHasEdit As Boolean)
            If v_bHasEdit = True Then
                If HasMenu(EMenu.SEARCH) = False Then
                    MyBase.AddMenu(CComWordRes.Inst.SEARCH(), EMenu.SEARCH)
                End If
            Else
                If HasMenu(EMenu.SEARCH) = True Then
                    MyBase.RemoveMenu(EMenu.SEARCH)
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Menu Click Event
    ''' </summary>
    Shadows Event MenuClick(ByVal v_eMenuKey As EMenu)
    ''' <summary>
    ''' These shadow base-class events of the same names and give handlers the EMenu type; the 2
    ''' variant also passes the sender, so one handler can serve several menus.
    ''' </summary>
    Shadows Event MenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As EMenu)

    ''' <summary>
    ''' Menu Click Event
    ''' </summary>
    Event AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object)
    ''' <summary>
    ''' Raised for items whose key is not a number in the EMenu range, i.e. items added with other
    ''' keys; the tag given when the item was added is passed through.
    ''' </summary>
    Event AddedMenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_sMenuKey As String, ByVal v_oTag As Object)

    ''' <summary>
    ''' A new menu starts with EDIT and DELETE, so HasEdit and HasDelete read True until set False;
    ''' every other item must be switched on explicitly.
    ''' </summary>
    Public Sub New()
        MyBase.AddMenu("", CComWordRes.Inst.EDIT(), EMenu.EDIT)
        MyBase.AddMenu("", CComWordRes.Inst.DELETE(), EMenu.DELETE)
    End Sub

    ''' <summary>
    ''' Routes a click by its key. A numeric key from 100 to 119 is converted back to EMenu, e.g.
    ''' "103" raises MenuClick(COPY) and then MenuClick2; a numeric key outside that range such as
    ''' "5", or a non-numeric key such as "myItem", raises AddedMenuClick and then AddedMenuClick2
    ''' with the tag.
    ''' </summary>
    Protected Overrides Sub pRaiseClickEvent(v_sMenuKey As String, v_oTag As Object)
        If CCommon.IsNum(v_sMenuKey) = True Then
            Select Case CInt(v_sMenuKey)
                Case EMenu.EDIT To EMenu.END_OF_MENU
                    RaiseEvent MenuClick(CInt(v_sMenuKey))
                    RaiseEvent MenuClick2(Me, CInt(v_sMenuKey))
                Case Else
                    RaiseEvent AddedMenuClick(v_sMenuKey, v_oTag)
                    RaiseEvent AddedMenuClick2(Me, v_sMenuKey, v_oTag)
            End Select
        Else
            RaiseEvent AddedMenuClick(v_sMenuKey, v_oTag)
            RaiseEvent AddedMenuClick2(Me, v_sMenuKey, v_oTag)
        End If
    End Sub
End Class
