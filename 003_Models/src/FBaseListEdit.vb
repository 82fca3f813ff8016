'-----------------------------------------------------------------------
' システム   : Bond System
' サブシステム: Model
' プロセス名 : フォーム
' クラス名   : FBaseListEdit
' 機能       : 一覧編集形式の基本フォーム
'-----------------------------------------------------------------------
Imports System.Drawing

''' <summary>
''' Adds to the list form a button panel, a right-click menu and copy/paste of nodes, turning
''' buttons, keys and menu items into edit, copy, delete and reorder operations on the listed nodes.
''' </summary>
Public Class FBaseListEdit
	Inherits FBaseList

#Region "メンバ変数"
	Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.List.Edit")
	Protected WithEvents m_mnuCom As New CComMnu
	''' <summary>
	''' Node copied by Ctrl+C or the COPY menu item; Ctrl+V and PASTE insert copies of it, and the
	''' PASTE item stays disabled while it is Nothing.
	''' </summary>
	Private m_recCopyData As Mdl.CNode
#End Region

#Region "コンストラクタ"
    '-----------------------------------------------------------------------
    ' 機能      : コンストラクタ
    ' 返り値    : なし
    Public Sub New()
		MyBase.New()

		'この呼び出しが、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
#End Region

#Region "オーバーライド関数"
    '-----------------------------------------------------------------------
    ' 機能      : ボタンが押された時
    ' 返り値    : なし
    Protected Overridable Sub pBtnEvent(ByVal v_bkndBtn As TComBtnpnl01.BtnKind)
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)
        Dim week As Mdl.CNode = Nothing
        ' Every button except New needs a selected row; with none the method returns quietly,
        ' without the closing trace.
        If v_bkndBtn <> TComBtnpnl01.BtnKind.BtnNew Then                '-- 新規でなければ、選択要素を取得
            week = CType(pGetSelectedRecord, Mdl.CNode)
            If week Is Nothing Then
                Exit Sub
            End If
        Else
            MsgBox("FBaseListEditは使用禁止")
        End If

        Select Case v_bkndBtn
            Case TComBtnpnl01.BtnKind.BtnNew, TComBtnpnl01.BtnKind.BtnEdit      '-- 編集/新規
                pViewEditForm(week)
            Case TComBtnpnl01.BtnKind.BtnCopy                       '-- コピー
                ' -1 tells pCopyOprt to use MakeCopyDataAndAdd instead of inserting at a row.
                pCopyOprt(week, -1)
            Case TComBtnpnl01.BtnKind.BtnDelete                     '-- 削除
                pDeleteOprt()
        End Select
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub
    Protected Overridable Sub pViewEditForm(ByVal v_recData As Mdl.CBaseElm)
        v_recData.ViewEditForm(Nothing)
    End Sub
    Protected Overridable Sub pDeleteOprt()
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)
        '-- 削除可能なら削除
        If pConfirmDelete() Then
            Dim bIsDelete As Boolean = False
            With pGetSelectedRecords()
                For ii As Integer = 0 To .Count - 1
                    If CType(.GetElm(ii), Mdl.CNode).ChkAndDelWithMsg() Then
                        bIsDelete = True
                    End If
                Next
            End With
            If bIsDelete Then
                pRecordAcs.Commit()
                ReSetData()
                m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hook that lets subclasses ask before deleting; the default allows it.
    ''' </summary>
    Protected Overridable Function pConfirmDelete() As Boolean
        Return True
    End Function
    Protected Sub pCopyOprt(ByVal v_recData As Mdl.CNode, ByVal v_iIdx As Integer)
        ' A row index inserts the copy just after that row, so pasting on row 2 places it at
        ' position 3. ReSetData then reloads the grids with the new node.
        If v_iIdx < 0 Then
            v_recData.MakeCopyDataAndAdd()
        Else
            v_recData.MakeCopyDataAndAddTo(v_iIdx + 1)
        End If
        ReSetData()
    End Sub

    Protected Overrides Sub pGrdDblClick(ByVal v_recData As Mdl.CBaseElm)
        pViewEditForm(v_recData)
    End Sub

    Protected Overrides Sub pGrdDelClick(ByVal v_acsData As Mdl.CBaseList)
        pDeleteOprt()
    End Sub

    Protected Overrides Sub pGrdEnterClick(ByVal v_recData As Mdl.CBaseElm)
        pViewEditForm(v_recData)
    End Sub

    Protected Overrides Sub pGrdRightClick(ByVal v_recData As Mdl.CBaseElm, ByVal v_posPnt As Point)
        pMakeGrdMnu(v_recData)
        m_mnuCom.ShowMenu(grdRecList, v_posPnt.X, v_posPnt.Y)
    End Sub
    ''' <summary>
    ''' LinkData stores the clicked record so m_mnuCom_MenuClick can act on it after the menu
    ''' closes.
    ''' </summary>
    Protected Overridable Sub pMakeGrdMnu(ByVal v_recData As Mdl.CBaseElm)
        With m_mnuCom
            .HasCopyPaste = True
            If IsNothing(m_recCopyData) Then
                .MenuEnable(CComMnu.EMenu.PASTE) = False
            Else
                .MenuEnable(CComMnu.EMenu.PASTE) = True
            End If
            .HasUpDown = True
            .LinkData = v_recData
        End With
    End Sub
#End Region

#Region "プライベート関数"
    Private Sub bpnlBtnPanel_BtnClick(ByVal v_bkndBtn As TComBtnpnl01.BtnKind) Handles bpnlBtnPanel.BtnClick
		pBtnEvent(v_bkndBtn)
	End Sub
	Private Sub FBaseListEdit_KeyCtrlC(ByVal v_recMdl As Mdl.CBaseElm) Handles MyBase.KeyCtrlC
		' Keeps the node for later pasting.
		m_recCopyData = CType(v_recMdl, Mdl.CNode)
	End Sub
	Private Sub FBaseListEdit_KeyCtrlV(ByVal v_iRowIdx As Integer) Handles MyBase.KeyCtrlV
		If Not IsNothing(m_recCopyData) Then
			pCopyOprt(m_recCopyData, v_iRowIdx)
		End If
	End Sub
	Private Sub FBaseListEdit_Resize(ByVal v_oSender As Object, ByVal v_eEventArgs As EventArgs) Handles Me.Resize
        ' Right-aligns the button panel 10 px from the edge; with client width 800 and panel width
        ' 200, Left becomes 590. The search panel gets a top of 6 instead of the base handler's
        ' 10.
        bpnlBtnPanel.Left = ClientSize.Width - bpnlBtnPanel.Width - 10
        bpnlBtnPanel.Top = 6
        pnlSearch.Top = 6
    End Sub
	Private Sub m_mnuCom_MenuClick(ByVal v_eMenuItem As CComMnu.EMenu) Handles m_mnuCom.MenuClick
		m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)
		Dim recNode As Mdl.CBaseElm = CType(m_mnuCom.LinkData, Mdl.CBaseElm)
		Dim acsNode As Mdl.CNodeList = CType(DataInfo, Mdl.CNodeList)
        ' Menu actions act on the visible grid, which ChangeGrid may have swapped for an added one.
        Dim grd As TComGrdRecList = pGetCurGrid()
        Select Case v_eMenuItem
            Case CComMnu.EMenu.EDIT
                recNode.ViewEditForm()

            Case CComMnu.EMenu.DELETE
                pDeleteOprt()

            Case CComMnu.EMenu.COPY
                m_recCopyData = CType(recNode, Mdl.CNode)

            Case CComMnu.EMenu.PASTE
                ' The copy goes just after the selected row of the visible grid.
                pCopyOprt(m_recCopyData, grd.SelectedIdx)

            Case CComMnu.EMenu.UP
                grd.SelectedRowUp()
                ' Moving a row only changes the grid; Commit on the node list stores the new
                ' order. The True passed in the TO_TOP and TO_BOTTOM cases moves the row all the
                ' way.
                acsNode.Commit()

            Case CComMnu.EMenu.DOWN
                grd.SelectedRowDn()
                acsNode.Commit()

            Case CComMnu.EMenu.UP_TO_TOP
                grd.SelectedRowUp(True)
                acsNode.Commit()

            Case CComMnu.EMenu.DOWN_TO_BOTTOM
                grd.SelectedRowDn(True)
                acsNode.Commit()
        End Select
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub
#End Region

End Class
