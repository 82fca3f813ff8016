' Edits an AND/OR group of conditions: an AND/OR label with a colored background strip on the left
' and a list panel of child condition elements. SetInfo creates one child per record condition
' through pMakeCondCtl, and each child is linked back here so its own menu can call AddCond and
' RemoveCond, which update both the record's condition list and the list panel. GetInfo pulls each
' child's data and writes the control, list and row sizes back into the record. Double-clicking
' the label or strip switches the group kind, and menu, edit-mode, highlight and Term calls are
' forwarded to every child.
Option Strict On

Imports CodeStruct
Imports Models.Logics.Exp
Imports Models.Misc.CtlPanel.List

Partial Public Class TSubActionCondElmLogical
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
    ''' <summary>AND/ORメニュー</summary>
    Private WithEvents m_oCondMenu As New CComMnu
    '***************************************************************************
    '*  メソッド
    '***************************************************************************
    ''' <summary>
    ''' 「AND」「OR」ポップアップメニュー生成
    ''' </summary>
    ''' <param name="v_oSender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblAndOr_RightClick(ByVal v_oSender As Models.TComCtrlDef, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles lblAndOr.RightClick, lblBg.RightClick
        ' Right-click offers only the code item; Me.Parent is the condition element that added
        ' this panel to its Controls, and the click handlers cast LinkData back to that type.
        With Me.m_oCondMenu
            .MenuVisible(CStr(CInt(ECondMenu.TO_CODE))) = True
            .MenuVisible(CStr(CInt(ECondMenu.TO_LOGICAL))) = False
            .MenuVisible(CComMnu.EMenu.DELETE) = False
            .LinkData = Me.Parent
            .ShowMenu(v_oSender, e.Location.X, e.Location.Y)
        End With
    End Sub
    
    Public Overrides Sub Term()
        MyBase.Term()
        ' Each child element is terminated before the list panel itself.
        With Me.pnlCtlList
            For i As Integer = 0 To .ItemCnt - 1
                CType(.GetItem(i), TSubActionCondElmBase).Term()
            Next
        End With
        Me.pnlCtlList.Term()
    End Sub

    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, _
                                                    ByVal v_bHasDlyOprt As Boolean, _
                                                    ByVal v_mnuSelectionMenu As  _
                                                    CComMnuGrpSelection)
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        With Me.pnlCtlList
            For i As Integer = 0 To .ItemCnt - 1
                ' The base receives the menus first, then every child element, so nested groups
                ' get them through their own elements.
                CType(.GetItem(i), TSubActionCondElmBase).SetInsertAndSelectionMenu _
                                                (v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
            Next
        End With
    End Sub

    Public Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)
        With Me.pnlCtlList
            For i As Integer = 0 To .ItemCnt - 1
                CType(.GetItem(i), TSubActionCondElmBase).SetEditMode(v_bEditable)
            Next
        End With
    End Sub

    Public Overrides Sub SetInfo(ByVal v_recLogicExp As CActionBase)
        Call MyBase.SetInfo(v_recLogicExp)
        ' Layout is suspended on both controls while the children are created and resumed in
        ' reverse order at the end.
        Me.SuspendLayout()
        Me.pnlCtlList.SuspendLayout()
        Dim l_recCondExpLogical As CLogicExpCondLogical = CType(v_recLogicExp, CLogicExpCondLogical)
        Me.pUpdateAndOrLabel(l_recCondExpLogical)
        With l_recCondExpLogical
            ' Row heights saved in the record are applied before the items are set, so row i gets
            ' CellHeightAry(i).
            Me.pnlCtlList.SetRowCellSize(.ListSize.CellHeightAry)
            With .CondList
                For i As Integer = 0 To .Count - 1
                    Dim l_recCond As CActionCond = CType(.Item(i), CActionCond)
                    ' The row index equals the condition's position in CondList, which keeps the
                    ' controls and the records in the same order.
                    Dim l_pnlElm As TActionBase = Me.pMakeCondCtl(l_recCond)
                    Me.pnlCtlList.SetItem(i, l_pnlElm)
                Next
            End With
        End With
        Me.pnlCtlList.ResumeLayout()
        Me.ResumeLayout()
    End Sub

    Public Overrides Sub GetInfo(ByVal v_recLogicExp As CActionBase)
        MyBase.GetInfo(v_recLogicExp)
        Dim l_recCondExpLogical As CLogicExpCondLogical = CType(v_recLogicExp, CLogicExpCondLogical)
        With Me.pnlCtlList
            For i As Integer = 0 To .ItemCnt - 1
                Dim l_pnlCond As TActionBase = CType(.GetItem(i), TActionBase)
                Dim l_recCond As CActionCond = CType(l_pnlCond.DataInfo, CActionCond)
                ' Each child writes into the record it received in SetInfo, taken back from its
                ' DataInfo.
                l_pnlCond.GetInfo(l_recCond)
                ' The current row height is stored at the same index so the next SetInfo restores
                ' it; CellHeightAry needs at least ItemCnt slots.
                l_recCondExpLogical.ListSize.CellHeightAry(i) = .GetItemPanel(i).Height
            Next
        End With
        l_recCondExpLogical.MySize = Me.Size
        l_recCondExpLogical.ListPos = Me.pnlCtlList.Location
        ' Only width slot 0 is written, so the list is kept as a single column.
        l_recCondExpLogical.ListSize.CellWidthAry(0) = Me.pnlCtlList.Width
    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        With Me.pnlCtlList
            For i As Integer = 0 To .ItemCnt - 1
                Dim l_pnlCond As TSubActionCondElmBase = _
                                CType(.GetItem(i), TSubActionCondElmBase)
                ' Skips slots for which GetItem returns Nothing.
                If l_pnlCond IsNot Nothing Then
                    l_pnlCond.HighlightText(v_sTarget)
                End If
            Next
        End With
    End Sub

    Public Sub AjustPanel()
        Me.SuspendLayout()
        With Me.lblAndOr
            ' Centers the label vertically: client height 100 with label height 20 gives Top 40.
            .Top = CInt((Me.ClientSize.Height / 2) - (.Height / 2))
        End With
        Me.lblBg.Height = Me.ClientSize.Height
        With Me.pnlCtlList
            ' The list fills the client area to the right of and below its own location.
            .Size = New Size(Me.ClientSize.Width - .Left, Me.ClientSize.Height - .Top)
            .AjustPanel()
        End With

        ' After the list is laid out, each child element re-lays out its own child panel, which
        ' recurses into nested logical groups.
        Me.pAjustCondElmPanel()
        Me.ResumeLayout()
    End Sub

    ''' <summary>論理が持つ条件数を取得する。</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CondCnt() As Integer
        Return Me.pnlCtlList.ItemCnt
    End Function

    Public Sub AddCond()
        Dim l_recCondExpLogical As CLogicExpCondLogical = CType(Me.DataInfo, CLogicExpCondLogical)
        ' The record creates and appends the condition, and its control is appended to the list,
        ' so both stay in the same order.
        Dim l_recCond As CActionCond = l_recCondExpLogical.AddCond()
        Dim l_pnlNewCond As TActionBase = Me.pMakeCondCtl(l_recCond)
        Me.pnlCtlList.AddItem(l_pnlNewCond)
        Me.pnlCtlList.AjustPanel()
    End Sub

    ''' <summary>条件エレメントと対応する条件を削除する。</summary>
    ''' <param name="v_pnlChild"></param>
    ''' <remarks></remarks>
    Public Sub RemoveCond(ByVal v_pnlChild As TSubActionCondElmBase)
        Dim l_pnlCondList As CLogicExpCondLogical = CType(Me.DataInfo, CLogicExpCondLogical)
        Dim l_recExp As CActionCond = CType(v_pnlChild.DataInfo, CActionCond)
        ' The record is updated first; the control is then taken out of the list, terminated and
        ' disposed.
        l_pnlCondList.RemoveCond(l_recExp)
        Me.pnlCtlList.RemoveItem(v_pnlChild)
        v_pnlChild.Term()
        v_pnlChild.Dispose()
        Me.pnlCtlList.AjustPanel()
    End Sub

    ''' <summary>
    ''' 入力可能なコードまたは論理コントロールの作成
    ''' </summary>
    ''' <param name="v_recChild"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function pMakeCondCtl(ByVal v_recChild As CActionCond) As TActionBase
        ' The record decides which control type it creates, and the cast requires a condition
        ' element. Init runs before SetInfo, and the parent link is set before it as well.
        Dim l_pnlNewCond As TSubActionCondElmBase = CType(v_recChild.CreateEditCtrl(), TSubActionCondElmBase)
        With l_pnlNewCond
            .LoadCtlRes()
            .Init()
            .SetParentLogicalPanel(Me)
            .SetInfo(CType(v_recChild, Logics.Exp.CActionBase))
            .SetInsertAndSelectionMenu(Me.m_mnuInsertMenu, Me.m_bHasDlyOprt, Me.m_oSelectionMenu)
        End With
        Return l_pnlNewCond
    End Function

    Private Sub m_oCondMenu_AddedMenuClick2(ByVal v_mnuSender As CComMnu, _
                                            ByVal v_sMenuKey As String, _
                                            ByVal v_oTag As Object) _
            Handles m_oCondMenu.AddedMenuClick2
        ' LinkData is the element that holds this group, so ChangeMode on it replaces this whole
        ' group panel through that element's SetInfo, disposing this control.
        Dim l_pnlChild As TSubActionCondElmBase = CType(v_mnuSender.LinkData, TSubActionCondElmBase)
        Select Case CInt(v_sMenuKey)
            Case ECondMenu.TO_CODE
                l_pnlChild.ChangeMode()
            Case ECondMenu.TO_LOGICAL
                l_pnlChild.ChangeMode()
        End Select
    End Sub

    Private Sub m_oCondMenu_MenuClick2(ByVal v_mnuSender As CComMnu, _
                                                ByVal v_eMenuKey As CComMnu.EMenu) _
                                    Handles m_oCondMenu.MenuClick2
        ' Delete is hidden when this menu opens, so Add, which appends a new condition to this
        ' group, is the item reached here.
        Dim l_pnlChild As TSubActionCondElmBase = CType(v_mnuSender.LinkData, TSubActionCondElmBase)
        Select Case v_eMenuKey
            Case CComMnu.EMenu.DELETE
                Me.RemoveCond(l_pnlChild)
            Case CComMnu.EMenu.ADD
                Me.AddCond()
        End Select
    End Sub

    ''' <summary>
    ''' AND/ORラベルの背景色変更
    ''' </summary>
    ''' <param name="v_oSender"></param>
    ''' <remarks></remarks>
    Private Sub lblAndOr_DblClick(ByVal v_oSender As Models.TComCtrlDef) Handles lblAndOr.DblClick, lblBg.DblClick
        Dim l_recCondExpLogic As CLogicExpCondLogical = CType(Me.DataInfo, CLogicExpCondLogical)
        ' The record toggles its kind first, then the label text and both colors are refreshed
        ' from it.
        l_recCondExpLogic.ChangeKind()
        Me.pUpdateAndOrLabel(l_recCondExpLogic)
    End Sub

    ''' <summary>AND/ORラベルの色変更</summary>
    ''' <param name="recCond">このエレメントを所有する論理条件。</param>
    ''' <remarks></remarks>
    Private Sub pUpdateAndOrLabel(ByVal recCond As CLogicExpCondLogical)

        Me.lblAndOr.Text = recCond.KindStr
        Me.lblAndOr.BackColor = recCond.GetAndOrColor()
        ' The strip takes the same color as the label so the two read as one block.
        Me.lblBg.BackColor = Me.lblAndOr.BackColor

    End Sub

    ''' <summary>論理に含まれる条件エレメントのサイズを再設定する。</summary>
    ''' <remarks></remarks>
    Private Sub pAjustCondElmPanel()
        Dim l_pnlList As TPanelList = Me.pnlCtlList
        For i As Integer = 0 To l_pnlList.ItemCnt - 1
            Dim l_pnlLogicCondElm As TSubActionCondElmBase = CType(l_pnlList.GetItem(i), TSubActionCondElmBase)
            If l_pnlLogicCondElm IsNot Nothing Then
                l_pnlLogicCondElm.AjustPanel()
            End If
        Next
    End Sub

    ''' <summary>   コントロールサイズ変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shadows Sub TLogicExpLogicalCond_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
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
            ' The menu items use the same string keys that the right-click handler shows or hides.
            Call .AddMenu(l_oMsgResLogics.COND_TO_CODE, CStr(CInt(ECondMenu.TO_CODE)))
            Call .AddMenu(l_oMsgResLogics.COND_TO_LOGICAL, CStr(CInt(ECondMenu.TO_LOGICAL)))
        End With

    End Sub

End Class
