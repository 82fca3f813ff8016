' Shows the input and output lists of a CUsedDt in two grids, grdIn and grdOut, keeps them current
' as the data changes, and passes double-click and drag gestures on to its host. SetDt subscribes
' to the list's DtChanged event, and each change rebuilds both grids through pResetDt. pResetDt
' detaches the per-row DtUpdate handlers, reloads the records and attaches the handlers again, so
' an update to one node refreshes only its matching rows through pDataUpdate. Term undoes both
' kinds of subscription. DtExists and ChkDtIo answer membership queries against the grids' model
' lists.
Option Explicit On

Imports Util.CLogMgr
Imports Models.Mdl
Imports Models.Mdl.Sb
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Dt

''' <summary>
''' Used Dt panel
''' </summary>
''' <remarks></remarks>
Public Class TPnlComIo : Inherits TComCtrlDef

#Region "Member Values"
    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Iopnl01")

    '-------------------------------------------------------------------------
    '   Used Dt List
    '-------------------------------------------------------------------------
    Private m_oUsedDt As CUsedDt

    '-------------------------------------------------------------------------
    '   Triger data
    '-------------------------------------------------------------------------
    Private m_recTriggerPrc As CWorker
    Private m_recTriggerDfd As CField

#End Region

#Region "Initial Setting"


    ''' <summary>
    ''' Carries the panel and a wrapper that holds the double-clicked record and tells whether it
    ''' came from the input grid.
    ''' </summary>
    Public Event DblClick(ByVal v_pnlIo As TPnlComIo, v_oDtMdlWithIo As CComDtMdlWithIo)

    '-------------------------------------------------------------------------
    '   Constructor
    '-------------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
    End Sub

    '-------------------------------------------------------------------------
    '   Initial data
    '-------------------------------------------------------------------------
    Public Overrides Sub Init()
        MyBase.Init()
        ' The grids are initialised only after the base control, so the base state is ready before
        ' either grid is set up.
        grdIn.Init()
        grdOut.Init()
    End Sub

    '-------------------------------------------------------------------------
    '   Load Resources
    '-------------------------------------------------------------------------
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        '-------------------------------------------------------------------------
        '   Populate Controls
        '-------------------------------------------------------------------------
        lblTitle.Text = CComFrmWordRes.Inst.AVAILABLE_DATA
        grdIn.LoadCtlRes()
        grdOut.LoadCtlRes()
    End Sub

    '-------------------------------------------------------------------------------
    '   Terminate function
    '-------------------------------------------------------------------------------
    Public Overrides Sub Term()
        ' Row handlers are detached before the grids terminate, so later DtUpdate events from row
        ' nodes no longer reach this panel.
        pRemoveHandler(grdIn)
        pRemoveHandler(grdOut)
        If Not IsNothing(m_oUsedDt) Then
            RemoveHandler m_oUsedDt.DtChanged, AddressOf pTriggerRecUpdatePrc
        End If
        grdIn.Term()
        grdOut.Term()
    End Sub

    '-------------------------------------------------------------------------
    '   Set Dt
    '-------------------------------------------------------------------------
    Public Overloads Sub SetDt(ByVal v_oUsedDt As CUsedDt)
        ' The old list is detached before it is replaced, otherwise its DtChanged would keep
        ' calling pResetDt and rebuild the grids from the new list.
        If Not IsNothing(m_oUsedDt) Then
            RemoveHandler m_oUsedDt.DtChanged, AddressOf pTriggerRecUpdatePrc
        End If
        m_oUsedDt = v_oUsedDt

        'handle
        AddHandler m_oUsedDt.DtChanged, AddressOf pTriggerRecUpdatePrc

        'set dt
        pResetDt()
    End Sub

#End Region

#Region "Public functions"

    '-------------------------------------------------------------------------
    '   Review data
    '-------------------------------------------------------------------------
    Public Sub ReviewData()
        ' Asks both grids to show their records again; unlike pResetDt, this neither reloads from
        ' m_oUsedDt nor touches the row handlers.
        grdIn.ViewRecords()
        grdOut.ViewRecords()
    End Sub

    '-------------------------------------------------------------------------
    '   Get Model Acs
    '-------------------------------------------------------------------------
    Public Function GetMdlAcsIn() As CBaseList
        Return grdIn.GetMdlAcs()
    End Function

    '-------------------------------------------------------------------------
    '   Get Model Acs
    '-------------------------------------------------------------------------
    Public Function GetMdlAcsOut() As CBaseList
        Return grdOut.GetMdlAcs()
    End Function

    '-------------------------------------------------------------------------
    '   Check dt existence
    '-------------------------------------------------------------------------
    Public Function DtExists(ByVal v_recDt As CDtBase) As Boolean
        ' A record counts as used if it appears in either grid's model list.
        If GetMdlAcsIn.ElmExists(v_recDt) Then
            Return True
        ElseIf GetMdlAcsOut.ElmExists(v_recDt) Then
            Return True
        End If
        Return False
    End Function

    '-------------------------------------------------------------------------
    '   Get kind of input output
    '-------------------------------------------------------------------------
    Public Function ChkDtIo(ByVal v_recDt As CDtBase) As CComEnumValue.IoKind
        ' Example: a record in both lists gives IO, one only in the input list gives I, and one
        ' only in the output list gives O.
        If GetMdlAcsIn().ElmExists(v_recDt) Then
            If GetMdlAcsOut().ElmExists(v_recDt) Then
                Return CComEnumValue.IoKind.IO
            Else
                Return CComEnumValue.IoKind.I
            End If
        ElseIf GetMdlAcsOut().ElmExists(v_recDt) Then
            Return CComEnumValue.IoKind.O
        Else
            ' A record in neither list yields -1 cast to the enum, which callers can test to mean
            ' the record is not used here.
            Return CType(-1, CComEnumValue.IoKind)
        End If
    End Function

#End Region

#Region "Private functions"

    '-------------------------------------------------------------------------
    '   Add data
    '-------------------------------------------------------------------------
    Private Sub pResetDt()
        ' When no list has been set, a new CUsedDt is created so that both grids can still be
        ' loaded from its In and Out lists.
        If IsNothing(m_oUsedDt) Then
            m_oUsedDt = New CUsedDt
        End If

        With m_oUsedDt
            pSetDataGrid(.InList, grdIn)
            pSetDataGrid(.OutList, grdOut)
        End With
    End Sub

    '-------------------------------------------------------------------------
    '   Set data grid
    '-------------------------------------------------------------------------
    Private Sub pSetDataGrid(ByVal v_acsDtList As CDtBaseList, ByVal v_grdDtGrid As TComGrdDtList)
        ' Handlers come off the current rows before SetRecords replaces them. Otherwise the old
        ' nodes would keep calling pDataUpdate, and nodes that remain would be subscribed twice
        ' and refresh twice per update.
        pRemoveHandler(v_grdDtGrid)
        v_grdDtGrid.SetRecords(v_acsDtList)
        pSetHandler(v_grdDtGrid)
    End Sub

    '-------------------------------------------------------------------------
    '   Add handler
    '-------------------------------------------------------------------------
    Private Sub pSetHandler(ByVal v_grdDtGrid As TComGrdDtList)
        With v_grdDtGrid
            Dim intRow As Integer
            For intRow = 0 To .RowCnt - 1
                ' Column 0 of each row is expected to hold the row's CNode, whose DtUpdate drives
                ' pDataUpdate.
                AddHandler CType(.CellVal(intRow, 0), CNode).DtUpdate, AddressOf pDataUpdate
            Next
        End With
    End Sub

    '-------------------------------------------------------------------------
    '   Remove handler
    '-------------------------------------------------------------------------
    Private Sub pRemoveHandler(ByVal v_grdDtGrid As TComGrdDtList)
        With v_grdDtGrid
            Dim intRow As Integer
            Dim recData As CNode
            For intRow = 0 To .RowCnt - 1
                ' Empty cells are skipped, so a grid whose rows have no node in column 0 can still
                ' be cleared.
                recData = .CellVal(intRow, 0)
                If Not IsNothing(recData) Then
                    RemoveHandler recData.DtUpdate, AddressOf pDataUpdate
                End If
            Next
        End With
    End Sub

    '-------------------------------------------------------------------------
    '   Process when record is updated
    '-------------------------------------------------------------------------
    Private Sub pTriggerRecUpdatePrc(ByVal v_oUsedDt As CUsedDt)
        ' DtChanged can arrive after the control has been disposed, and rebuilding the grids at
        ' that point would touch disposed controls.
        If IsDisposed Then
            Exit Sub
        End If
        pResetDt()
    End Sub

    '-------------------------------------------------------------------------
    '   Process when dt is updated
    '-------------------------------------------------------------------------
    Private Sub pDataUpdate(ByVal v_recData As CNode)
        ' The updated node is treated as a dt record. Each grid that contains it refreshes that
        ' record, so a record used for both input and output updates in both grids.
        Dim recDt As CDtBase = v_recData
        If grdIn.RecExists(recDt) Then
            grdIn.SetData(recDt)
        End If
        If grdOut.RecExists(recDt) Then
            grdOut.SetData(recDt)
        End If
    End Sub

    '-------------------------------------------------------------------------
    '   Process when input grid double click
    '-------------------------------------------------------------------------
    Private Sub grdIn_DblClick(ByVal v_grdList As TComGrdRec, ByVal v_recData As CBaseElm) Handles grdIn.DblClick, grdOut.DblClick
        ' One handler serves both grids, and the sender decides the direction: grdIn sets IsInput
        ' to True and grdOut sets it to False.
        Dim oDtMdlWithIo As New CComDtMdlWithIo
        oDtMdlWithIo.Dt = v_recData
        If v_grdList.Equals(grdIn) Then
            oDtMdlWithIo.IsInput = True
        ElseIf v_grdList.Equals(grdOut) Then
            oDtMdlWithIo.IsInput = False
        End If
        RaiseEvent DblClick(Me, oDtMdlWithIo)
    End Sub

    '-------------------------------------------------------------------------
    '   Process when start dragging of matrix dt
    '-------------------------------------------------------------------------
    Private Sub grd_DragStart(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm) Handles grdIn.DragStart, grdOut.DragStart
        ' The drag payload uses the same wrapper as the double-click event, so a drop target
        ' learns both the record and whether it was an input.
        Dim oDtMdlWithIo As New CComDtMdlWithIo
        oDtMdlWithIo.Dt = v_recMdl
        If v_grdList.Equals(grdIn) Then
            oDtMdlWithIo.IsInput = True
        Else
            ' Any sender other than grdIn is treated as output, which covers grdOut, the only
            ' other grid wired to this handler.
            oDtMdlWithIo.IsInput = False
        End If
        ' DragDropEffects.All leaves the choice of effect to the drop target.
        Me.DoDragDrop(oDtMdlWithIo, DragDropEffects.All)
    End Sub

#End Region

End Class
