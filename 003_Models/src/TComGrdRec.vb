' A user control wraps an inner grid (grdList) and maps each row to a model element, which is
' stored in that row's column 0. A nested RecList subclass defines the columns and turns each
' element into its cell values. InitClm must run before SetRecords, SetFixRecords or
' AddExtRecords, because those assign the list to m_oDtList.DtAcs and pass the RecList to the
' grid. Grid events arrive as row and column indexes and are raised again carrying the element,
' and rows with an empty column 0 are skipped. Row moves change the underlying CBaseList first and
' move the grid rows only when that succeeds.
Imports Util
Imports Util.CLogMgr
Imports Models.Mdl


Partial Public Class TComGrdRec
    Inherits TComCtrlDef


    ''' <summary>
    ''' Raised only when column 0 of the clicked row holds an element; the row's element is read
    ''' there, not the selection.
    ''' </summary>
    Public Event DblClick(ByVal v_grdList As TComGrdRec, ByVal v_recData As CBaseElm)
    Public Event RightClick(ByVal v_recData As CBaseElm, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event EnterClick(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm)
    Public Event Selected(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm)

    ''' <summary>
    ''' Carries every selected record at once and is not raised when the selection is empty.
    ''' </summary>
    Public Event DelKeyDn(ByVal v_acsMdl As CBaseList)
    Public Event KeyCtrlC(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm)
    Public Event KeyCtrlV(ByVal v_grdList As TComGrdRec, ByVal v_iRowIdx As Integer, _
        ByVal v_iClmIdx As Integer)

    ''' <summary>
    ''' Raised on a row mouse-down only while CanDragDrop is True and the row has an element.
    ''' </summary>
    Public Event DragStart(ByVal v_grdList As TComGrdRec, ByVal v_recMdl As CBaseElm)

    Private m_oLogger As Util.CLogMgr.Logger = _
        CMainCtrl.GetLogger("MdlMake.Com.Ctl.GrdRec")

    ''' <summary>
    ''' Column and record adapter set by InitClm. SetRecords, SetFixRecords and AddExtRecords each
    ''' overwrite its DtAcs, so it ends up pointing at whichever list was loaded last.
    ''' </summary>
    Protected m_oDtList As RecList = Nothing

    ''' <summary>
    ''' These three lists are remembered so ViewRecords can load them into the grid again.
    ''' </summary>
    Private m_acsRecList As CBaseList
    Private m_acsFixList As CBaseList
    Private m_acsExtList As CBaseList


#Region "Column Information"


    Public Property RowCnt() As Integer
        Get
            Return Me.grdList.RowCnt
        End Get
        Set(ByVal value As Integer)
            Me.grdList.RowCnt = value
        End Set
    End Property


    Public Property ClmCnt() As Integer
        Get
            Return Me.grdList.ClmCnt
        End Get
        Set(ByVal value As Integer)
            Me.grdList.ClmCnt = value
        End Set
    End Property


    Public Property GridEditMode() As TComGrdDef.EGridEditMode
        Get
            Return Me.grdList.GridEditMode
        End Get

        Set(ByVal value As TComGrdDef.EGridEditMode)
            Me.grdList.GridEditMode = value
        End Set
    End Property


    ''' <summary>
    ''' Default property, so Me(row, col) reads the grid directly; column 0 is read back and cast to
    ''' CBaseElm by the lookups in this class.
    ''' </summary>
    Default Public Property CellVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Get
            Return Me.grdList(v_iRow, v_iClm)
        End Get

        Set(ByVal value As Object)
            Me.grdList(v_iRow, v_iClm) = value
        End Set
    End Property


    Public Property CellChecked(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Boolean
        Get
            Return Me.grdList.CellChecked(v_iRow, v_iClm)
        End Get

        Set(ByVal v_bChecked As Boolean)
            Me.grdList.CellChecked(v_iRow, v_iClm) = v_bChecked
        End Set
    End Property


    Private m_bCanDragDrop As Boolean = False

    Public Property CanDragDrop() As Boolean
        Get
            Return Me.m_bCanDragDrop
        End Get
        Set(ByVal value As Boolean)
            Me.m_bCanDragDrop = value
        End Set
    End Property


    ''' <summary>
    ''' The element is located by a linear search. If it is not shown, GetRowIdxByDt yields -1, and
    ''' -1 is passed on unchanged to the row-index overload.
    ''' </summary>
    Public Property IsFixData(ByVal v_recData As CBaseElm) As Boolean
        Get
            Dim iRow As Integer = GetRowIdxByDt(v_recData)
            Return (IsFixData(iRow))
        End Get
        Set(ByVal value As Boolean)
            Dim iRow As Integer = GetRowIdxByDt(v_recData)
            IsFixData(iRow) = value
        End Set
    End Property


    Public Function FixDataCnt() As Integer
        Return (Me.grdList.FixDataCnt())
    End Function


    Public Property IsFixData(ByVal v_iRow As Integer) As Boolean
        Get
            Return Me.grdList.IsFixData(v_iRow)
        End Get
        Set(ByVal value As Boolean)
            Me.grdList.IsFixData(v_iRow) = value
        End Set
    End Property


    Public ReadOnly Property DtListInfo() As RecList
        Get
            Return Me.m_oDtList
        End Get
    End Property


    Public ReadOnly Property SelectedIdx() As Integer
        Get
            Return (Me.grdList.SelectedIdx())
        End Get
    End Property


    Public Property ClmWidth(ByVal v_iClm As Integer) As Integer
        Get
            Return Me.grdList.ClmWidth(v_iClm)
        End Get
        Set(ByVal value As Integer)
            Me.grdList.ClmWidth(v_iClm) = value
        End Set
    End Property


#End Region


#Region "Record Information"


    ''' <summary>
    ''' Must precede any Set or Add of records, since those write into m_oDtList and would fail
    ''' while it is Nothing.
    ''' </summary>
    Public Sub InitClm(ByVal v_oRecList As RecList)
        Me.m_oDtList = v_oRecList
        v_oRecList.InitClm(Me.grdList)
    End Sub


    ''' <summary>
    ''' Moves the current record list into the fixed slot and clears the record slot, so a later
    ''' ViewRecords reloads it as fixed data only.
    ''' </summary>
    Public Sub SetFixToRecords()
        Me.m_acsFixList = Me.m_acsRecList
        Me.m_acsRecList = Nothing

        Me.grdList.SetFixToRecords()
    End Sub


    Public Sub SetRecords(ByVal v_acsRecList As CBaseList)
        Me.m_acsRecList = v_acsRecList
        Me.m_oDtList.DtAcs = v_acsRecList

        Me.grdList.SetList(Me.m_oDtList)
    End Sub


    Public Sub SetFixRecords(ByVal v_acsRecList As CBaseList)
        Me.m_acsFixList = v_acsRecList
        Me.m_oDtList.DtAcs = v_acsRecList

        Me.grdList.SetFixDataList(Me.m_oDtList)
    End Sub


    Public Sub AddExtRecords(ByVal v_acsRecList As CBaseList)
        Me.m_acsExtList = v_acsRecList
        Me.m_oDtList.DtAcs = v_acsRecList

        Me.grdList.AddExtDataList(Me.m_oDtList)
    End Sub


    ''' <summary>
    ''' Reloads in a fixed order: regular, then fixed, then extra. Each step reassigns DtAcs, so
    ''' with regular and fixed lists both set, DtAcs ends on the fixed list. That list is the one
    ''' later used by pMakeAcsFromList and the row moves.
    ''' </summary>
    Public Overridable Sub ViewRecords()
        If (Not IsNothing(Me.m_acsRecList)) Then
            Me.SetRecords(Me.m_acsRecList)
        End If
        If (Not IsNothing(Me.m_acsFixList)) Then
            Me.SetFixRecords(Me.m_acsFixList)
        End If
        If (Not IsNothing(Me.m_acsExtList)) Then
            Me.AddExtRecords(Me.m_acsExtList)
        End If
    End Sub


    ''' <summary>
    ''' Returns False and leaves the grid untouched when the element is not in any row.
    ''' </summary>
    Public Function SetData(ByVal v_mdlData As CBaseElm) As Boolean

        Dim iRow As Integer = GetRowIdxByDt(v_mdlData)
        If (iRow < 0) Then
            Return False
        End If

        Me.SetData(iRow, v_mdlData)

        Return True
    End Function


    ''' <summary>
    ''' Cell values come from RecList.GetRecord, and the given row is then replaced in place.
    ''' </summary>
    Public Sub SetData(ByVal v_iRow As Integer, ByVal v_mdlData As CBaseElm)
        Dim colData As New CList

        Me.pGetRecord(v_mdlData, colData)
        Me.grdList.SetData(v_iRow, colData)
    End Sub


    Public Sub AddData(ByVal v_mdlData As CBaseElm)
        Dim colData As New CList

        Me.pGetRecord(v_mdlData, colData)
        Me.grdList.AddData(colData)
    End Sub


    ''' <summary>
    ''' Compares column 0 of each row using Equals, called on v_mdlData, so the argument must not be
    ''' Nothing; the cost grows with the row count.
    ''' </summary>
    Public Function RecExists(ByVal v_mdlData As CBaseElm) As Boolean

        With Me.grdList

            For iRow As Integer = 0 To .RowCnt - 1
                Dim mdlRec As CBaseElm = CType(Me.grdList(iRow, 0), CBaseElm)

                If (v_mdlData.Equals(mdlRec)) Then
                    Return True
                End If
            Next
        End With

        Return False
    End Function


    ''' <summary>
    ''' Returns the first row whose column 0 equals the element, or -1 when there is none; several
    ''' callers rely on that -1.
    ''' </summary>
    Public Function GetRowIdxByDt(ByVal v_mdlData As CBaseElm) As Integer
        With Me.grdList
            For iRow As Integer = 0 To .RowCnt - 1
                Dim mdlRec As CBaseElm = CType(Me.grdList(iRow, 0), CBaseElm)

                If (v_mdlData.Equals(mdlRec)) Then
                    Return iRow
                End If
            Next
        End With

        Return -1
    End Function


    ''' <summary>
    ''' Forwards the keys with fixed arguments 1 and -1; it is Overridable so a subclass can filter
    ''' differently.
    ''' </summary>
    Public Overridable Sub SetFilter(ByVal v_saKeys As String())
        Me.grdList.SetFilter(v_saKeys, 1, -1)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the grid reports no selection (a negative index).
    ''' </summary>
    Public Function GetSelectedRecord() As CBaseElm
        Dim mdlData As CBaseElm = Nothing
        Dim iIdx As Integer = Me.grdList.SelectedIdx()

        If (iIdx >= 0) Then
            mdlData = CType(Me.grdList(iIdx, 0), CBaseElm)
        End If

        Return mdlData
    End Function


    ''' <summary>
    ''' The result is built by DtAcs.MakeAcsList, so it takes the form of whichever list DtAcs
    ''' currently refers to.
    ''' </summary>
    Public Function GetSelectedRecords() As CBaseList
        Return (Me.pMakeAcsFromList(Me.grdList.SelectedIdxs()))
    End Function


    Public Function GetCheckedRecords(ByVal v_iChkCol As Integer) As CBaseList
        Return (Me.pMakeAcsFromList((Me.grdList.GetCheckedIdxs(v_iChkCol))))
    End Function


    Public Sub GetCheckedRecords(ByVal v_iChkCol As Integer, ByVal v_acsBaseList As CBaseList)
        Call Me.pMakeAcsFromList((Me.grdList.GetCheckedIdxs(v_iChkCol)), v_acsBaseList)
    End Sub


    ''' <summary>
    ''' Goes through the default property, skips rows with an empty column 0, and removes only the
    ''' first match.
    ''' </summary>
    Public Sub RemoveRecord(ByVal v_mdlData As CBaseElm)

        For iRow As Integer = 0 To (Me.RowCnt - 1) Step 1
            Dim mdlData2 As CBaseElm = CType(Me(iRow, 0), CBaseElm)

            If (Not IsNothing(mdlData2) AndAlso mdlData2.Equals(v_mdlData)) Then
                Me.grdList.RemoveRow(iRow)
                Exit For
            End If
        Next
    End Sub


    Public Function ChkStrDup(ByVal v_sStr As String, ByVal v_iClm As Integer) As Boolean
        Return (Me.grdList.ChkStrDup(v_sStr, v_iClm))
    End Function


    Public Function MakeCopyNm(ByVal v_sOrgNm As String, ByVal v_iClm As Integer) As String
        Return (Me.grdList.MakeCopyNm(v_sOrgNm, v_iClm))
    End Function


    Public Sub SetCheckAll(ByVal v_iChkCol As Integer, ByVal v_bChecked As Boolean)
        Call Me.grdList.CheckedColumnAll(v_iChkCol, v_bChecked)
    End Sub


    ''' <summary>
    ''' Delegates to the subclass's GetRecord, which fills v_colData with the cell values for one
    ''' element.
    ''' </summary>
    Protected Sub pGetRecord(ByVal v_recData As CBaseElm, ByVal v_colData As CList)
        Me.m_oDtList.GetRecord(v_recData, v_colData)
    End Sub


    Protected Overridable Sub pDragRecord(ByVal v_recData As CBaseElm)
    End Sub


    ''' <summary>
    ''' Collects the element at each given row, keyed by its Key, then asks DtAcs to wrap them in a
    ''' list of its own kind; DtAcs must already be set.
    ''' </summary>
    Private Function pMakeAcsFromList(ByVal v_lstIdxs As CList) As CBaseList
        Dim colData As New CList
        Dim mdlData As CBaseElm = Nothing

        For iRow As Integer = 0 To (v_lstIdxs.Count - 1)
            Dim idx As Integer = CInt(v_lstIdxs(iRow))
            mdlData = CType(Me.grdList(idx, 0), CBaseElm)
            colData.Add(mdlData, mdlData.Key)
        Next

        Return (Me.m_oDtList.DtAcs.MakeAcsList(colData))
    End Function


    ''' <summary>
    ''' Appends into the caller's list through AddRec instead of building a new one, so the caller
    ''' keeps any records already in it.
    ''' </summary>
    Private Sub pMakeAcsFromList(ByVal v_lstIdxs As CList, ByVal v_acsBaseList As CBaseList)
        For iRow As Integer = 0 To (v_lstIdxs.Count - 1)
            Dim idx As Integer = CInt(v_lstIdxs(iRow))
            v_acsBaseList.AddRec(CType(Me.grdList(idx, 0), CBaseElm))
        Next
    End Sub


    ''' <summary>
    ''' The data list is reordered first (False moves up, as the Dn versions pass True). The grid
    ''' rows move only when that succeeds, so the two orders stay in step.
    ''' </summary>
    Public Function SelectedRowUp() As Boolean

        If (Not Me.m_oDtList.DtAcs.MoveRecs(False, Me.GetSelectedRecords())) Then
            Return False
        End If

        Me.grdList.SelectedRowUp()

        Return True
    End Function


    ''' <summary>
    ''' v_bToTop chooses MoveRecsToEnd, which moves to the top, over a one-step MoveRecs; the grid
    ''' is told the same choice.
    ''' </summary>
    Public Function SelectedRowUp(ByVal v_bToTop As Boolean) As Boolean

        If (v_bToTop) Then
            If (Not Me.m_oDtList.DtAcs.MoveRecsToEnd(False, Me.GetSelectedRecords())) Then
                Return False
            End If
        Else
            If (Not Me.m_oDtList.DtAcs.MoveRecs(False, Me.GetSelectedRecords())) Then
                Return False
            End If
        End If

        Me.grdList.SelectedRowUp(v_bToTop)

        Return True
    End Function


    Public Overloads Function SelectedRowDn() As Boolean
        If (Not Me.m_oDtList.DtAcs.MoveRecs(True, Me.GetSelectedRecords())) Then
            Return False
        End If
        Me.grdList.SelectedRowDn()

        Return True
    End Function


    ''' <summary>
    ''' Mirrors SelectedRowUp with True as the direction and v_bToBottom choosing a move to the end.
    ''' </summary>
    Public Overloads Function SelectedRowDn(ByVal v_bToBottom As Boolean) As Boolean

        If (v_bToBottom) Then
            If (Not Me.m_oDtList.DtAcs.MoveRecsToEnd(True, Me.GetSelectedRecords())) Then
                Return False
            End If
        Else
            If (Not Me.m_oDtList.DtAcs.MoveRecs(True, Me.GetSelectedRecords())) Then
                Return False
            End If
        End If

        Me.grdList.SelectedRowDn(v_bToBottom)

        Return True
    End Function


#End Region


    ''' <summary>
    ''' Keeps the inner grid filling the whole control whenever the control is resized.
    ''' </summary>
    Private Sub TComGrdRec_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles Me.Resize

        Me.grdList.Size = Me.Size
    End Sub


    ''' <summary>
    ''' A row whose column 0 is empty (Nothing) raises no Selected event.
    ''' </summary>
    Private Sub grdList_CellSelected(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer) Handles grdList.CellSelected

        If (IsNothing(Me.grdList(v_iRowIdx, 0))) Then
            Return
        End If

        RaiseEvent Selected(Me, CType(Me.grdList(v_iRowIdx, 0), CBaseElm))
    End Sub


    ''' <summary>
    ''' Uses the whole selection, not only the row where the key was pressed.
    ''' </summary>
    Private Sub grdList_DelKeyDn(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer) Handles grdList.DelKeyDn

        Dim acsMdl As CBaseList = Me.GetSelectedRecords()
        If (acsMdl.Count = 0) Then
            Return
        End If

        RaiseEvent DelKeyDn(acsMdl)
    End Sub


    ''' <summary>
    ''' Uses the selected record rather than the event's row index.
    ''' </summary>
    Private Sub grdList_EnterClick(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer) Handles grdList.EnterClick

        Dim mdlRec As CBaseElm = Me.GetSelectedRecord()
        If (IsNothing(mdlRec)) Then
            Return
        End If

        RaiseEvent EnterClick(Me, mdlRec)
    End Sub


    Private Sub grdList_RightClick(ByVal v_oSender As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles grdList.RightClick

        Dim mdlRec As CBaseElm = CType(Me.grdList(v_iRowIdx, 0), CBaseElm)
        If (IsNothing(mdlRec)) Then
            Return
        End If

        RaiseEvent RightClick(mdlRec, e)
    End Sub


    Private Sub grdList_DblClick(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer) _
                Handles grdList.DblClick

        Dim mdlRec As CBaseElm = CType(Me.grdList(v_iRowIdx, 0), CBaseElm)
        If (IsNothing(mdlRec)) Then
            Return
        End If

        RaiseEvent DblClick(Me, mdlRec)
    End Sub


    ''' <summary>
    ''' The CanDragDrop check comes first, so no row is read when dragging is off.
    ''' </summary>
    Private Sub grdList_RowMouseDown(ByVal v_iRowIdx As Integer) _
                Handles grdList.RowMouseDown

        If (Not Me.CanDragDrop) Then
            Return
        End If

        Dim mdlRec As CBaseElm = CType(Me.grdList(v_iRowIdx, 0), CBaseElm)

        If (IsNothing(mdlRec)) Then
            Return
        End If

        RaiseEvent DragStart(Me, mdlRec)
    End Sub


    Private Sub grdList_KeyCtrlC(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer) Handles grdList.KeyCtrlC

        Dim mdlRec As CBaseElm = CType(Me.grdList(v_iRowIdx, 0), CBaseElm)
        If (IsNothing(mdlRec)) Then
            Return
        End If

        RaiseEvent KeyCtrlC(Me, mdlRec)
    End Sub


    ''' <summary>
    ''' Forwarded as indexes without looking up a record, so it is raised even for rows whose column
    ''' 0 is empty.
    ''' </summary>
    Private Sub grdList_KeyCtrlV(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, _
                ByVal v_iClmIdx As Integer) Handles grdList.KeyCtrlV

        RaiseEvent KeyCtrlV(Me, v_iRowIdx, v_iClmIdx)
    End Sub


#Region "RecList"


    ''' <summary>
    ''' Abstract adapter the grid reads through the DtList interface. Count and GetData both read
    ''' DtAcs, so DtAcs must be set before the grid asks for rows.
    ''' </summary>
    Public MustInherit Class RecList
        Implements TComGrdDef.DtList

        Private m_oDataAcs As CBaseList = Nothing
        ''' <summary>
        ''' Declared WithEvents so the resize handler below follows the grid passed to InitClm.
        ''' </summary>
        Private WithEvents m_grdBaseGrid As TComGrdDef


        Protected Sub New()
        End Sub


        Public MustOverride Sub GetRecord(ByVal v_recData As CBaseElm, _
                    ByVal v_colDataInfo As CList)


        Public Property DtAcs() As CBaseList
            Get
                Return Me.m_oDataAcs
            End Get
            Set(ByVal value As CBaseList)
                Me.m_oDataAcs = value
            End Set
        End Property


        ''' <summary>
        ''' Clears any existing columns by setting ClmCnt to 0, so an override that calls this base
        ''' first starts from no columns.
        ''' </summary>
        Public Overridable Sub InitClm(ByVal v_grdList As TComGrdDef)
            Me.m_grdBaseGrid = v_grdList
            Me.m_grdBaseGrid.ClmCnt = 0
        End Sub


        Public ReadOnly Property Count() As Integer Implements TComGrdDef.DtList.Count
            Get
                Return (Me.m_oDataAcs.Count())
            End Get
        End Property


        ''' <summary>
        ''' Maps a grid index to DtAcs.GetElm, then to cell values through GetRecord.
        ''' </summary>
        Public Overridable Sub GetData(ByVal v_iIdx As Integer, ByVal v_colDataInfo As CList) Implements TComGrdDef.DtList.GetData
            Me.GetRecord(Me.DtAcs.GetElm(v_iIdx), v_colDataInfo)
        End Sub


        ''' <summary>
        ''' Forces column 0 to width 2, then sums columns 0 through ClmCnt-2. When that sum plus 15
        ''' is less than the grid width, the last column takes the rest. Example: widths 2 and 100
        ''' with Width 400 give a last column of 400-102-15 = 283. Otherwise the last column keeps
        ''' its width.
        ''' </summary>
        Protected Overridable Sub pResizeOprt(ByVal v_grdBaseGrid As TComGrdDef)
            With v_grdBaseGrid
                .ClmWidth(0) = 2
                Dim iCurClmWidth As Integer = 0

                For iClm2 As Integer = 0 To (.ClmCnt - 2)
                    iCurClmWidth += .ClmWidth(iClm2)
                Next

                If (iCurClmWidth + 15 < .Width) Then
                    .ClmWidth(.ClmCnt - 1) = .Width() - iCurClmWidth - 15
                End If
            End With
        End Sub


        ''' <summary>
        ''' Runs on every resize of the bound grid, so the last column keeps filling the space that
        ''' is left.
        ''' </summary>
        Private Sub m_grdBaseGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles m_grdBaseGrid.Resize

            Me.pResizeOprt(CType(sender, TComGrdDef))
        End Sub
    End Class


#End Region

End Class
