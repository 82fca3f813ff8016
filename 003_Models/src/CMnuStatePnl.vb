' Builds the context menu for a state-diagram panel on top of the shared CComMnu menu, and reports
' every choice through one MenuClick event typed by this class's EMenu. The constructor turns on
' the base copy/paste and undo/redo items. It then adds two parent groups, edit modes and insert,
' whose children are keyed by EMenu values. Clicks on base items and on added items come in
' through two separate handlers, and both are turned into the same event.
#Region " option & Imports "

Option Explicit On
Imports System.Windows.Forms
Imports Util

#End Region

Public Class CMnuStatePnl
    Inherits CComMnu

#Region " Member Variables "

    ''' <summary>
    ''' Starting at 500 keeps the group keys (500 and 501) apart from the EMenu item keys, which run
    ''' from 0 to 9.
    ''' </summary>
    Private Enum ESubMenu
        CHG_MODE = 500
        INSERT
    End Enum

    Public Enum EMenu
        MODE_FIX
        MODE_MOVE
        MODE_STATE
        MODE_TRANS
        MODE_START
        INSERT_STATE
        INSERT_START
        PASTE
        UNDO
        REDO
        ' 기타 메뉴는 간격을 잘 띄어서 추가해주도록
    End Enum

#End Region

#Region " Properties "

    ''' <summary>
    ''' This is the single outlet for both the base items (paste, undo, redo) and the added mode and
    ''' insert items.
    ''' </summary>
    Public Event MenuClick(ByVal v_eMenuKey As EMenu)

    ''' <summary>
    ''' Reads and sets the enabled state of the base menu's PASTE item; CanUndo and CanRedo do the
    ''' same for the base UNDO and REDO items.
    ''' </summary>
    Public Property CanPaste() As Boolean
        Get
            Return Me.MenuEnable(CComMnu.EMenu.PASTE)
        End Get
        Set(ByVal v_bEnable As Boolean)
            Me.MenuEnable(CComMnu.EMenu.PASTE) = v_bEnable
        End Set
    End Property

    Public Property CanUndo() As Boolean
        Get
            Return Me.MenuEnable(CComMnu.EMenu.UNDO)
        End Get
        Set(ByVal v_bEnable As Boolean)
            Me.MenuEnable(CComMnu.EMenu.UNDO) = v_bEnable
        End Set
    End Property

    Public Property CanRedo() As Boolean
        Get
            Return Me.MenuEnable(CComMnu.EMenu.REDO)
        End Get
        Set(ByVal v_bEnable As Boolean)
            Me.MenuEnable(CComMnu.EMenu.REDO) = v_bEnable
        End Set
    End Property

#End Region

#Region " Functions And Procedures "

    Public Sub New()
        Dim oMsgRes As CMsgResBehavior = CMsgResBehavior.Inst
        Dim oWorRes As Mdl.CWordRes = Mdl.CWordRes.Inst

        Me.HasEdit = False
        Me.HasDelete = False
        Me.HasCopyPaste = True
        Me.HasUndoRedo = True
        ' Copy stays disabled even though the copy/paste items are turned on, so only paste can
        ' become active.
        Me.MenuEnable(CComMnu.EMenu.COPY) = False


        ' Parent entries are added as no-event menus, and their children below are keyed with
        ' EMenu values that the added-click handler converts back.
        Me.AddNoEventMenu("", oMsgRes.CHANGE_EDIT_MODE, ESubMenu.CHG_MODE)
        Me.AddMenu(ESubMenu.CHG_MODE, CComWordRes.Inst.FIX(), EMenu.MODE_FIX)
        Me.AddMenu(ESubMenu.CHG_MODE, CComWordRes.Inst.MOVE(), EMenu.MODE_MOVE)
        Me.AddMenu(ESubMenu.CHG_MODE, oMsgRes.ADD_STATE, EMenu.MODE_STATE)
        Me.AddMenu(ESubMenu.CHG_MODE, oMsgRes.ADD_STATE_TRANSITION, EMenu.MODE_TRANS)
        Me.AddMenu(ESubMenu.CHG_MODE, oMsgRes.ADD_ORIGIN_AND_END_PNT, EMenu.MODE_START)

        Me.AddNoEventMenu("", CComWordRes.Inst.INSERT(), ESubMenu.INSERT)
        Me.AddMenu(ESubMenu.INSERT, CWordResLogics.Inst.ELM_NM_LOGIC_STATE_STATE(), EMenu.INSERT_STATE)
        Me.AddMenu(ESubMenu.INSERT, oWorRes.PR_ATTR_ORIG_PNT() & "/" & oWorRes.PR_ATTR_END_PNT(), EMenu.INSERT_START)

    End Sub

    ''' <summary>
    ''' Only paste, undo and redo are passed on; a click on any other base item, such as copy,
    ''' raises nothing.
    ''' </summary>
    Private Sub CDfdMnuPnl_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles MyBase.MenuClick
        Select Case DirectCast(v_eMenuKey, CComMnu.EMenu)
            Case CComMnu.EMenu.PASTE
                RaiseEvent MenuClick(EMenu.PASTE)
            Case CComMnu.EMenu.UNDO
                RaiseEvent MenuClick(EMenu.UNDO)
            Case CComMnu.EMenu.REDO
                RaiseEvent MenuClick(EMenu.REDO)
        End Select
    End Sub

    Private Sub CDfdMnuPnl_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles Me.AddedMenuClick
        ' The string key is converted numerically back to EMenu, so a key of "1" raises MODE_MOVE;
        ' a key that is not numeric would throw.
        RaiseEvent MenuClick(CType(v_sMenuKey, EMenu))
    End Sub

#End Region

End Class
