'-----------------------------------------------------------------------
' システム   : Bond System
' サブシステム: Model
' プロセス名 : フォーム
' クラス名   : FBaseList
' 機能       : 一覧形式の基本フォーム
'-----------------------------------------------------------------------
Imports System.Drawing

''' <summary>
''' Lists a CNodeList in one designer grid (grdRecList) and any number of added grids, keeps them
''' refreshed from the list's and nodes' DtUpdate events, and turns grid input into overridable
''' hooks and the KeyCtrlC/KeyCtrlV events.
''' </summary>
Public Class FBaseList
    Inherits FBase

    ''' <summary>
    ''' Raised only from grdRecList's KeyCtrlC, because AddGrid does not hook KeyCtrlC on the grids
    ''' it creates; the same holds for KeyCtrlV below.
    ''' </summary>
    Protected Event KeyCtrlC(ByVal v_recMdl As Mdl.CBaseElm)
    Protected Event KeyCtrlV(ByVal v_iRowIdx As Integer)

#Region "メンバ変数"
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.List")
    ''' <summary>
    ''' Holds every grid. pInitForm puts grdRecList at index 0 and AddGrid appends the others in
    ''' call order; pSetDataInfoToForm relies on index 0 being the grid that owns the form's data.
    ''' </summary>
    Private m_lstGrdList As New Util.CList
    ''' <summary>
    ''' Index into m_lstGrdList of the one visible grid that pGetCurGrid returns and the selection
    ''' helpers act on.
    ''' </summary>
    Private m_iCurGridIdx As Integer = 0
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

#Region "パブリック関数"
    ''' <summary>
    ''' Creates a hidden grid with grdRecList's bounds and its own record list v_acsMdl, so only
    ''' ChangeGrid can make it visible. It shares grdRecList's handlers for double click, right
    ''' click, Delete and Enter, but not Selected.
    ''' </summary>
    Public Sub AddGrid(ByVal v_eMdlKind As Mdl.CCtlr.EMdlKind, ByVal v_acsMdl As Mdl.CBaseList)
        Dim newGrd As New TComGrdRecList
        newGrd.Location = grdRecList.Location
        newGrd.Size = grdRecList.Size
        newGrd.Visible = False
        newGrd.MdlKind = v_eMdlKind
        newGrd.SetRecords(v_acsMdl)

        AddHandler newGrd.DblClick, AddressOf grdRecList_DblClick
        AddHandler newGrd.RightClick, AddressOf grdRecList_RightClick
        AddHandler newGrd.DelKeyDn, AddressOf grdRecList_DelKeyDn
        AddHandler newGrd.EnterClick, AddressOf grdRecList_EnterClick
        m_lstGrdList.Add(newGrd, Nothing)
        Me.Controls.Add(newGrd)
    End Sub

    ''' <summary>
    ''' Hides the current grid, switches the index, then shows the new one; layout is suspended so
    ''' the swap is drawn once. For example, after one AddGrid, ChangeGrid(1) shows the added grid
    ''' in grdRecList's place.
    ''' </summary>
    Public Sub ChangeGrid(ByVal v_iGridIdx As Integer)
        Me.SuspendLayout()
        pGetCurGrid.Visible = False
        m_iCurGridIdx = v_iGridIdx
        pGetCurGrid.Visible = True
        Me.ResumeLayout()
    End Sub
#End Region

#Region "プロパティー"
    Protected ReadOnly Property pRecordAcs() As Mdl.CNodeList
        Get
            Return CType(DataInfo, Mdl.CNodeList)
        End Get
    End Property
#End Region

#Region "オーバーライド関数"
    '-----------------------------------------------------------------------
    ' 機能      : フォームの初期化
    ' 返り値    : なし
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()
        ' Runs after the base initialisation so the designer grid exists and takes index 0 ahead
        ' of any grid added earlier.
        m_lstGrdList.InsertFirst(grdRecList, Nothing)
    End Sub
    '-----------------------------------------------------------------------
    ' 機能      : フォームの終了
    ' 返り値    : なし
    Protected Overrides Sub pCloseForm()
        ' Undoes the subscriptions made in SetData and pSetDataInfoToForm, so a node list that
        ' outlives the form stops calling back into it.
        With CType(DataInfo, Mdl.CNodeList)
            For ii As Integer = 0 To .Count - 1
                RemoveHandler CType(.GetElm(ii), Mdl.CNode).DtUpdate, AddressOf pDtUpdate
            Next
            RemoveHandler .DtUpdate, AddressOf pDtAcsUpdate
        End With
        MyBase.pCloseForm()
    End Sub
    '-----------------------------------------------------------------------
    ' 機能      : フォームのデータセット
    ' 返り値    : なし
    Public Overrides Sub SetData(ByVal v_oData As Object)
        '-- データのセット
		MyBase.SetData(v_oData)
        AddHandler CType(v_oData, Mdl.CNodeList).DtUpdate, AddressOf pDtAcsUpdate
    End Sub
    ''' <summary>
    ''' Grid 0 is rebound to the new data. Added grids keep the lists given to AddGrid and are only
    ''' redrawn through ViewRecords.
    ''' </summary>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        Dim acsRec As Mdl.CNodeList = CType(v_oData, Mdl.CNodeList)
        If Not IsNothing(acsRec.IconImage) Then
            Icon = acsRec.IconImage
        End If
        For ii As Integer = 0 To m_lstGrdList.Count - 1
            Dim grd As TComGrdRecList = CType(m_lstGrdList.Item(ii), TComGrdRecList)
            If ii = 0 Then
                grd.SetRecords(v_oData)
            Else
                grd.ViewRecords()
            End If
        Next
        '-- DtUpdate監視
        With CType(v_oData, Mdl.CNodeList)
            For ii As Integer = 0 To .Count - 1
                With CType(.GetElm(ii), Mdl.CNode)
                    ' Removing before adding keeps one subscription per node when this runs again
                    ' through ReSetData; removing a handler that was never added does nothing.
                    RemoveHandler .DtUpdate, AddressOf pDtUpdate
                    AddHandler .DtUpdate, AddressOf pDtUpdate
                End With
            Next
        End With
    End Sub
    ''' <summary>
    ''' Passes a single changed node to every grid, so an edit shows in each view without a full
    ''' reload.
    ''' </summary>
    Private Sub pDtUpdate(ByVal v_recInf As Mdl.CNode)
        For ii As Integer = 0 To m_lstGrdList.Count - 1
            Dim grd As TComGrdRecList = CType(m_lstGrdList.Item(ii), TComGrdRecList)
            grd.SetData(v_recInf)
        Next
    End Sub

    Protected Function pGetSelectedRecord() As Mdl.CBaseElm
        Return pGetCurGrid.GetSelectedRecord()
    End Function
    Protected Function pGetSelectedRecords() As Mdl.CBaseList
        Return pGetCurGrid.GetSelectedRecords()
    End Function
    Protected Function pGetCheckedRecords(ByVal v_iChkClm As Integer) As Mdl.CBaseList
        Return pGetCurGrid.GetCheckedRecords(v_iChkClm)
    End Function
    Protected Sub pGetCheckedRecords(ByVal v_iChkClm As Integer, ByVal v_acsBaseList As Mdl.CBaseList)
        pGetCurGrid.GetCheckedRecords(v_iChkClm, v_acsBaseList)
    End Sub
    ''' <summary>
    ''' Hooks below do nothing here; subclasses override them to act on grid input.
    ''' </summary>
    Protected Overridable Sub pGrdDblClick(ByVal v_recData As Mdl.CBaseElm)

    End Sub
    Protected Overridable Sub pGrdRightClick(ByVal v_recData As Mdl.CBaseElm, ByVal v_recPos As Point)

    End Sub
    Protected Overridable Sub pGrdEnterClick(ByVal v_recData As Mdl.CBaseElm)

    End Sub
    Protected Overridable Sub pGrdDelClick(ByVal v_acsData As Mdl.CBaseList)

    End Sub
    Protected Overridable Sub pGrdDtSelected(ByVal v_recData As Mdl.CBaseElm)

    End Sub
    '-----------------------------------------------------------------------
    ' 機能      : タイトルの更新
    ' 返り値    : なし
    Protected Overrides Sub pUpdateDscnTitle()
        ReSetData()
    End Sub
#End Region

#Region "プライベート関数"
    Private Sub pDtAcsUpdate(ByVal v_acsRec As Mdl.CNodeList)
        ' Only a change in row count triggers a full reload; for example, 5 rows against a list
        ' now holding 6 calls ReSetData. Edits that keep the count arrive per node through
        ' pDtUpdate instead.
        If v_acsRec.Count <> grdRecList.RowCnt Then     '-- 件数が異なれば、更新
            ReSetData()
        End If
    End Sub
    Protected Function pGetCurGrid() As TComGrdRecList
        Return CType(m_lstGrdList.Item(m_iCurGridIdx), TComGrdRecList)
    End Function
    Private Sub grdRecList_DblClick(ByVal v_grdList As TComGrdRec, ByVal v_recData As Mdl.CBaseElm) Handles grdRecList.DblClick
        pGrdDblClick(v_recData)
    End Sub
    Private Sub grdRecList_DelKeyDn(ByVal v_acsMdl As Mdl.CBaseList) Handles grdRecList.DelKeyDn
        pGrdDelClick(v_acsMdl)
    End Sub
    Private Sub grdRecList_EnterClick(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As Mdl.CBaseElm) Handles grdRecList.EnterClick
        pGrdEnterClick(v_recMdl)
    End Sub
    Private Sub grdRecList_KeyCtrlC(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As Mdl.CBaseElm) Handles grdRecList.KeyCtrlC
        RaiseEvent KeyCtrlC(v_recMdl)
    End Sub
    Private Sub grdRecList_KeyCtrlV(ByVal v_grdList As TComGrdRec, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer) Handles grdRecList.KeyCtrlV
        RaiseEvent KeyCtrlV(v_iRowIdx)
    End Sub
    Private Sub grdRecList_RightClick(ByVal v_recData As Mdl.CBaseElm, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdRecList.RightClick
        ' Repackages the mouse coordinates as a Point for the hook.
        pGrdRightClick(v_recData, New Point(e.X, e.Y))
    End Sub
    Private Sub grdRecList_Selected(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As Mdl.CBaseElm) Handles grdRecList.Selected
        pGrdDtSelected(v_recMdl)
    End Sub
    ''' <summary>
    ''' Applies the same keys to every grid so switching grids keeps the filter; an empty key array
    ''' falls back to ViewRecords.
    ''' </summary>
    Private Sub pnlSearch_SearchKeySet(ByVal v_saKeys() As String) Handles pnlSearch.SearchKeySet
        For ii As Integer = 0 To m_lstGrdList.Count - 1
            Dim grd As TComGrdRecList = CType(m_lstGrdList.Item(ii), TComGrdRecList)
            If v_saKeys.Length > 0 Then
                grd.SetFilter(v_saKeys)
            Else
                grd.ViewRecords()
            End If
        Next
    End Sub

    '-- リサイズ
    Private Sub FBaseList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnlSearch.Left = 10
        pnlSearch.Top = 10
        ' Fills the width with 10 px margins and the height down to 10 px above the bottom; a
        ' 800x600 client with the grid top at 50 gives 780x540. Added grids then copy these
        ' bounds.
        grdRecList.Size = New System.Drawing.Point(ClientSize.Width - 20, ClientSize.Height - grdRecList.Top - 10)
        For ii As Integer = 0 To m_lstGrdList.Count - 1
            Dim grd As TComGrdRecList = CType(m_lstGrdList.Item(ii), TComGrdRecList)
            grd.Location = grdRecList.Location
            grd.Size = grdRecList.Size
        Next
    End Sub
    Protected Sub pSetListTitle(ByVal v_sMdlNm As String, ByVal v_sElmNm As String)
        ' Formats the title as element then model, for example ("Bonds", "Item") gives "Item [
        ' Bonds ]".
        pSetFormTitle(v_sElmNm & " [ " & v_sMdlNm & " ]")
    End Sub

#End Region

End Class
