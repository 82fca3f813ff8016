' Hosts one condition of an action: a tag label on the left and, beside it, a child panel that
' edits the condition either as a nested AND/OR logical group or as code. SetInfo builds the child
' through pGetNewCtrl, disposes any previous child and sizes the new one with AjustPanel.
' ChangeMode flips the record's IsLogical flag and reruns SetInfo to swap the child. Menu,
' highlight, GetInfo and Term calls go to the base first and then to the child, while SetEditMode
' goes to the child alone. A right-click on the tag opens a menu whose switch, add and delete
' items act on this element or, through the panel set by SetParentLogicalPanel, on its sibling
' list.
Option Strict On

Imports CodeStruct
Imports Models.Logics.Exp
Partial Public Class TSubActionCondElmBase
    Inherits TActionBase

    '***************************************************************************
    '*  定数定義
    '***************************************************************************
    ''' <summary>種別プロパティのインデックス。</summary>
    ''' <remarks>種別定数が変わってもインデックスは変わらない</remarks>
    Private Enum ECondMenu
        TO_LOGICAL = 0
        TO_CODE = 1
    End Enum

    '***************************************************************************
    '*  メンバー変数
    '***************************************************************************
    ''' <summary>条件エレメント　論理パネル</summary>
    ''' <remarks></remarks>
    Private m_pnlCond As TActionBase
    Private WithEvents m_oCondMenu As New CComMnu
    ''' <summary>
    ''' Set only when this element sits inside a logical group; while it is Nothing the add and
    ''' delete menu items stay hidden.
    ''' </summary>
    Private m_oParentLogicalPanel As TSubActionCondElmLogical

    '***************************************************************************
    '*  プロパティ
    '***************************************************************************

    Public Sub SetParentLogicalPanel(ByVal v_oPanel As TSubActionCondElmLogical)
        Me.m_oParentLogicalPanel = v_oPanel
    End Sub


    '***************************************************************************
    '*  メソッド
    '***************************************************************************

    Public Sub AjustPanel()
        ' The child fills the client area to the right of and below its own location, e.g. client
        ' width 300 with child Left 80 gives width 220.
        With Me.m_pnlCond
            .Size = New Size(Me.ClientSize.Width - .Left, Me.ClientSize.Height - .Top)
        End With
        ' A logical child must also lay out its own condition list, which in turn resizes nested
        ' elements.
        If CType(Me.DataInfo, CActionCond).IsLogical Then
            CType(Me.m_pnlCond, TSubActionCondElmLogical).AjustPanel()
        End If
    End Sub

    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, _
                                                    ByVal v_bHasDlyOprt As Boolean, _
                                                    ByVal v_mnuSelectionMenu As  _
                                                    CComMnuGrpSelection)
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        Me.m_pnlCond.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    End Sub

    Public Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)
        Me.m_pnlCond.SetEditMode(v_bEditable)
    End Sub

    Public Overrides Sub SetInfo(ByVal v_recLogicExp As CActionBase)
        Call MyBase.SetInfo(v_recLogicExp)
        Dim l_recCondExp As CActionCond = CType(v_recLogicExp, CActionCond)
        ' The new child is built and filled before the old one is removed, so if building throws,
        ' the old child stays in place.
        Dim l_oNewCtrl As TActionBase = Me.pGetNewCtrl(l_recCondExp.IsLogical)
        l_oNewCtrl.SetInfo(l_recCondExp.CondExp)
        If Me.m_pnlCond IsNot Nothing Then
            'NOTE: Set時に古いコントロールをリソース解放する
            Me.Controls.Remove(Me.m_pnlCond)
            Me.m_pnlCond.Term()
            Me.m_pnlCond.Dispose()
        End If
        ' AjustPanel reads m_pnlCond, so the field must point to the new child before it runs.
        Me.m_pnlCond = l_oNewCtrl
        Me.AjustPanel()
        Me.Controls.Add(Me.m_pnlCond)
    End Sub

    Public Sub ChangeMode()
        Dim l_recExp As CActionCond = CType(Me.DataInfo, CActionCond)
        ' Toggle: a logical condition becomes code and a code condition becomes logical; SetInfo
        ' then replaces the child to match the new flag.
        If l_recExp.IsLogical Then
            l_recExp.IsLogical = False
        Else
            l_recExp.IsLogical = True
        End If
        Me.SetInfo(l_recExp)
    End Sub

    ''' <summary>   ACCESS違反を補足するためのトラップ関数
    ''' </summary>
    ''' <returns></returns>
    Public Function CanCreateLogicalPanel() As Boolean
        ' Builds a throwaway logical panel from a fresh record and returns False if any step
        ' throws, disposing the panel either way.
        Dim l_pnlNew As TActionBase = Me.pGetNewCtrl(True)
        Try
            'NOTE: 特別に初期化ファンクションを呼ぶ。
            Dim l_recCondExp As CActionCond = CType(CActionCond.GetNewRec(), CActionCond)
            l_recCondExp.IsLogical = True
            ' The panel is parented to this control only while SetInfo runs, then removed again
            ' before disposal.
            Me.Controls.Add(l_pnlNew)
            l_pnlNew.SetInfo(l_recCondExp.CondExp)
            Me.Controls.Remove(l_pnlNew)
            l_pnlNew.Term()
            l_pnlNew.Dispose()

            Return True
        Catch ex As Exception
            ' Errors during cleanup are swallowed so the method still returns False.
            Try
                l_pnlNew.Term()
                l_pnlNew.Dispose()
            Catch ex2 As Exception
            End Try
            Return False
        End Try

    End Function

    Public Overrides Sub GetInfo(ByVal v_recLogicExp As CActionBase)
        MyBase.GetInfo(v_recLogicExp)
        Dim l_recCondExp As CActionCond = CType(v_recLogicExp, CActionCond)
        ' The base writes its own fields first, then the child writes its state into the
        ' condition's CondExp.
        Call Me.m_pnlCond.GetInfo(l_recCondExp.CondExp)
    End Sub

    Public Overrides Sub Term()
        MyBase.Term()
        ' This guard lets Term run even when SetInfo never created a child.
        If Me.m_pnlCond IsNot Nothing Then
            Me.Controls.Remove(Me.m_pnlCond)
            Me.m_pnlCond.Term()
            Me.m_pnlCond.Dispose()
        End If
    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        Me.m_pnlCond.HighlightText(v_sTarget)
    End Sub

    ''' <summary>
    ''' The child is placed at the right edge of the tag label at top 0 and receives the menus this
    ''' control already holds; the caller must still call SetInfo.
    ''' </summary>
    Private Function pGetNewCtrl(ByVal v_bIsLogical As Boolean) As TActionBase
        Dim l_pnlRet As TActionBase = Nothing
        If v_bIsLogical Then
            'NOTE: 関数を呼ぶと、StackOverflowが発生。
            l_pnlRet = New TSubActionCondElmLogical
        Else
            l_pnlRet = New TActionCode With {.AutoChangeMode = True}
        End If
        l_pnlRet.Location = New Point(Me.lblTag.Right, 0)
        With CType(l_pnlRet, TActionBase)
            .LoadCtlRes()
            .Init()
            .SetInsertAndSelectionMenu(Me.m_mnuInsertMenu, Me.m_bHasDlyOprt, Me.m_oSelectionMenu)
        End With
        Return l_pnlRet
    End Function

    Private Sub lblTag_RightClick(ByVal v_oSender As Models.TComCtrlDef, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles lblTag.RightClick
        Dim l_recExp As CActionCond = CType(Me.DataInfo, CActionCond)
        With Me.m_oCondMenu
            ' Only the switch to the opposite kind is shown: a logical condition offers the code
            ' item, and a code condition offers the logical item.
            If l_recExp.IsLogical Then
                .MenuVisible(CStr(CInt(ECondMenu.TO_CODE))) = True
                .MenuVisible(CStr(CInt(ECondMenu.TO_LOGICAL))) = False
            Else
                .MenuVisible(CStr(CInt(ECondMenu.TO_CODE))) = False
                .MenuVisible(CStr(CInt(ECondMenu.TO_LOGICAL))) = True
            End If
            .MenuVisible(CComMnu.EMenu.ADD) = False
            .MenuVisible(CComMnu.EMenu.DELETE) = False
            ' Add needs a parent group; Delete also needs that group to hold more than one
            ' condition, so with CondCnt 1 the last condition can't be deleted.
            If Me.m_oParentLogicalPanel IsNot Nothing Then
                .MenuVisible(CComMnu.EMenu.ADD) = True
                If Me.m_oParentLogicalPanel.CondCnt() > 1 Then
                    .MenuVisible(CComMnu.EMenu.DELETE) = True
                End If
            End If
            .ShowMenu(v_oSender, e.X, e.Y)
        End With
    End Sub

    Private Sub m_oCondMenu_AddedMenuClick2(ByVal v_mnuSender As CComMnu, _
                                             ByVal v_sMenuKey As String, _
                                             ByVal v_oTag As Object) _
            Handles m_oCondMenu.AddedMenuClick2
        ' Both switch keys call ChangeMode, since only the item for the opposite kind is ever
        ' visible.
        Select Case CInt(v_sMenuKey)
            Case ECondMenu.TO_LOGICAL
                Me.ChangeMode()
            Case ECondMenu.TO_CODE
                Me.ChangeMode()
        End Select
    End Sub

    Private Sub m_oCondMenu_MenuClick2(ByVal v_mnuSender As CComMnu, _
                                        ByVal v_eMenuKey As CComMnu.EMenu) _
                            Handles m_oCondMenu.MenuClick2
        Select Case v_eMenuKey
            Case CComMnu.EMenu.DELETE
                ' The parent removes, terminates and disposes this element; the parent is set here
                ' because these items are shown only when it is.
                Me.m_oParentLogicalPanel.RemoveCond(Me)
            Case CComMnu.EMenu.ADD
                Me.m_oParentLogicalPanel.AddCond()
        End Select

    End Sub

    ''' <summary>
    ''' コントロールサイズ変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shadows Sub TLogicCondElmBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The tag spans the full height; the child is resized only once it exists and while the
        ' client area is non-empty (a width or height of 0 skips it).
        Me.lblTag.Height = Me.ClientSize.Height
        If Me.m_pnlCond IsNot Nothing Then
            If Me.ClientSize.Width * Me.ClientSize.Height > 0 Then
                Me.AjustPanel()
            End If
        End If
    End Sub


    '***************************************************************************
    '*  コンストラクタ・デストラクタ
    '***************************************************************************
    Public Sub New()

        Call Me.InitializeComponent()
        Dim l_oMsgResLogics As CMsgResLogics = CMsgResLogics.Inst
        With Me.m_oCondMenu
            .HasAdd = True
            .HasEdit = False
            .HasDelete = False
            .HasDelete = True
            ' Switch items are keyed by the enum value as a string; their visibility is decided on
            ' each right-click.
            Call .AddMenu(l_oMsgResLogics.COND_TO_CODE, CStr(CInt(ECondMenu.TO_CODE)))
            Call .AddMenu(l_oMsgResLogics.COND_TO_LOGICAL, CStr(CInt(ECondMenu.TO_LOGICAL)))
        End With
        CType(Me.lblTag, TComLblDef).BorderStyle = BorderStyle.FixedSingle
    End Sub

End Class
