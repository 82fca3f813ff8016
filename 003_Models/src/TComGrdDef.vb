''' <summary>
''' This is a standard grid using DataGridView
''' </summary>
''' <remarks>It aimed to manage grids uniformly.
''' Using DataGridView is a requirement</remarks>
Partial Public Class TComGrdDef
    Inherits TComCtrlDef
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.GrdDef")
    ''' <summary>
    ''' handling double clicking event of cell
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event DblClick As DblClickEventHandler
    ''' <summary>
    ''' handling mouse click of right button
    ''' </summary>
    ''' <param name="v_oSender">The instance which raised the event</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <param name="e">Mouse Button Infomation</param>
    ''' <remarks></remarks>
    Public Event RightClick As RightClickEventHandler
    Public Event RowMouseDown As RowMouseDownEventHandler
    ''' <summary>
    ''' handling event of starting editing cell
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event CellEditStart As CellEditStartEventHandler
    ''' <summary>
    ''' handling event of ending editing cell
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event CellEdit As CellEditEventHandler
    ''' <summary>
    ''' handling event of mouse entering cell 
    ''' </summary>
    ''' <param name="v_grdList">The instance of this class</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event CellSelected As CellSelectedEventHandler
    ''' <summary>
    ''' handling event of cell value data change
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event CellChanged As CellChangedEventHandler
    ''' <summary>
    ''' handling event of Enterkey towards selected cell
    ''' </summary>
    ''' <param name="v_grdList">The instance of this class</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event EnterClick As EnterClickEventHandler
    ''' <summary>
    ''' handling event of pressing key
    ''' </summary>
    ''' <param name="e">Key information</param>
    ''' <remarks></remarks>
    Public Event KeyDn As KeyDnEventHandler
    ''' <summary>
    ''' handling event of pressing delete key
    ''' </summary>
    ''' <param name="v_grdList">The instance of this class</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event DelKeyDn As DelKeyDnEventHandler
    ''' <summary>
    ''' handling event of pressing ctrl+c
    ''' </summary>
    ''' <param name="v_grdList">The instance of this class</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event KeyCtrlC As KeyCtrlCEventHandler
    ''' <summary>
    ''' handling event of pressing ctrl+v
    ''' </summary>
    ''' <param name="v_grdList">The instance of this class</param>
    ''' <param name="v_iRowIdx">Row index</param>
    ''' <param name="v_iClmIdx">Column index</param>
    ''' <remarks></remarks>
    Public Event KeyCtrlV As KeyCtrlVEventHandler
#Region " member variable "
    ''' <summary>
    ''' the mode of editting grid.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_eGridEditMode As EGridEditMode ' the mode of editting grid
    ''' <summary>
    ''' the last row of selected cell
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iLastRow As Integer = 0        ' the last row of selected cell
    ''' <summary>
    ''' the last column of selected cell
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iLastClm As Integer = 0        ' the last column of selected cell
    ''' <summary>
    ''' the text which is displayed with highlight
    ''' </summary>
    ''' <remarks>OBS</remarks>
    Private m_sHighlightText As String = ""  ' the text which is displayed with highlight
#End Region

#Region "Property"
    ''' <summary>
    ''' The count of rows
    ''' </summary>
    ''' <value>
    ''' new value of the count of rows 
    ''' </value>
    ''' <returns>
    ''' the count of rows  
    ''' </returns>
    ''' <remarks>
    ''' original rows are deleted and created rows newly.
    ''' </remarks>
    Public Property RowCnt() As Integer
        Get
            ' RowCount includes the grid's new row when adding rows is allowed (FULL_EDITABLE).
            ' That is why several members subtract one in that mode.
            Return grdView.RowCount
        End Get
        Set(value As Integer)
            ' Setting the count rebuilds the grid. All rows and their values are dropped, and
            ' value empty TComGrdDefRow rows are added. Zero or a negative value adds no data
            ' rows.
            Me.Clear()
            For iRow As Integer = 0 To value - 1
                AddRow()
            Next
        End Set
    End Property
    ''' <summary>
    ''' the count of columns
    ''' </summary>
    ''' <value>
    ''' new value for the count of columns
    ''' </value>
    ''' <returns>
    ''' the count of columns
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Property ClmCnt() As Integer
        Get
            Return grdView.ColumnCount
        End Get
        Set(value As Integer)
            ' Setting ColumnCount adds plain DataGridViewTextBoxColumn columns or removes columns
            ' from the end. Such columns are not TComGrdDefTextColumn, so IsTextClm is False for
            ' them. Search, replace, highlight and the text-kind checks then skip them.
            grdView.ColumnCount = value
        End Set
    End Property
    ''' <summary>
    ''' The edit mode of grid
    ''' </summary>
    ''' <remarks>
    ''' When setting the value, it is reflected in the property of the grid.
    ''' </remarks>
    Public Property GridEditMode() As EGridEditMode
        Get
            Return m_eGridEditMode
        End Get
        Set(ByVal v_eMode As EGridEditMode)
            '// initialization of each member variable
            m_eGridEditMode = v_eMode

            With grdView
                ' No mode lets the user delete rows. The Delete key is reported through DelKeyDn,
                ' and rows are removed through RemoveRow.
                .AllowUserToDeleteRows = False

                ' Only grid-wide flags change here. ReadOnly already set on single columns, rows
                ' or cells stays as it was. MultiSelect and SelectionMode set here replace any
                ' earlier values.
                Select Case v_eMode
                    Case EGridEditMode.READ_ONLY
                        .ReadOnly = True
                        .AllowUserToAddRows = False
                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        .MultiSelect = True

                    Case EGridEditMode.READ_ONLY_CELL
                        .ReadOnly = True
                        .AllowUserToAddRows = False
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .MultiSelect = True

                    Case EGridEditMode.FULL_EDITABLE
                        .ReadOnly = False
                        ' FULL_EDITABLE is the only mode with the new row at the bottom. AddData,
                        ' SelectedRowDn, SetFixDataList and SetFixToRecords treat the last row as
                        ' that row in this mode.
                        .AllowUserToAddRows = True
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .MultiSelect = False

                    Case EGridEditMode.CELL_EDITABLE
                        .ReadOnly = False
                        .AllowUserToAddRows = False
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .MultiSelect = False

                End Select
            End With
        End Set
    End Property
    ''' <summary>
    ''' Gets font of text of this control
    ''' </summary>
    ''' <returns>Font information</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTextFont() As System.Drawing.Font
        Return Me.Font
    End Function
    ''' <summary>
    ''' Sets font of text for this control
    ''' </summary>
    ''' <param name="value">Font information</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTextFont(ByVal value As System.Drawing.Font)
        Me.Font = value
    End Sub
    ''' <summary>
    ''' Gets the last row number of selected cell.
    ''' </summary>
    ''' <returns>The last row number of selected cell</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastRow() As Integer
        Get
            Return m_iLastRow
        End Get
    End Property
    ''' <summary>
    ''' Gets the last column number of selected cell.
    ''' </summary>
    ''' <returns>The last column number of selected cell</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastClm() As Integer
        Get
            Return m_iLastClm
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets whether the header of the column is selected or not. 
    ''' </summary>
    ''' <value>True if the header of the column is selected, otherweise False.</value>
    ''' <returns>True if the header of the column is selected, otherweise False.</returns>
    Public Property ClmHeaderSelect() As Boolean
        Get
            If grdView.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            With grdView
                If value Then
                    ' DataGridView refuses ColumnHeaderSelect while any column has SortMode
                    ' Automatic. Every existing column must therefore be NotSortable before this
                    ' is set. pMakeClm does that only for columns made while this mode is already
                    ' on.
                    .SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                Else
                    ' Turning this off always returns to CellSelect, even if GridEditMode had
                    ' chosen FullRowSelect.
                    .SelectionMode = DataGridViewSelectionMode.CellSelect
                End If
            End With
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the header of the row is selected or not. 
    ''' </summary>
    ''' <value>True if the header of the row is selected, otherweise False.</value>
    ''' <returns>True if the header of the row is selected, otherweise False.</returns>
    Public Property RowHeaderSelect() As Boolean
        Get
            If grdView.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            ' Row headers are shown together with RowHeaderSelect and hidden again when it is
            ' turned off, so ClmWidth(-1) reads 0 afterwards. Turning it off returns to
            ' CellSelect, whatever GridEditMode had chosen.
            If value = True Then
                ' // Set the selection mode of the  DataGridView.
                grdView.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                ' // Set the RowHeadersVisible property.
                grdView.RowHeadersVisible = True
            Else
                ' // Set the selection mode of the  DataGridView.
                grdView.SelectionMode = DataGridViewSelectionMode.CellSelect
                ' // Set the RowHeadersVisible property.
                grdView.RowHeadersVisible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether a cell is selected or not. 
    ''' </summary>
    ''' <value>True if a cell is selected, otherweise False.</value>
    ''' <returns>True if a cell is selected, otherweise False.</returns>
    Public Property MultiSelect() As Boolean
        Get
            ' This mirrors the grid flag. GridEditMode sets it too, so a later mode change
            ' overwrites a value set here.
            Return grdView.MultiSelect
        End Get
        Set(value As Boolean)
            grdView.MultiSelect = value
        End Set
    End Property
    ''' <summary>
    ''' A value of the cell at the specified row and column
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A value of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Default Public Property CellVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Get
            ' Out-of-range indexes return Nothing instead of raising. RowCnt counts the new row,
            ' so in FULL_EDITABLE its index passes this check.
            If v_iClm < 0 Or v_iRow < 0 Then Return Nothing
            If v_iClm >= Me.ClmCnt Or v_iRow >= Me.RowCnt Then
                Return Nothing
            End If

            With Me.grdView.Item(v_iClm, v_iRow)
                Dim oClm As DataGridViewColumn = .OwningColumn
                ' The match is on the exact type, so a class derived from TComGrdDefComboColumn is
                ' read as a plain cell. Combo cells hold the displayed title, and GetVal turns it
                ' back into the value.
                If oClm.GetType.Equals(GetType(TComGrdDefComboColumn)) Then
                    Dim oCmbClm As TComGrdDefComboColumn = oClm
                    Return oCmbClm.GetVal(CType(.Value, String))
                Else
                    Return .Value
                End If
            End With
        End Get
        Set(value As Object)
            ' Only negative indexes are ignored. Indexes past the last row or column go straight
            ' to the grid. Combo values are stored as their title through GetTitle, the reverse of
            ' the getter.
            If v_iClm < 0 Or v_iRow < 0 Then Exit Property
            Dim oClm As DataGridViewColumn = Me.grdView.Item(v_iClm, v_iRow).OwningColumn
            If oClm.GetType.Equals(GetType(TComGrdDefComboColumn)) Then
                Dim oCmbClm As TComGrdDefComboColumn = oClm
                Me.grdView.Item(v_iClm, v_iRow).Value = oCmbClm.GetTitle(value)
            Else
                Me.grdView.Item(v_iClm, v_iRow).Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value of the cell at the specified row and column
    ''' </summary>
    ''' <param name="v_oCell">Index of row and column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A value of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Default Public Property CellVal(ByVal v_oCell As Util.CCellPos) As Object
        Get
            With v_oCell
                Return Me.CellVal(.Row, .Clm)
            End With
        End Get
        Set(value As Object)
            With v_oCell
                Me.CellVal(.Row, .Clm) = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' A string value of the cell at the specified row and column
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A string value of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Public Property CellStr(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
        Get
            ' A Nothing cell reads as "", never Nothing. Setting passes the string through
            ' CellVal, so a combo column stores the matching title.
            If IsNothing(Me.CellVal(v_iRow, v_iClm)) Then Return ""
            Return Me.CellVal(v_iRow, v_iClm).ToString
        End Get
        Set(v_sStr As String)
            Me.CellVal(v_iRow, v_iClm) = v_sStr
        End Set
    End Property
    ''' <summary>
    ''' A string value of the cell at the specified row and column
    ''' </summary>
    ''' <param name="v_oCell">Index of row and column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A string value of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Public Property CellStr(ByVal v_oCell As Util.CCellPos) As String
        Get
            With v_oCell
                Return Me.CellStr(.Row, .Clm)
            End With
        End Get
        Set(value As String)
            With v_oCell
                Me.CellStr(.Row, .Clm) = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' A header string value of the cell at the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New value of the cell at the specified column</value>
    ''' <returns>A header string value of the cell at the specified column</returns>
    ''' <remarks></remarks>
    Public Property ClmHeaderVal(ByVal v_iClm As Integer) As String
        Get
            Return Me.grdView.Columns(v_iClm).HeaderText
        End Get
        Set(value As String)
            Me.grdView.Columns(v_iClm).HeaderText = value
        End Set
    End Property
    ''' <summary>
    ''' A Tag infomation of the cell at the specified row and clumn
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A Tag infomation of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Public Property CellTag(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Get
            ' Negative indexes read Nothing and are ignored on write. Indexes past the end go
            ' straight to the grid.
            If v_iClm < 0 Or v_iRow < 0 Then Return Nothing
            Return Me.grdView(v_iClm, v_iRow).Tag
        End Get
        Set(value As Object)
            If v_iClm < 0 Or v_iRow < 0 Then Exit Property
            Me.grdView(v_iClm, v_iRow).Tag = value
        End Set
    End Property
    ''' <summary>
    ''' A Tag infomation of the cell at the specified row and clumn
    ''' </summary>
    ''' <param name="v_oCell">Index of row and column</param>
    ''' <value>New value of the cell at the specified row and column</value>
    ''' <returns>A Tag infomation of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Public Property CellTag(ByVal v_oCell As Util.CCellPos) As Object
        Get
            With v_oCell
                Return Me.CellTag(.Row, .Clm)
            End With
        End Get
        Set(value As Object)
            With v_oCell
                Me.CellTag(.Row, .Clm) = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' Background collor of the cell at the specified row and clumn
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New background cloor of the cell at the specified row and column</value>
    ''' <returns>Background cloor of the cell at the specified row and column</returns>
    ''' <remarks></remarks>
    Public Property CellBackColor(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Drawing.Color
        Get
            Return Me.grdView(v_iClm, v_iRow).Style.BackColor
        End Get
        Set(value As Drawing.Color)
            ' Review recolors cells whenever the highlight text changes. Text columns are reset
            ' while a target is set, and every cell is reset when it is cleared, so a color set
            ' here does not survive that.
            Me.grdView(v_iClm, v_iRow).Style.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' A Tag infomation of the cell in the header of the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New value of the cell in the header of the specified column</value>
    ''' <returns>A Tag infomation of the cell in the header of the specified column</returns>
    ''' <remarks></remarks>
    Public Property ClmHeaderTag(ByVal v_iClm As Integer) As Object
        Get
            Return Me.grdView.Columns(v_iClm).Tag
        End Get
        Set(value As Object)
            Me.grdView.Columns(v_iClm).Tag = value
        End Set
    End Property
    ''' <summary>
    ''' A status of editting of the cell at the specified row and clumn
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New status of editting of the cell at the specified row and column</value>
    ''' <returns>True if the editting is not enable, False otherwise</returns>
    ''' <remarks></remarks>
    Public Property CellReadOnly(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Boolean
        Get
            Return Me.grdView.Item(v_iClm, v_iRow).ReadOnly
        End Get
        Set(v_bReadOnly As Boolean)
            Me.grdView.Item(v_iClm, v_iRow).ReadOnly = v_bReadOnly
        End Set
    End Property
    ''' <summary>
    ''' A status of editting of the cell the specified row 
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <value>New status of editting of the cell at the specified row</value>
    ''' <returns>True if the editting is not enable, False otherwise</returns>
    ''' <remarks></remarks>
    Public Property RowReadOnly(ByVal v_iRow As Integer) As Boolean
        Get
            Return Me.grdView.Rows(v_iRow).ReadOnly
        End Get
        Set(v_bReadOnly As Boolean)
            Me.grdView.Rows(v_iRow).ReadOnly = v_bReadOnly
        End Set
    End Property
    ''' <summary>
    ''' true if this row is visible, false otherwise
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <value>True if this row is visible, false otherwise</value>
    ''' <returns>True if this row is visible, false otherwise</returns>
    ''' <remarks>name changed. (RowDispMode -> RowVisible)</remarks>
    Public Property RowVisible(ByVal v_iRow As Integer) As Boolean
        Get
            Return grdView.Rows(v_iRow).Visible
        End Get
        Set(value As Boolean)
            grdView.Rows(v_iRow).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' A status of editting of the cell in the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New status of editting of the cell at the specified column</value>
    ''' <returns>True if the editting is not enable, False otherwise</returns>
    ''' <remarks></remarks>
    Public Property ClmReadOnly(ByVal v_iClm As Integer) As Boolean
        Get
            Return Me.grdView.Columns(v_iClm).ReadOnly
        End Get
        Set(value As Boolean)
            Me.grdView.Columns(v_iClm).ReadOnly = value
        End Set
    End Property
    ''' <summary>
    ''' true if this column is visible, false otherwise
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>True if this column is visible, false otherwise</value>
    ''' <returns>True if this column is visible, false otherwise</returns>
    ''' <remarks></remarks>
    Public Property ClmVisible(ByVal v_iClm As Integer) As Boolean
        Get
            Return grdView.Columns(v_iClm).Visible
        End Get
        Set(value As Boolean)
            grdView.Columns(v_iClm).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Sets a value indicating whether column headers are visible.
    ''' </summary>
    ''' <value>True if column headers are visible; otherwise, False. The default is True</value>
    ''' <returns>True if column headers are visible; otherwise, False.</returns>
    ''' <remarks></remarks>
    Public Property ClmHeaderVisible() As Boolean
        Get
            Return Me.grdView.ColumnHeadersVisible
        End Get
        Set(value As Boolean)
            Me.grdView.ColumnHeadersVisible = value
        End Set
    End Property
    ''' <summary>
    ''' width of the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New width value of the specified column</value>
    ''' <returns>Width value of the specified column</returns>
    ''' <remarks></remarks>
    Public Property ClmWidth(ByVal v_iClm As Integer) As Integer
        Get
            ' A negative column index means the row header: its width while shown, otherwise 0.
            ' Setting a negative index changes the row header width even while it is hidden.
            If v_iClm < 0 Then
                If Me.grdView.RowHeadersVisible = True Then Return Me.grdView.RowHeadersWidth
                Return 0
            End If
            Return Me.grdView.Columns(v_iClm).Width
        End Get
        Set(value As Integer)
            If v_iClm < 0 Then
                Me.grdView.RowHeadersWidth = value
            Else
                Me.grdView.Columns(v_iClm).Width = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets height of the specified row.
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <value>New height value of the specified row</value>
    ''' <returns>Height value of the specified row</returns>
    ''' <remarks></remarks>
    Public Property RowHeight(ByVal v_iRow As Integer) As Integer
        Get
            ' A negative row index means the column header: its height while shown, otherwise 0.
            ' Setting a negative index changes the header height even while it is hidden.
            If v_iRow < 0 Then
                If Me.grdView.ColumnHeadersVisible = True Then Return Me.grdView.ColumnHeadersHeight
                Return 0
            End If
            Return Me.grdView.Rows(v_iRow).Height
        End Get
        Set(value As Integer)
            If v_iRow < 0 Then
                Me.grdView.ColumnHeadersHeight = value
            Else
                Me.grdView.Rows(v_iRow).Height = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A position(pixel) of the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <returns>Position value of the specified column</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClmPos(ByVal v_iClm As Integer) As Integer
        Get
            Dim iPos As Integer = 0
            Dim oClmDefs As DataGridViewColumnCollection = Me.grdView.Columns

            ' Widths are summed in collection order, not display order. Hidden columns are
            ' included and the row header is not. Example: widths 50, 80 and 60 give ClmPos(2) =
            ' 130. An index at or beyond the count gives the total width.
            For iIdx As Integer = 0 To oClmDefs.Count - 1
                If iIdx = v_iClm Then Exit For
                Dim oClmDef As DataGridViewColumn = oClmDefs.Item(iIdx)
                iPos += oClmDef.Width
            Next
            Return iPos
        End Get
    End Property
    ''' <summary>
    ''' A check status of the checkbox-cell at the specified row and clumn
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <value>New check-status of the checkbox-cell at the specified row and column</value>
    ''' <returns>True if checked, False otherwise</returns>
    ''' <remarks></remarks>
    Public Property CellChecked(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Boolean
        Get
            ' Nothing converts to False, so an unset check cell reads as unchecked.
            Return CType(Me.grdView.Item(v_iClm, v_iRow).Value, Boolean)
        End Get
        Set(v_bChecked As Boolean)
            Me.grdView.Item(v_iClm, v_iRow).Value = v_bChecked
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the fixed data row of the specific row index
    ''' </summary>
    ''' <param name="v_iRow">index of specific row</param>
    ''' <value>false if this row is cell-editable, true otherwise </value>
    ''' <returns>false if this row is cell-editable, true otherwise </returns>
    ''' <remarks></remarks>
    Public Property IsFixData(ByVal v_iRow As Integer) As Boolean
        Get
            ' Only in FULL_EDITABLE can a row be something other than TComGrdDefRow. Rows the user
            ' types into the new row are built from RowTemplate, and such rows read as not fixed.
            ' In other modes rows come from AddRow and InsertRow and are cast directly.
            If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then
                With Me.grdView.Rows(v_iRow)
                    If .GetType.Equals(GetType(TComGrdDefRow)) = True Then
                        Return CType(Me.grdView.Rows(v_iRow), TComGrdDefRow).IsFixData
                    End If
                End With
                Return False
            End If
            Return CType(Me.grdView.Rows(v_iRow), TComGrdDefRow).IsFixData
        End Get
        Set(value As Boolean)
            ' Marking a row fixed also makes it read-only. Clearing the flag clears the row's
            ' ReadOnly, but column or grid read-only settings still apply.
            With CType(Me.grdView.Rows(v_iRow), TComGrdDefRow)
                .IsFixData = value
                .ReadOnly = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' the count of fixed-data-rows which IsFixData is true
    ''' </summary>
    ''' <returns>the count of fixed-data-rows </returns>
    ''' <remarks></remarks>
    Public Function FixDataCnt() As Integer
        Dim iFixCnt As Integer = 0
        For iRow As Integer = 0 To RowCnt - 1
            ' IsFixData reads the new row and rows the user added as not fixed.
            If Me.IsFixData(iRow) Then iFixCnt += 1
        Next
        Return iFixCnt
    End Function
    ''' <summary>
    ''' Adds a column(not displayed) to DataGridView
    ''' </summary>
    ''' <param name="v_sKey">Key information of the column</param>
    ''' <remarks>the added column is not editable.</remarks>
    Public Sub AddInvisibleClm(ByVal v_sKey As String)
        ' This adds a hidden, read-only, zero-width text column with an empty title. It can carry
        ' one key value per row, which CellVal reads like any other column.
        AddClm(v_sKey, "", ECellEditMode.TEXT, 0, True, False)
    End Sub
    ''' <summary>
    ''' Adds a column with dependent editable mode including width
    ''' </summary>
    ''' <param name="v_sKey">Key information of the column</param>
    ''' <param name="v_sTitle">Title of the column</param>
    ''' <param name="v_eEditMode">Edit mode of the column</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <remarks></remarks>
    Public Sub AddClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                      , ByVal v_eEditMode As ECellEditMode, ByVal v_iWidth As Integer)
        ' The column's ReadOnly is taken from the grid's ReadOnly at the moment of the call, which
        ' GridEditMode sets. Set the mode before adding columns with this overload.
        Me.AddClm(v_sKey, v_sTitle, v_eEditMode, v_iWidth, Me.grdView.ReadOnly, True)
    End Sub
    ''' <summary>
    ''' Adds a column with dependent editable mode for text data
    ''' </summary>
    ''' <param name="v_sKey">Key information of the column</param>
    ''' <param name="v_sTitle">Title of the column</param>
    ''' <param name="v_eEditMode">Edit mode of the column</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting status of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Public Sub AddClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                      , ByVal v_eEditMode As ECellEditMode, ByVal v_iWidth As Integer _
                      , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, v_eEditMode, Nothing, v_iWidth, v_bReadOnly, v_bVisible)
        Me.AddClm(oClm)
    End Sub
    ''' <summary>
    ''' Adds a column
    ''' </summary>
    ''' <param name="v_oClm">The informatin of the added column</param>
    ''' <remarks></remarks>
    Public Sub AddClm(ByVal v_oClm As DataGridViewColumn)
        ' Every column added or inserted through this class gets centered header text.
        With v_oClm.HeaderCell.Style
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        Me.grdView.Columns.Add(v_oClm)
    End Sub
    ''' <summary>
    ''' Inserts a column to DataGridView
    ''' </summary>
    ''' <param name="v_oClm">Column info.</param>
    ''' <param name="v_iClm">Index of insert position</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertClm(ByVal v_oClm As DataGridViewColumn, ByVal v_iClm As Integer)
        With v_oClm.HeaderCell.Style
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        ' The new column takes index v_iClm, and the column that was there moves one place right.
        ' The header text is centered, as in AddClm.
        Me.grdView.Columns.Insert(v_iClm, v_oClm)
    End Sub
    ''' <summary>
    ''' Adds a pure text column to DataGridView
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <remarks></remarks>
    Public Sub AddTextClm(ByVal v_sKey As String, ByVal v_sTitle As String)
        Me.AddTextClm(v_sKey, v_sTitle, -1, False)
    End Sub
    ''' <summary>
    ''' Adds a text column with a width and a read-only flag
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_iWidth">The width of the column</param>
    ''' <param name="v_bReadOnly">The flag of read only for the column</param>
    ''' <remarks></remarks>
    Public Sub AddTextClm(ByVal v_sKey As String, ByVal v_sTitle As String, ByVal v_iWidth As Integer, ByVal v_bReadOnly As Boolean)
        Me.AddClm(v_sKey, v_sTitle, ECellEditMode.TEXT, v_iWidth, v_bReadOnly, True)
    End Sub
    ''' <summary>
    ''' Adds check box column to DatagridView with key, title and width
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_iWidth">The width of the column</param>
    ''' <remarks></remarks>
    Public Sub AddChkClm(ByVal v_sKey As String, ByVal v_sTitle As String, ByVal v_iWidth As Integer)
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, ECellEditMode.CHK, Nothing, v_iWidth, False, True)
        Me.AddClm(oClm)
    End Sub
    ''' <summary>
    ''' Adds a column(combo box) with items(selections), with key, title and width
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_saSelection">Items of combo box</param>
    ''' <param name="v_iWidth">The width of the column</param>
    ''' <param name="v_bReadOnly">The flag of read only for the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub AddSlctClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                                    , ByVal v_saSelection() As String, ByVal v_iWidth As Integer _
                                    , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oSlct As New Util.CValSelection
        For Each sVal As String In v_saSelection
            ' Each string is both value and title, so CellVal returns the displayed text for such
            ' a column.
            oSlct.AddItem(sVal, sVal)
        Next
        Me.AddSlctClm(v_sKey, v_sTitle, oSlct, v_iWidth, v_bReadOnly, v_bVisible)
    End Sub
    ''' <summary>
    ''' Adds a combo box column to DataGridView
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_lstSelection">Selection informations</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting status of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub AddSlctClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                                    , ByVal v_lstSelection As Util.CValSelection, ByVal v_iWidth As Integer _
                                    , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, ECellEditMode.SLCT, v_lstSelection, v_iWidth, v_bReadOnly, v_bVisible)
        Me.AddClm(oClm)
    End Sub
    ''' <summary>
    ''' Adds a combobox column to DataGridView
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_lstSelection">Selection informations</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub AddSlctClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                                    , ByVal v_lstSelection As Util.CValSelection, ByVal v_iWidth As Integer)
        Me.AddSlctClm(v_sKey, v_sTitle, v_lstSelection, v_iWidth, False, True)
    End Sub
    ''' <summary>
    ''' Inserts a text column to DataGridView
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertTextClm(ByVal v_iClm As Integer, ByVal v_sKey As String, ByVal v_sTitle As String, ByVal v_iWidth As Integer)
        ' As with AddClm, the column copies the grid's current ReadOnly, so GridEditMode should be
        ' set first.
        Me.InsertTextClm(v_iClm, v_sKey, v_sTitle, v_iWidth, Me.grdView.ReadOnly)
    End Sub
    ''' <summary>
    ''' Inserts a text column to DataGridView
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting mode of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertTextClm(ByVal v_iClm As Integer, ByVal v_sKey As String, ByVal v_sTitle As String _
                                       , ByVal v_iWidth As Integer, ByVal v_bReadOnly As Boolean)
        Me.InsertClm(v_iClm, v_sKey, v_sTitle, ECellEditMode.TEXT, v_iWidth, v_bReadOnly, True)
    End Sub
    ''' <summary>
    ''' Inserts a column(insert param'v_iClm'th)
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_eEditMode">Edit mode</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertClm(ByVal v_iClm As Integer, ByVal v_sKey As String, ByVal v_sTitle As String _
                                   , ByVal v_eEditMode As ECellEditMode, ByVal v_iWidth As Integer)
        ' The column copies the grid's current ReadOnly, so GridEditMode should be set first.
        Me.InsertClm(v_iClm, v_sKey, v_sTitle, v_eEditMode, v_iWidth, Me.grdView.ReadOnly, True)
    End Sub
    ''' <summary>
    ''' Inserts a column(insert param'v_iClm'th)
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_eEditMode">Edit mode</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting mode of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertClm(ByVal v_iClm As Integer, ByVal v_sKey As String, ByVal v_sTitle As String _
                                   , ByVal v_eEditMode As ECellEditMode, ByVal v_iWidth As Integer _
                                   , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, v_eEditMode, Nothing, v_iWidth, v_bReadOnly, v_bVisible)
        Me.InsertClm(oClm, v_iClm)
    End Sub
    ''' <summary>
    ''' Inserts a combo box column(insert param'v_iClm'th)
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_saSelection">Items of combo box </param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting mode of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertSlctClm(ByVal v_iClm As Integer _
                                       , ByVal v_sKey As String, ByVal v_sTitle As String _
                                       , ByVal v_saSelection() As String, ByVal v_iWidth As Integer _
                                       , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oSlct As New Util.CValSelection
        For Each sVal As String In v_saSelection
            ' Each string is both value and title, as in AddSlctClm.
            oSlct.AddItem(sVal, sVal)
        Next
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, ECellEditMode.SLCT _
                                                     , oSlct, v_iWidth, v_bReadOnly, v_bVisible)
        Me.InsertClm(oClm, v_iClm)
    End Sub
    ''' <summary>
    ''' Inserts a combo box column(insert param'v_iClm'th)
    ''' </summary>
    ''' <param name="v_iClm">Index of column to be inserted after</param>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_lstSelection">Selection informations</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting mode of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Public Overloads Sub InsertSlctClm(ByVal v_iClm As Integer _
                                       , ByVal v_sKey As String, ByVal v_sTitle As String _
                                       , ByVal v_lstSelection As Util.CValSelection, ByVal v_iWidth As Integer _
                                       , ByVal v_bReadOnly As Boolean, ByVal v_bVisible As Boolean)
        Dim oClm As DataGridViewColumn = Me.pMakeClm(v_sKey, v_sTitle, ECellEditMode.SLCT, v_lstSelection _
                                                     , v_iWidth, v_bReadOnly, v_bVisible)
        Me.InsertClm(oClm, v_iClm)
    End Sub
    ''' <summary>
    ''' Sets the restricting input text to all text columns dependent on the specified TextKind 
    ''' </summary>
    ''' <param name="v_eTxtKind">a kind of text</param>
    ''' <remarks></remarks>
    Public Sub SetClmTextKind(ByVal v_eTxtKind As TComTxtSngl.ETextKind)
        ' This applies only to the last column, whatever the summary says, so call it right after
        ' adding the text column it is meant for. CType raises InvalidCastException if that column
        ' is not a TComGrdDefTextColumn.
        Dim iClm As Integer = grdView.Columns.Count - 1
        Me.SetClmTextKind(iClm, v_eTxtKind)
    End Sub
    ''' <summary>
    ''' Sets the restricting input text to the specified text column dependent on the specified TextKind 
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <param name="v_eTxtKind">a kind of text</param>
    ''' <remarks></remarks>
    Public Sub SetClmTextKind(ByVal v_iClm As Integer, ByVal v_eTxtKind As TComTxtSngl.ETextKind)
        With grdView
            ' The cast needs a TComGrdDefTextColumn at v_iClm. Any other column type, including
            ' columns made by setting ClmCnt, raises InvalidCastException.
            CType(.Columns(v_iClm), TComGrdDefTextColumn).TextKind = v_eTxtKind
        End With
    End Sub
    ''' <summary>
    ''' Sets the header color of the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <param name="v_oColor">The header color of the specified column</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetClmHeaderColor(ByVal v_iClm As Integer, ByVal v_oColor As Drawing.Color)
        With Me.grdView.Columns(v_iClm).HeaderCell.Style
            ' The color is drawn only because New turns off EnableHeadersVisualStyles.
            .BackColor = v_oColor
        End With
    End Sub
    ''' <summary>
    ''' True if the specified column is text column, false otherwise
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <remarks></remarks>
    Public Function IsTextClm(ByVal v_iClm As Integer) As Boolean
        With grdView.Columns(v_iClm)
            If .GetType.Equals(GetType(TComGrdDefTextColumn)) = True Then Return True
        End With
        Return False
    End Function
    ''' <summary>
    ''' Sets the restricting input datatype to all text columns 
    ''' </summary>
    ''' <param name="v_oType"> datatype</param>
    ''' <remarks></remarks>
    Public Sub SetClmDataType(ByVal v_oType As System.Type)
        ' As with SetClmTextKind, only the last column is changed, and it must be a
        ' TComGrdDefTextColumn.
        Dim iClm As Integer = grdView.Columns.Count - 1
        Me.SetClmDataType(iClm, v_oType)
    End Sub
    ''' <summary>
    ''' Sets the restricting input datatype to the specified column 
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <param name="v_oType"> datatype</param>
    ''' <remarks></remarks>
    Public Sub SetClmDataType(ByVal v_iClm As Integer, ByVal v_oType As System.Type)
        With grdView
            ' The same cast rule applies: v_iClm must hold a TComGrdDefTextColumn. SetData reads
            ' this ValueType to decide on alignment and Integer parsing.
            CType(.Columns(v_iClm), TComGrdDefTextColumn).ValueType = v_oType
        End With
    End Sub
    ''' <summary>
    ''' Sorts the specified column for selectable columns by ascending/descending order
    ''' </summary>
    ''' <param name="v_iClm">Type of the column to be processed</param>
    ''' <param name="v_bAcs">If True then sorted by ascending order otherwise descending order</param>
    ''' <remarks></remarks>
    Public Sub SortByClm(ByVal v_iClm As Integer, ByVal v_bAcs As Boolean)
        Dim eDirect As System.ComponentModel.ListSortDirection
        If v_bAcs = True Then
            eDirect = System.ComponentModel.ListSortDirection.Ascending
        Else
            eDirect = System.ComponentModel.ListSortDirection.Descending
        End If

        grdView.Sort(Me.pGetClm(v_iClm), eDirect)
    End Sub
    ''' <summary>
    ''' the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <remarks></remarks>
    Private Function pGetClm(ByVal v_iClm As Integer) As DataGridViewColumn
        Return Me.grdView.Columns(v_iClm)
    End Function
    ''' <summary>
    ''' Makes a new column 
    ''' </summary>
    ''' <param name="v_sKey">Key info.</param>
    ''' <param name="v_sTitle">Title info.</param>
    ''' <param name="v_eEditMode">Edit mode</param>
    ''' <param name="v_lstSelection">Selection informations</param>
    ''' <param name="v_iWidth">Width of the column</param>
    ''' <param name="v_bReadOnly">The editting mode of the column</param>
    ''' <param name="v_bVisible">Visible status of the column</param>
    ''' <remarks></remarks>
    Private Function pMakeClm(ByVal v_sKey As String, ByVal v_sTitle As String _
                      , ByVal v_eEditMode As ECellEditMode, ByVal v_lstSelection As Util.CValSelection _
                      , ByVal v_iWidth As Integer, ByVal v_bReadOnly As Boolean _
                      , ByVal v_bVisible As Boolean) As DataGridViewColumn
        Dim oClm As DataGridViewColumn = Nothing
        Select Case v_eEditMode
            Case ECellEditMode.TEXT
                oClm = New TComGrdDefTextColumn
            Case ECellEditMode.CHK
                oClm = New TComGrdDefCheckColumn
                oClm.CellTemplate = New DataGridViewCheckBoxCell
            Case ECellEditMode.SLCT
                Dim oCmbClm As New TComGrdDefComboColumn
                ' The selection list is handed to the column. CellVal then maps between its values
                ' and the titles stored in the cells.
                oCmbClm.SetItem(v_lstSelection)
                oClm = oCmbClm
        End Select


        With oClm
            .HeaderText = v_sTitle
            ' The key becomes the column Name.
            .Name = v_sKey
            If v_iWidth >= 0 Then
                ' Below MinimumWidth (a hidden key column's 0) the width is the minimum, as .NET
                ' sets it; Mono's setter throws instead.
                .Width = Math.Max(v_iWidth, .MinimumWidth)
            Else
                ' A negative width means nearly the full control width. Example: ClientSize.Width
                ' 300 gives 280. The Resize handler uses the same 20-pixel margin for a single
                ' column.
                .Width = Me.ClientSize.Width - 20
            End If
            .ReadOnly = v_bReadOnly
            .Visible = v_bVisible
        End With

        ' In ColumnHeaderSelect mode a header click selects the column instead of sorting, and the
        ' grid rejects automatically sortable columns. A column follows the mode that was current
        ' when it was made, not later changes.
        If Me.ClmHeaderSelect = True Then
            oClm.SortMode = DataGridViewColumnSortMode.NotSortable
        End If

        Return oClm
    End Function
    ''' <summary>
    ''' Adds a row to DataGridView
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddRow()
        Me.grdView.Rows.Add(New TComGrdDefRow)
    End Sub
    ''' <summary>
    ''' Removes the specific row which index is v_iRow in DataGridView
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <remarks></remarks>
    Public Sub RemoveRow(ByVal v_iRow As Integer)
        ' The grid's new row cannot be removed, so it is skipped instead of being passed to
        ' RemoveAt.
        If Me.grdView.Rows(v_iRow).IsNewRow = True Then Exit Sub
        grdView.Rows.RemoveAt(v_iRow)
    End Sub
    ''' <summary>
    ''' Removes selected rows 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveSelectedRow()
        Dim olstIdxWk As Util.CList = Me.SelectedIdxs
        ' Removing from the highest index down keeps the lower indexes still in the list pointing
        ' at the same rows.
        For iIdx As Integer = olstIdxWk.Count - 1 To 0 Step -1
            ' In cell mode a row is listed once per selected cell, so repeated indexes are skipped.
            If iIdx < olstIdxWk.Count - 1 AndAlso olstIdxWk.Item(iIdx) = olstIdxWk.Item(iIdx + 1) Then Continue For
            Me.RemoveRow(olstIdxWk.Item(iIdx))
        Next
    End Sub
    ''' <summary>
    ''' Removes the specific column which index is v_iClm in DataGridView
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <remarks></remarks>
    Public Sub RemoveClm(ByVal v_iClm As Integer)
        Me.grdView.Columns.Remove(Me.grdView.Columns(v_iClm))
    End Sub
    ''' <summary>
    ''' Moves the specifed row from place to place 
    ''' </summary>
    ''' <param name="v_iRowFr">The specified row No. to move</param>
    ''' <param name="v_iRowTo">The row No. to move to</param>
    ''' <remarks></remarks>
    Public Sub MoveRow(ByVal v_iRowFr As Integer, ByVal v_iRowTo As Integer)
        Dim grdRow As DataGridViewRow

        ' // nothing to do if the row is the grid's NewRow.
        If Me.grdView.Rows(v_iRowFr).IsNewRow = True Then Exit Sub

        grdRow = Me.grdView.Rows(v_iRowFr)
        Me.grdView.Rows.RemoveAt(v_iRowFr)
        ' RemoveAt has already shifted every later row up by one. A target below the source is
        ' therefore pulled back one place, and the row lands just above the row that was at
        ' v_iRowTo. Example: rows A B C D E. MoveRow(1, 3) removes B and inserts it at 2, giving A
        ' C B D E.
        If v_iRowFr < v_iRowTo Then v_iRowTo -= 1
        Me.grdView.Rows.Insert(v_iRowTo, grdRow)
    End Sub
    ''' <summary>
    ''' returns the copied row
    ''' </summary>
    ''' <param name="v_iRow">The specified row No. to copy</param>
    ''' <remarks>to make the copied row</remarks>
    Protected Function pCopyRow(ByVal v_iRow As Integer) As DataGridViewRow
        Dim oRowSrc As DataGridViewRow = Me.grdView.Rows(v_iRow)
        ' Clone supplies the row's structure. The loop then sets each cell value by column index,
        ' so the copy covers exactly ClmCnt cells.
        Dim oRowWk As DataGridViewRow = oRowSrc.Clone
        For iIdx As Integer = 0 To Me.ClmCnt - 1
            oRowWk.Cells(iIdx).Value = oRowSrc.Cells(iIdx).Value
        Next
        Return oRowWk
    End Function
    ''' <summary>
    ''' Moves the selected row to up and return true if the process has been finished normally
    ''' </summary>
    ''' <returns>true if process is finished normally</returns>
    ''' <remarks></remarks>
    Public Function SelectedRowUp() As Boolean
        Return Me.SelectedRowUp(False)
    End Function
    ''' <summary>
    ''' Moves the selected row to up
    ''' </summary>
    ''' <param name="v_bToTop">If true then moves the selected row to the top row</param>
    ''' <returns>True if process is finished normally, False otherwise</returns>
    ''' <remarks></remarks>
    Public Function SelectedRowUp(ByVal v_bToTop As Boolean) As Boolean
        Dim lstIdx As Util.CList = SelectedIdxs()
        ' An empty selection, or one that already includes row 0, returns False and leaves the
        ' grid unchanged.
        If lstIdx.Count = 0 Then Return False
        With lstIdx
            ' // nothing to do if the current position is the top.
            If .Item(0) - 1 < 0 Then Return False
            ' // record back the column of the selected cell in cell selection mode to reselect it after moving up
            Dim iClmIdx As Integer = -1
            With grdView
                If .SelectionMode = DataGridViewSelectionMode.CellSelect AndAlso .SelectedCells.Count > 0 Then
                    iClmIdx = .SelectedCells(0).ColumnIndex
                End If
            End With
            ' The selected indexes are ascending, so each row moves after the rows above it.
            ' Moving row iRow up to iRow - 1 never disturbs a selected row still waiting below.
            For iIdx As Integer = 0 To .Count - 1
                ' // get index of the row
                Dim iRow As Integer = .Item(iIdx)
                ' // nothing to do at the row that is the grid's NewRow.
                If Me.grdView.Rows(iRow).IsNewRow = True Then Continue For
                ' The row is rebuilt through pCopyRow and the original removed, rather than the
                ' same row object being moved. The copy gets its cell values from the loop in
                ' pCopyRow.
                Dim oCopyRow As DataGridViewRow = Me.pCopyRow(iRow)
                Me.RemoveRow(iRow)
                If v_bToTop Then
                    ' With v_bToTop the n-th selected row goes to index n, so the moved rows keep
                    ' their order at the top. Example: A B C D with C and D selected gives C A B
                    ' D, then C D A B.
                    Me.grdView.Rows.Insert(iIdx, oCopyRow)
                Else
                    ' Example: A B C D with C and D selected. C moves to 1, giving A C B D. D then
                    ' moves to 2, giving A C D B.
                    Me.grdView.Rows.Insert(iRow - 1, oCopyRow)
                End If
            Next
            ' Inserting and removing rows disturbs the selection. It is cleared, and the moved
            ' rows are selected again at their new indexes. In cell selection mode the recorded
            ' column is reselected in each moved row.
            Me.ClrSelection()

            For iIdx As Integer = 0 To lstIdx.Count - 1
                If v_bToTop Then
                    If iClmIdx >= 0 Then Me.SetCellSelected(iIdx, iClmIdx) Else Me.SetSelected(iIdx)
                Else
                    ' Without v_bToTop each moved row now sits at its old index minus 1.
                    If iClmIdx >= 0 Then Me.SetCellSelected(lstIdx.Item(iIdx) - 1, iClmIdx) Else Me.SetSelected(lstIdx.Item(iIdx) - 1)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Moves the selected row to down
    ''' </summary>
    ''' <returns>True if process is finished normally, False otherwise</returns>
    ''' <remarks>the selected row is displaced down</remarks>
    Public Function SelectedRowDn() As Boolean
        Return Me.SelectedRowDn(False)
    End Function
    ''' <summary>
    ''' Moves the selected row to down
    ''' </summary>
    ''' <param name="v_bToBottom">If true then moves the selected row to the bottom row</param>
    ''' <returns>True if process is finished normally, False otherwise</returns>
    ''' <remarks></remarks>
    Public Function SelectedRowDn(ByVal v_bToBottom As Boolean) As Boolean
        Dim lstIdx As Util.CList = SelectedIdxs()
        ' // Cancel if there is nothing selected.
        If lstIdx.Count = 0 Then Return False
        With lstIdx
            ' // Cancel if the current row is the last.
            If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then
                ' In FULL_EDITABLE the last row is the grid's new row, so the last data row is
                ' RowCnt - 2. A selection may move down only while a data row lies below it.
                ' Example: 5 data rows plus the new row gives RowCnt 6. A selection ending at row
                ' 3 may move; one ending at row 4 returns False.
                If .Item(.Count - 1) + 2 > Me.RowCnt - 1 Then Return False
            Else
                ' Without a new row the bottom row is RowCnt - 1. Example: with RowCnt 5, a
                ' selection ending at row 3 may move and one ending at row 4 returns False.
                If .Item(.Count - 1) + 2 > Me.RowCnt Then Return False
            End If
            ' // record back the column of the selected cell in cell selection mode to reselect it after moving down
            Dim iClmIdx As Integer = -1
            With grdView
                If .SelectionMode = DataGridViewSelectionMode.CellSelect AndAlso .SelectedCells.Count > 0 Then
                    iClmIdx = .SelectedCells(0).ColumnIndex
                End If
            End With
            ' // if FULL_EDITABLE, ignore  the last row because of NewRow
            Dim iNewRowOfs As Integer = 0
            ' iNewRowOfs counts the rows kept below the insert point: the new row in
            ' FULL_EDITABLE, plus one for each row already sent to the bottom.
            If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then iNewRowOfs += 1
            ' Rows are handled from the bottom up. Inserting and removing at or below a row then
            ' never shifts the indexes of selected rows still waiting above it.
            For iIdx As Integer = .Count - 1 To 0 Step -1
                ' // get the row index
                Dim iRow As Integer = .Item(iIdx)
                ' A row with no row below it to step over ends the loop. Rows are visited
                ' bottom-up, so the selected rows above it are not moved either.
                If v_bToBottom = False AndAlso iRow + 2 > Me.grdView.RowCount Then Exit For
                ' // nothing to do at the row that is the grid's NewRow.
                If Me.grdView.Rows(iRow).IsNewRow = True Then Continue For
                If v_bToBottom Then
                    ' Each copy is inserted above the rows already sent down, and in FULL_EDITABLE
                    ' above the new row too. The original is then removed, so the row count is the
                    ' same after every pass and the moved rows keep their relative order at the
                    ' bottom. Example: rows A B C D with B and C selected. C is inserted at 4 and
                    ' removed from 2, giving A B D C. B is inserted at 3 and removed from 1,
                    ' giving A D B C.
                    Me.grdView.Rows.Insert(RowCnt - iNewRowOfs, Me.pCopyRow(iRow))
                Else
                    ' The copy goes below the next row, then the original is removed, which leaves
                    ' the copy exactly one place lower. Example: A B C D moving B. Inserting at 3
                    ' gives A B C B D, and removing index 1 gives A C B D.
                    Me.grdView.Rows.Insert(iRow + 2, Me.pCopyRow(iRow))
                End If
                Me.RemoveRow(iRow)
                iNewRowOfs += 1
            Next
            Me.ClrSelection()

            ' // re-select the moved rows or cells
            If v_bToBottom Then
                ' In FULL_EDITABLE the moved rows end just above the new row.
                Dim iEndRow As Integer = Me.RowCnt - 1
                If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then iEndRow -= 1
                For iRow As Integer = iEndRow - .Count + 1 To iEndRow
                    If iClmIdx >= 0 Then
                        Me.SetCellSelected(iRow, iClmIdx)
                    Else
                        Me.SetSelected(iRow)
                    End If
                Next

            Else
                ' Each moved row now sits at its old index plus 1. In cell selection mode the
                ' recorded column is reselected in it.
                For iIdx As Integer = 0 To .Count - 1
                    If iClmIdx >= 0 Then
                        Me.SetCellSelected(.Item(iIdx) + 1, iClmIdx)
                    Else
                        Me.SetSelected(.Item(iIdx) + 1)
                    End If
                Next
            End If

        End With
        Return True
    End Function
    ''' <summary>
    ''' Moves the selected column to left or right
    ''' </summary>
    ''' <param name="v_bToLeft">If true then moves the selected column to left, right otherwise.</param>
    ''' <returns>True if process is finished normally, False otherwise</returns>
    ''' <remarks></remarks>
    Public Function SelectedClmMove(ByVal v_bToLeft As Boolean) As Boolean
        Dim lstClm As DataGridViewSelectedColumnCollection = grdView.SelectedColumns
        For iIdx As Integer = 0 To lstClm.Count - 1
            Dim oClm As DataGridViewColumn = lstClm(iIdx)
            If v_bToLeft = True Then
                If oClm.DisplayIndex > 0 Then
                    ' Only DisplayIndex changes. The column indexes used by CellVal and the other
                    ' members stay the same after a move.
                    oClm.DisplayIndex -= 1
                End If
            Else
                If oClm.DisplayIndex < grdView.ColumnCount - 1 Then
                    oClm.DisplayIndex += 1
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Clears the values of all cell
    ''' </summary>
    ''' <remarks>Only cell vale is cleared. See also ClearClm</remarks>
    Public Sub Clear()
        ' Only rows are removed; columns and their settings stay.
        Me.grdView.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Clear the values of all columns
    ''' </summary>
    ''' <remarks>See also _Clear</remarks>
    Public Sub ClearClm()
        ' This removes the columns themselves, not only their values.
        Me.grdView.Columns.Clear()
    End Sub
    ''' <summary>
    ''' Clears the selected cells
    ''' </summary>
    ''' <remarks>Can't select new row</remarks>
    Public Sub ClearSelected()
        With grdView
            .Focus()
            If .SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
                With .SelectedRows
                    For i As Integer = 0 To .Count - 1
                        .Item(i).Selected = False
                    Next
                End With
            Else
                With .SelectedCells
                    For i As Integer = 0 To .Count - 1
                        .Item(i).Selected = False
                    Next
                End With
            End If
        End With
    End Sub
    ''' <summary>
    ''' Initialize grid with the count of records
    ''' </summary>
    ''' <param name="v_iRecCnt">count of records</param>
    ''' <remarks></remarks>
    Public Sub InitGrid(ByVal v_iRecCnt As Integer)
        Me.Clear()
        Me.RowCnt = v_iRecCnt
    End Sub
    ''' <summary>
    ''' Sets the data without knowing the count of records. 
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_lstData">Data information</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetData(ByVal v_iRow As Integer, ByVal v_lstData As Util.CList)
        Dim oVal As Object
        Dim oCel As DataGridViewCell
        Dim oClm As DataGridViewColumn

        ' A list longer than the column count skips the whole row and writes nothing. A shorter
        ' list fills the first columns and leaves the rest as they were.
        If v_lstData.Count > Me.grdView.ColumnCount Then Exit Sub
        For iIdx As Integer = 0 To v_lstData.Count - 1
            oVal = v_lstData.Item(iIdx)

            oCel = Me.grdView.Item(iIdx, v_iRow)
            oClm = oCel.OwningColumn

            If IsNothing(oClm.ValueType) = False Then
                oCel.ValueType = oClm.ValueType

                ' Integer columns are right-aligned, and numeric text is parsed before storing.
                ' Example: "42" is stored as the Integer 42, so the column sorts as numbers.
                If oClm.ValueType.Equals(GetType(Integer)) Then
                    oCel.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    If Util.CCommon.IsNum(oVal) Then
                        oVal = Integer.Parse(oVal)
                    End If
                End If
            End If
            ' The value goes through CellVal, so a combo column stores the title that matches the
            ' value.
            Me.CellVal(v_iRow, iIdx) = oVal
        Next
    End Sub
    ''' <summary>
    ''' set the array of data to the specified cells  
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClmFr">The start column index of cell</param>
    ''' <param name="v_saData">The array of data</param>
    ''' <remarks>Without checking the number of data and column count. grid control has to be inited as array size before.</remarks>
    Public Overloads Sub SetData(ByVal v_iRow As Integer, ByVal v_iClmFr As Integer, ByVal v_saData As String())
        ' The length check counts the whole array, not just the part from v_iClmFr on. Array index
        ' and column index are the same. Example: v_iClmFr 2 with five items writes items 2 to 4
        ' into columns 2 to 4 and ignores items 0 and 1. Values go straight into the cell, without
        ' the combo title mapping that CellVal does.
        If v_saData.Length > Me.grdView.ColumnCount Then Exit Sub
        For iIdx As Integer = v_iClmFr To v_saData.Length - 1
            Me.grdView.Item(iIdx, v_iRow).Value = v_saData(iIdx)
        Next
    End Sub
#Region " AddData "
    ''' <summary>
    ''' Sets the data to the cells  
    ''' </summary>
    ''' <param name="v_lstData">The data to be set</param>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal v_lstData As Util.CList)
        If Me.m_eGridEditMode <> EGridEditMode.FULL_EDITABLE Then
            ' // if m_eGridEditMode is not FULL_EDITABLE, new rows can't be added. then data are set with this function.
            Me.AddRow()
            Me.SetData(Me.RowCnt - 1, v_lstData)
        Else
            ' // if m_eGridEditMode is FULL_EDITABLE, NewRow is (automatically) added at the end. then data are insets with this function.
            Me.InsertData(Me.RowCnt - 1, v_lstData)
        End If
    End Sub
    ''' <summary>
    ''' Sets the data to the cells 
    ''' </summary>
    ''' <param name="v_saData">The array of data to be set</param>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal v_saData() As String)
        If Me.m_eGridEditMode <> EGridEditMode.FULL_EDITABLE Then
            ' // if m_eGridEditMode is not FULL_EDITABLE, new rows can't be added. then data are set with this function.
            Me.AddRow()
            Me.SetData(Me.RowCnt - 1, 0, v_saData)
        Else
            ' // if m_eGridEditMode is FULL_EDITABLE, NewRow is (automatically) added at the end. then data are insets with this function.
            Me.InsertData(Me.RowCnt - 1, v_saData)
        End If
    End Sub
    ''' <summary>
    ''' Inserts a row to the specified index
    ''' </summary>
    ''' <param name="v_iRow">The insert position that the row inserts at</param>
    ''' <remarks></remarks>
    Public Sub InsertRow(ByVal v_iRow As Integer)
        ' An index at or past RowCnt appends instead of inserting. In FULL_EDITABLE, RowCnt - 1 is
        ' the new row, so inserting there places the row just above it.
        If v_iRow < Me.RowCnt Then
            Me.grdView.Rows.Insert(v_iRow, New TComGrdDefRow)
        Else
            Me.AddRow()
        End If
    End Sub
    ''' <summary>
    ''' Inserts a data to the specified row 
    ''' </summary>
    ''' <param name="v_iRow">The index of row to be inserted</param>
    ''' <param name="v_saData">The array of data to be inserted after the row</param>
    ''' <remarks></remarks>
    Public Sub InsertData(ByVal v_iRow As Integer, ByVal v_saData() As String)
        Me.InsertRow(v_iRow)
        Me.SetData(v_iRow, 0, v_saData)
    End Sub
    ''' <summary>
    ''' Inserts a data to the specified row 
    ''' </summary>
    ''' <param name="v_iRow">The index of row to be inserted</param>
    ''' <param name="v_lstData">The array of data to be inserted after the row</param>
    ''' <remarks></remarks>
    Public Sub InsertData(ByVal v_iRow As Integer, ByVal v_lstData As Util.CList)
        Me.InsertRow(v_iRow)
        Me.SetData(v_iRow, v_lstData)
    End Sub
    ''' <summary>
    ''' Adds the data intended to be fixed and not edittable
    ''' </summary>
    ''' <param name="v_oDtList">The list of Data</param>
    ''' <remarks></remarks>
    Public Sub SetFixDataList(ByVal v_oDtList As DtList)
        Me.SetList(v_oDtList)
        ' // set fixdata
        Dim iToRow As Integer = Me.RowCnt - 1
        ' The new row in FULL_EDITABLE is not marked. Every data row loaded by SetList becomes
        ' fixed and read-only.
        If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then iToRow -= 1
        For iRow As Integer = 0 To iToRow
            Me.IsFixData(iRow) = True
        Next
    End Sub
    ''' <summary>
    ''' Adds the data without checking iExtData=1 as additional record
    ''' </summary>
    ''' <param name="v_oDtList">v_oDtList The list of Data </param>
    ''' <remarks></remarks>
    Public Sub AddExtDataList(ByVal v_oDtList As DtList)
        Me.AddList(v_oDtList)
    End Sub
    ''' <summary>
    ''' Sets the data without checking iExtData=1 as additional record
    ''' </summary>
    ''' <param name="v_oDtList">v_oDtList The list of Data </param>
    ''' <remarks></remarks>
    Public Sub SetList(ByVal v_oDtList As DtList)
        ' The selected index and the old row count are kept so the selection can be restored after
        ' reloading.
        Dim iCurRow As Integer = Me.SelectedIdx
        Dim iLastRow As Integer = Me.RowCnt

        Me.Clear()
        Me.AddList(v_oDtList)
        Me.ClrSelection()
        ' An empty list leaves the grid cleared with nothing selected.
        If v_oDtList.Count = 0 Then Exit Sub
        ' The restored row is held to the old last row. When the new list is longer than the old
        ' grid, the last new row is selected instead. Examples, for a grid without the new row: 5
        ' rows with row 2 selected and 8 new items selects row 7. With 3 new items, row 2 is
        ' selected. With 2 new items nothing is selected, because SetSelected ignores an index
        ' past the end.
        If iCurRow > iLastRow - 1 Then iCurRow = iLastRow - 1
        If v_oDtList.Count > iLastRow Then iCurRow = v_oDtList.Count - 1
        If iCurRow >= 0 Then Me.SetSelected(iCurRow)

    End Sub
    ''' <summary>
    ''' Adds the data without checking iExtData=1 as additional record
    ''' </summary>
    ''' <param name="v_oDtList">v_oDtList The list of Data </param>
    ''' <remarks></remarks>
    Public Sub AddList(ByVal v_oDtList As DtList)
        Dim colWk As New Util.CList
        For iIdx As Integer = 0 To v_oDtList.Count - 1
            colWk.Clear()
            ' One list is reused for every item and is cleared before GetData. GetData must
            ' therefore append one value per column, in column order. An item with more values
            ' than columns leaves its row empty.
            v_oDtList.GetData(iIdx, colWk)
            Me.AddData(colWk)
        Next
    End Sub
    ''' <summary>
    ''' Sets the fixed data as records which are in the list of records 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFixToRecords()
        Dim iToRow As Integer = Me.RowCnt
        ' Marks every existing data row as fixed and read-only without reloading. The new row in
        ' FULL_EDITABLE is left out.
        If Me.GridEditMode = EGridEditMode.FULL_EDITABLE Then iToRow -= 1
        For iRow As Integer = 0 To iToRow - 1
            If Not TypeOf Me.grdView.Rows(iRow) Is TComGrdDefRow Then
                ' A row the user added is replaced by a TComGrdDefRow holding the same values.
                Me.InsertRow(iRow)
                For iClm As Integer = 0 To Me.ClmCnt - 1
                    Me.grdView.Item(iClm, iRow).Value = Me.grdView.Item(iClm, iRow + 1).Value
                    Me.grdView.Item(iClm, iRow).Tag = Me.grdView.Item(iClm, iRow + 1).Tag
                Next
                Me.RemoveRow(iRow + 1)
            End If
            Me.IsFixData(iRow) = True
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Shows the row which contains the key in the specified column, hides it otherwise.
    ''' </summary>
    ''' <param name="v_iFr">Index of the column starting the key search for showing the row</param>
    ''' <param name="v_iTo">Index of the column ending key search. if minus value then the last column is adapted</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFilter(ByVal v_saKeys As String(), ByVal v_iFr As Integer, ByVal v_iTo As Integer)
        ' // determine the head and tail of columns subject to search
        If v_iTo < 0 Then v_iTo = ClmCnt - 1

        ' // search target key of each row. If any matched one is found, filter it.
        Dim bKeyOK As Boolean
        Dim sVal As String
        ' A negative v_iTo means up to the last column. Every row is shown or hidden here,
        ' including rows hidden before, so each call replaces the last filter instead of narrowing
        ' it.
        For iRow As Integer = 0 To Me.RowCnt - 1
            ' // search target key in any search subject column of clmIdx
            bKeyOK = False
            For iClmIdx As Integer = v_iFr To v_iTo
                If IsNothing(Me.CellVal(iRow, iClmIdx)) = False Then
                    ' Only String values are tested. Numbers, Booleans and Nothing never match, so
                    ' a row with no matching string cell in the range is hidden.
                    If Me.CellVal(iRow, iClmIdx).GetType.Name = "String" Then
                        ' The match is partial and case-sensitive; for example, key "ab" matches
                        ' "xaby". An empty key matches every string cell. An empty key array hides
                        ' every row.
                        sVal = CType(Me.CellVal(iRow, iClmIdx), String)
                        ' // search each keys in the target key list one by one
                        For iKeyIdx As Integer = 0 To v_saKeys.Length - 1
                            ' // if the target data contained specified key then OK. otherwise NG.
                            If sVal.IndexOf(v_saKeys(iKeyIdx)) >= 0 Then
                                bKeyOK = True
                                Exit For
                            End If
                        Next
                        If bKeyOK = True Then
                            Exit For
                        End If
                    End If
                End If
            Next
            ' // where the target key was not filtered should be invisible;
            If bKeyOK = True Then
                grdView.Rows(iRow).Visible = True
            Else
                grdView.Rows(iRow).Visible = False
            End If
        Next

    End Sub
#End Region

#Region "selection"
    ''' <summary>
    ''' Gets the current row index selected cell
    ''' </summary>
    ''' <returns>Row index of the selected cell if exists, -1 otherwise</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedIdx() As Integer
        Get
            ' A row selection wins over a cell selection. The first entry of each collection is
            ' used, which need not be the lowest index; SelectedIdxs gives a sorted list.
            If grdView.SelectedRows.Count > 0 Then
                Return grdView.SelectedRows(0).Index
            ElseIf grdView.SelectedCells.Count > 0 Then
                Return grdView.SelectedCells(0).RowIndex
            End If
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' Gets the column index of selected cell
    ''' </summary>
    ''' <returns>Column index of the selected cell if exists, -1 otherwise</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedClm() As Integer
        Get
            ' SelectedColumns is filled only in column selection modes such as ClmHeaderSelect.
            ' Otherwise the first selected cell decides.
            If grdView.SelectedColumns.Count > 0 Then
                Return Me.grdView.SelectedColumns(0).Index
            ElseIf Me.grdView.SelectedCells.Count > 0 Then
                Return grdView.SelectedCells(0).ColumnIndex
            End If
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' Gets a position of the selected cell
    ''' </summary>
    ''' <returns>Row and column index of the selected cell</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedCell() As Util.CCellPos
        Get
            Dim oWk As New Util.CCellPos
            With oWk
                .Row = Me.SelectedIdx
                .Clm = Me.SelectedClm
            End With
            Return oWk
        End Get
    End Property
    ''' <summary>
    ''' Gets the column index of the header selected
    ''' </summary>
    ''' <returns>The column index of the header selected:if selected then positive value, -1 otherwise</returns>
    ''' <remarks></remarks>
    Public Function SelectedClmHeader() As Integer
        If Me.grdView.SelectedColumns.Count > 0 Then
            Return Me.grdView.SelectedColumns(0).Index
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Sets the cell selected dependent on value of v_ok 
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index of the cell</param>
    ''' <remarks></remarks>
    Public Sub SetSelected(ByVal v_iRowIdx As Integer)
        ' Only the upper bound is checked. Selections already made are not cleared here.
        If Me.RowCnt > v_iRowIdx Then
            Me.grdView.Focus()
            Me.grdView.Rows(v_iRowIdx).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Sets the cell selected dependent on value of v_ok
    ''' </summary>
    ''' <param name="v_iRowIdx">Row index of the cell</param>
    ''' <param name="v_iClmIdx">Column index of the cell</param>
    ''' <remarks></remarks>
    Public Sub SetCellSelected(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
        If v_iRowIdx > Me.RowCnt Then Exit Sub
        If v_iClmIdx > Me.ClmCnt Then Exit Sub
        ' Both indexes negative is the only case skipped. A negative row selects the whole column,
        ' and a negative column selects the whole row.
        If v_iRowIdx < 0 And v_iClmIdx < 0 Then Exit Sub
        With grdView
            .Focus()
            ' // deselect currently selected rows or cells before selecting new one.
            If .SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
                With .SelectedRows
                    For i As Integer = 0 To .Count - 1
                        .Item(i).Selected = False
                    Next
                End With
            Else
                With .SelectedCells
                    For i As Integer = 0 To .Count - 1
                        .Item(i).Selected = False
                    Next
                End With
            End If

            If v_iRowIdx < 0 Then
                ' // if the rowIdx is negative then from column to column
                .Columns(v_iClmIdx).Selected = True
            ElseIf v_iClmIdx < 0 Then
                ' // if the colIdx is negative then from row to row
                .Rows(v_iRowIdx).Selected = True
            Else
                ' // if both are given then from cell to cell 
                .Item(v_iClmIdx, v_iRowIdx).Selected = True
            End If
        End With

    End Sub
    ''' <summary>
    ''' Clears all selection
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClrSelection()
        Me.grdView.ClearSelection()
    End Sub
    ''' <summary>
    ''' Gets the row index list selected 
    ''' </summary>
    ''' <returns>The row index of the selected cell</returns>
    ''' <remarks></remarks>
    Public Function SelectedIdxs() As Util.CList
        Dim olst As New Util.CList
        Dim iSelectedIdxs As Integer()
        If Me.grdView.SelectedRows.Count > 0 Then
            ' row mode
            ReDim iSelectedIdxs(Me.grdView.SelectedRows.Count - 1)
            For iIdx As Integer = 0 To Me.grdView.SelectedRows.Count - 1
                iSelectedIdxs(iIdx) = Me.grdView.SelectedRows(iIdx).Index
            Next
        Else
            ' cell mode
            ReDim iSelectedIdxs(Me.grdView.SelectedCells.Count - 1)
            For iIdx As Integer = 0 To Me.grdView.SelectedCells.Count - 1
                iSelectedIdxs(iIdx) = Me.grdView.SelectedCells(iIdx).RowIndex
            Next
        End If
        ' Callers rely on ascending order. SelectedRowUp tests the first entry against row 0,
        ' SelectedRowDn tests the last entry against the bottom, and RemoveSelectedRow deletes
        ' from the end. In cell mode there is one entry per selected cell, so a row appears once
        ' for each of its selected cells. With no selection the array has zero length and the list
        ' is empty.
        Array.Sort(iSelectedIdxs)
        For iIdx As Integer = 0 To iSelectedIdxs.Length - 1
            olst.Add(iSelectedIdxs(iIdx), Nothing)
        Next
        Return olst
    End Function
    ''' <summary>
    ''' Gets the row index list with check status 
    ''' </summary>
    ''' <returns>The row index list with check status</returns>
    ''' <remarks></remarks>
    Public Function GetCheckedIdxs(ByVal v_iChkCol As Integer) As Util.CList
        Dim olst As New Util.CList
        With Me.grdView
            For iIdx As Integer = 0 To .Rows.Count - 1
                With .Rows(iIdx)
                    If .Visible = False Then Continue For
                End With
                ' VB converts Nothing to False, so empty check cells, including the new row's,
                ' count as unchecked. Rows hidden by SetFilter are never returned.
                If CType(.Item(v_iChkCol, iIdx).Value, Boolean) = True Then
                    olst.Add(iIdx, Nothing)
                End If
            Next
        End With
        Return olst
    End Function
    ''' <summary>
    ''' Gets the value of the selected cell 
    ''' </summary>
    ''' <returns> the value of the selected cell</returns>
    ''' <remarks></remarks>
    Public Property SelectedVal() As Object
        Get
            Dim iRow As Integer
            Dim iClm As Integer
            ' Any failure, including having no selected cell, gives Nothing instead of raising.
            Try
                iRow = Me.grdView.SelectedCells(0).RowIndex
                iClm = Me.grdView.SelectedCells(0).ColumnIndex
                Return Me.CellVal(iRow, iClm)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(value As Object)
            Dim iRow As Integer
            Dim iClm As Integer
            ' Any failure, including having no selected cell, leaves the grid unchanged without
            ' raising.
            Try
                iRow = Me.grdView.SelectedCells(0).RowIndex
                iClm = Me.grdView.SelectedCells(0).ColumnIndex

                Me.CellVal(iRow, iClm) = value
            Catch ex As Exception
                Exit Property
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Gets the status of selection 
    ''' </summary>
    ''' <returns>true if any cell is selected, false otherwise</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CellIsSelected() As Boolean
        Get
            If Me.grdView.SelectedCells.Count = 0 Then Return False
            With Me.grdView.SelectedCells(0)
                Dim iRowIdx As Integer = .RowIndex
                Dim iClmIdx As Integer = .ColumnIndex
                If iRowIdx < 0 Then Return False
                If iClmIdx < 0 Then Return False
                Return True
            End With
        End Get
    End Property
    ''' <summary>
    ''' Gets the status of text type at the specified column 
    ''' </summary>
    ''' <returns>True if column is text type, false otherwise</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClmIsText(ByVal v_iClmIdx As Integer) As Boolean
        Get
            With Me.grdView.Columns(v_iClmIdx)
                If .GetType.Equals(GetType(TComGrdDefTextColumn)) Then Return True
            End With
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Gets the value of selected cell at the specified column
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <remarks></remarks>
    Public Function GetSelectedVal(ByVal v_iClm As Integer) As Object
        Dim iRow As Integer = -1
        With Me.grdView
            ' A row selection wins over a cell selection, and only the row comes from the
            ' selection. The column is always v_iClm.
            If .SelectedRows.Count > 0 Then
                iRow = .SelectedRows(0).Index
            ElseIf .SelectedCells.Count > 0 Then
                iRow = .SelectedCells(0).RowIndex
            Else
                Return Nothing
            End If
        End With
        Return Me.CellVal(iRow, v_iClm)
    End Function
    ''' <summary>
    ''' Gets the value of selected cell as string
    ''' </summary>
    ''' <returns>The value of selected cell if cell is selected and it is string type, empty string otherwise</returns>
    ''' <remarks></remarks>
    Public Property SelectedStr() As String
        Get
            If Me.CellIsSelected = False Then Return ""
            ' An empty selected cell gives Nothing rather than "", because SelectedVal returns the
            ' raw value.
            Return Me.SelectedVal
        End Get
        Set(value As String)
            If Me.CellIsSelected = True Then
                Me.SelectedVal = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Checks the duplicated string for the specified column  
    ''' </summary>
    ''' <param name="v_sStr">Target keyword</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <returns> True if no duplicated keyword is found, False otherwise</returns>
    ''' <remarks></remarks>
    Public Function ChkStrDup(ByVal v_sStr As String, ByVal v_iClm As Integer) As Boolean
        With Me
            For iRow As Integer = 0 To .RowCnt - 1
                ' The comparison ignores case, so "Abc" and "abc" count as duplicates. Hidden rows
                ' are included. In FULL_EDITABLE the new row reads as "", so "" always counts as
                ' taken there.
                If .CellStr(iRow, v_iClm).ToLower = v_sStr.ToLower Then Return False
            Next
            Return True
        End With
    End Function
    ''' <summary>
    ''' Searches the key exactly within text columns
    ''' </summary>
    ''' <param name="v_sStr">Target keyword</param>
    ''' <returns> True if the keyword is found, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function SearchStr(ByVal v_sStr As String) As Boolean
        Return SearchStr(v_sStr, False, False, False)
    End Function
    ''' <summary>
    ''' Searches the name key exactly within text columns
    ''' </summary>
    ''' <param name="v_sStr">Target name keyword</param>
    ''' <returns> True if the keyword is found, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function SearchNm(ByVal v_sStr As String) As Boolean
        Return SearchStr(v_sStr, True, False, False)
    End Function
    ''' <summary>
    ''' Searches the name key exactly in the tag cell within text columns
    ''' </summary>
    ''' <param name="v_sStr">Target tag name keyword</param>
    ''' <returns> True if the keyword is found, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function SearchNmForTag(ByVal v_sStr As String) As Boolean
        Return SearchStr(v_sStr, True, True, False)
    End Function
    ''' <summary>
    ''' Searches the key dependent on the mode(by name or not, tag or not, with header or not) within text columns
    ''' </summary>
    ''' <param name="v_sStr">Target keyword </param>
    ''' <param name="v_bByNm">If true then search excluding keyword inside string, including otherwise</param>
    ''' <param name="v_bTag">If true then search as TagStr, CellStr otherwise</param>
    ''' <param name="v_bWithHeader">If true then search the column header str, not otherwise</param>
    ''' <returns>True if the keyword is found, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function SearchStr(ByVal v_sStr As String, ByVal v_bByNm As Boolean, ByVal v_bTag As Boolean, ByVal v_bWithHeader As Boolean) As Boolean
        Dim sStr As String
        Dim iFindIdx As Integer
        For iClm As Integer = 0 To Me.ClmCnt - 1
            ' Only exact TComGrdDefTextColumn columns are searched, and the first hit returns
            ' True. Without v_bByNm an empty keyword is found at index 0 of any string.
            If Me.IsTextClm(iClm) = False Then Continue For
            sStr = ""
            If v_bWithHeader = True Then
                ' Concatenating with "" turns a Nothing tag into "" and any other tag into its
                ' text.
                If v_bTag = True Then sStr = "" & Me.ClmHeaderTag(iClm) Else sStr = Me.ClmHeaderVal(iClm)
                If v_bByNm = True Then
                    iFindIdx = Util.CSrchRep.SearchWordOnCCode(sStr, v_sStr, 0, False)
                    If iFindIdx >= 0 Then Return True
                ElseIf sStr.IndexOf(v_sStr) >= 0 Then
                    Return True
                End If
            End If
            For iRow As Integer = 0 To Me.RowCnt - 1
                If v_bTag = True Then sStr = "" & Me.CellTag(iRow, iClm) Else sStr = Me.CellStr(iRow, iClm)
                If v_bByNm = True Then
                    iFindIdx = Util.CSrchRep.SearchWordOnCCode(sStr, v_sStr, 0, False)

                    If iFindIdx >= 0 Then Return True
                ElseIf sStr.IndexOf(v_sStr) >= 0 Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Replaces all items(keyword) in text columns with target ones
    ''' </summary>
    ''' <param name="v_sBefNm">Target keyword before replacing</param>
    ''' <param name="v_sAftNm">Target keyword after replacing</param>
    ''' <remarks></remarks>
    Public Sub ReplaceStr(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
        Me.ReplaceStr(v_sBefNm, v_sAftNm, False, False, False)
    End Sub
    ''' <summary>
    ''' Replaces all items(name keyword) in text columns with target ones
    ''' </summary>
    ''' <param name="v_sBefNm">Target name keyword before replacing</param>
    ''' <param name="v_sAftNm">Target name keyword after replacing</param>
    ''' <remarks></remarks>
    Public Sub ReplaceNm(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
        Me.ReplaceStr(v_sBefNm, v_sAftNm, True, False, False)
    End Sub
    ''' <summary>
    ''' Replaces all items(name keyword in tag infomation) in text columns with target ones
    ''' </summary>
    ''' <param name="v_sBefNm">Target name keyword before replacing</param>
    ''' <param name="v_sAftNm">Target name keyword after replacing</param>
    ''' <remarks></remarks>
    Public Sub ReplaceNmForTag(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
        Me.ReplaceStr(v_sBefNm, v_sAftNm, True, True, False)
    End Sub
    ''' <summary>
    ''' Replaces all items(keyword using parameters) in text columns with target ones
    ''' </summary>
    ''' <param name="v_sBefNm">Target keyword before replacing</param>
    ''' <param name="v_sAftNm">Target keyword after replacing</param>
    ''' <param name="v_bByNm">If true then search excluding keyword inside string, including otherwise</param>
    ''' <param name="v_bTag">If true then search as TagStr, CellStr otherwise</param>
    ''' <param name="v_bWithHeader">If true then search the column header str, not otherwise</param>
    ''' <remarks></remarks>
    Public Sub ReplaceStr(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bByNm As Boolean, ByVal v_bTag As Boolean, ByVal v_bWithHeader As Boolean)
        For iClm As Integer = 0 To Me.ClmCnt - 1
            If Me.IsTextClm(iClm) = False Then Continue For
            If v_bWithHeader = True Then Me.ReplaceClmHeaderStr(iClm, v_sBefNm, v_sAftNm, v_bByNm, v_bTag)
            ' Hidden rows are replaced as well. In FULL_EDITABLE the new row is included, because
            ' RowCnt counts it.
            For iRow As Integer = 0 To Me.RowCnt - 1
                Me.ReplaceCellStr(iRow, iClm, v_sBefNm, v_sAftNm, v_bByNm, v_bTag)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Replaces the specified item(keyword using parameters) in the cell of column with target one
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <param name="v_sBefNm">Target keyword before replacing</param>
    ''' <param name="v_sAftNm">Target keyword after replacing</param>
    ''' <param name="v_bByNm">If true then search excluding keyword inside string, including otherwise</param>
    ''' <param name="v_bTag">If true then search as TagStr, CellStr otherwise</param>
    ''' <remarks></remarks>
    Public Sub ReplaceCellStr(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bByNm As Boolean, ByVal v_bTag As Boolean)
        Dim sStr As String = ""
        Dim iFindIdx As Integer
        If v_bTag = True Then sStr = "" & Me.CellTag(v_iRow, v_iClm) Else sStr = Me.CellStr(v_iRow, v_iClm)
        If v_bByNm = True Then
            iFindIdx = Util.CSrchRep.SearchWordOnCCode(sStr, v_sBefNm, 0, False)
            If iFindIdx < 0 Then Exit Sub
            sStr = Util.CSrchRep.ReplaceWord(sStr, v_sBefNm, v_sAftNm)
        Else
            ' Cells without a match are not written, so they raise no CellChanged. String.Replace
            ' is case-sensitive and changes every occurrence. An empty v_sBefNm passes this check
            ' and makes Replace raise ArgumentException.
            If sStr.IndexOf(v_sBefNm) < 0 Then Exit Sub
            sStr = sStr.Replace(v_sBefNm, v_sAftNm)
        End If
        ' A tag is always written back as a String, whatever type it held before.
        If v_bTag = True Then Me.CellTag(v_iRow, v_iClm) = sStr Else Me.CellStr(v_iRow, v_iClm) = sStr
    End Sub
    ''' <summary>
    ''' Replaces the specified item(keyword using parameters) in the cell of column header with target one
    ''' </summary>
    ''' <param name="v_iClm">Index of column</param>
    ''' <param name="v_sBefNm">Target keyword before replacing</param>
    ''' <param name="v_sAftNm">Target keyword after replacing</param>
    ''' <param name="v_bByNm">If true then search excluding keyword inside string, including otherwise</param>
    ''' <param name="v_bTag">If true then search as TagStr, CellStr otherwise</param>
    ''' <remarks></remarks>
    Public Sub ReplaceClmHeaderStr(ByVal v_iClm As Integer, ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bByNm As Boolean, ByVal v_bTag As Boolean)
        Dim sStr As String = ""
        Dim iFindIdx As Integer
        If v_bTag = True Then sStr = "" & Me.ClmHeaderTag(v_iClm) Else sStr = Me.ClmHeaderVal(v_iClm)
        If v_bByNm = True Then
            iFindIdx = Util.CSrchRep.SearchWordOnCCode(sStr, v_sBefNm, 0, False)
            If iFindIdx < 0 Then Exit Sub
            sStr = Util.CSrchRep.ReplaceWord(sStr, v_sBefNm, v_sAftNm)
        Else
            ' As for cells, an unmatched header is left unwritten, and an empty v_sBefNm makes
            ' Replace raise ArgumentException.
            If sStr.IndexOf(v_sBefNm) < 0 Then Exit Sub
            sStr = sStr.Replace(v_sBefNm, v_sAftNm)
        End If
        If v_bTag = True Then Me.ClmHeaderTag(v_iClm) = sStr Else Me.ClmHeaderVal(v_iClm) = sStr
    End Sub
    ''' <summary>
    ''' Makes a new copy of the string
    ''' </summary>
    ''' <param name="v_sOrgNm">Target string before copied</param>
    ''' <param name="v_iClm"> Index of column</param>
    ''' <returns>a new string copied</returns>
    ''' <remarks></remarks>
    Public Function MakeCopyNm(ByVal v_sOrgNm As String, ByVal v_iClm As Integer) As String
        Dim sNewNm As String = v_sOrgNm
        Dim sTemeStr As String
        Dim sBaseStr As String
        Dim iTemeNo As Integer

        If sNewNm.IndexOf("_") < 0 Then
            sNewNm = sNewNm & "_2"
        End If
        ' The part after the last "_" is the number to continue from. Examples: "abc" becomes
        ' "abc_2". "abc_x" gets base "abc_x" and starts at 2. "abc_5" keeps base "abc" and starts
        ' at 5.
        Dim sMaterials As String() = sNewNm.Split("_")
        sTemeStr = sMaterials(sMaterials.Length - 1)
        If Util.CCommon.IsNum(sTemeStr) = False Then
            sNewNm = sNewNm & "_2"
            sTemeStr = "2"
        End If
        ' // set the base string contained before "_"
        sBaseStr = sNewNm.Substring(0, sNewNm.LastIndexOf("_"))

        ' This is an implicit String to Integer conversion of text that IsNum has already
        ' accepted.
        iTemeNo = sTemeStr

        ' The first candidate tried is the starting number itself. Counting goes up until
        ' ChkStrDup finds no case-insensitive match in column v_iClm. Example: if "abc_5" and
        ' "abc_6" are present, the result is "abc_7".
        Do Until Me.ChkStrDup(sBaseStr & "_" & iTemeNo, v_iClm)
            iTemeNo += 1
        Loop
        Return sBaseStr & "_" & iTemeNo
    End Function
    ''' <summary>
    ''' Gets a cell position that it's not influenced by column moves
    ''' </summary>
    ''' <param name="v_iRow">Index of row</param>
    ''' <param name="v_iClm">Index of column</param>
    ''' <returns>A cell position</returns>
    ''' <remarks></remarks>
    Public Function GetRealPos(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Util.CCellPos
        Dim oPos As New Util.CCellPos
        oPos.Row = v_iRow
        If v_iRow < 0 Then
            Dim oClm As DataGridViewColumn = Me.grdView.Columns(v_iClm)
            oPos.Clm = oClm.DisplayIndex
        Else
            Dim oCell As DataGridViewCell = grdView(v_iClm, v_iRow)
            oPos.Clm = oCell.ColumnIndex
        End If
        Return oPos
    End Function
    ''' <summary>
    ''' change checked-status for all of the check-box cells in the specified column
    ''' </summary>
    ''' <param name="v_iChkCol">key-index of the specified column of check-box cells</param>
    ''' <param name="v_bChecked">setting value of checked</param>
    ''' <remarks></remarks>
    Public Sub CheckedColumnAll(ByVal v_iChkCol As Integer, ByVal v_bChecked As Boolean)
        Dim iRowCnt As Integer = Me.grdView.RowCount
        If Me.grdView.AllowUserToAddRows = True Then iRowCnt -= 1
        For iRow As Integer = 0 To iRowCnt - 1
            ' A cell's ReadOnly is also True when its row, its column or the grid is read-only.
            ' Fixed rows and the read-only modes are therefore left unchanged. The new row is
            ' excluded by the count above.
            If Me.CellReadOnly(iRow, v_iChkCol) = False Then
                Me.CellChecked(iRow, v_iChkCol) = v_bChecked
            End If
        Next
    End Sub
    ''' <summary>
    ''' A flag if the text is highlighted by v_sTarget
    ''' </summary>
    ''' <param name="v_sTarget"></param>
    ''' <remarks></remarks>
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        ' An unchanged target skips the full recoloring loop.
        If m_sHighlightText = v_sTarget Then Exit Sub
        m_sHighlightText = v_sTarget
        Me.Review()
    End Sub
    ''' <summary>
    ''' Refresh display of all items as checking the text which takes highlighted, back color of the cell changes only in cells of the text column depend on whether any text is highlihted or not
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Review()
        ' An empty target restores every cell in every column. With a target, only exact
        ' TComGrdDefTextColumn cells are recolored, and other columns keep their current color.
        If m_sHighlightText.Length = 0 Then
            For iClm As Integer = 0 To Me.ClmCnt - 1
                For iRow As Integer = 0 To Me.RowCnt - 1
                    ' Resetting to the row's default back color overwrites any color set through
                    ' CellBackColor. When the row style sets no color this is Color.Empty, which
                    ' lets the alternating and grid colors show again.
                    grdView.Rows(iRow).Cells(iClm).Style.BackColor = grdView.Rows(iRow).DefaultCellStyle.BackColor
                Next
            Next
        Else
            For iClm As Integer = 0 To Me.ClmCnt - 1
                If IsTextClm(iClm) = False Then Continue For
                For iRow As Integer = 0 To Me.RowCnt - 1
                    Dim sCel As String = Me.CellStr(iRow, iClm)
                    Dim oCel As DataGridViewCell = grdView.Rows(iRow).Cells(iClm)
                    ' The match is partial and case-sensitive. Example: target "ab" highlights
                    ' "xaby" but not "AB".
                    If sCel.IndexOf(m_sHighlightText) >= 0 Then
                        oCel.Style.BackColor = Drawing.Color.Yellow
                    Else
                        oCel.Style.BackColor = grdView.Rows(iRow).DefaultCellStyle.BackColor
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "protect/private method(can change)"
    ''' <summary>
    ''' initialization of the control
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub pInitCtl()
    End Sub
#End Region

#Region "public method(can not change)"
    ''' <summary>
    ''' Raises when the event of starting editing the cell triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdView.CellBeginEdit
        RaiseEvent CellEditStart(e.RowIndex, e.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Raises when the event of ending editing the cell triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdView.CellEndEdit

        Dim oClm As DataGridViewColumn = grdView.CurrentCell.OwningColumn
        ' The column is taken from CurrentCell, not from e.ColumnIndex. The type match is exact,
        ' so classes derived from TComGrdDefTextColumn skip the check.
        If oClm.GetType.Equals(GetType(TComGrdDefTextColumn)) Then
            Dim oTxtClm As TComGrdDefTextColumn = oClm
            ' // check if the new value is acceptable for the column setting.
            If oTxtClm.ChkTxt(Me.CellStr(e.RowIndex, e.ColumnIndex)) = False Then
                ' // set empty if it is not acceptable.
                Me.CellStr(e.RowIndex, e.ColumnIndex) = ""
                ' A rejected value is cleared and CellEdit is not raised for this edit. Writing
                ' the empty value goes through CellValueChanged, so CellChanged is still raised.
                Exit Sub
            End If
            ' NM_L values are stored upper-case; for example "abc" becomes "ABC". The rewrite
            ' raises CellChanged a second time.
            If oTxtClm.TextKind = TComTxtSngl.ETextKind.NM_L Then
                Dim sVal As String = Me.CellStr(e.RowIndex, e.ColumnIndex)
                Me.CellStr(e.RowIndex, e.ColumnIndex) = sVal.ToUpper
            End If
        End If
        RaiseEvent CellEdit(e.RowIndex, e.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Raises when the value of event of ending editing the cell has been cahnged
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdView.CellValueChanged
        ' This is raised for values written in code too, such as those from SetData, CellVal,
        ' ReplaceStr and CellEndEdit, not only for user edits.
        RaiseEvent CellChanged(e.RowIndex, e.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Raises when the event of editting the cell is showing
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdView.EditingControlShowing
        Dim oClm As DataGridViewColumn = grdView.CurrentCell.OwningColumn
        If oClm.GetType.Equals(GetType(TComGrdDefTextColumn)) Then
            Dim oTxtClm As TComGrdDefTextColumn = oClm
            ' The editing control must be a TextBox for this conversion. The attributes are
            ' applied every time editing starts, because the grid can reuse one editing control
            ' across cells.
            Dim oTxtBox As TextBox = e.Control
            oTxtClm.SetTextAttr(oTxtBox)
        End If
    End Sub
    ''' <summary>
    ''' Raises when the event of entering the cell triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdView.CellEnter
        RaiseEvent CellSelected(Me, e.RowIndex, e.ColumnIndex)

        ' CellSelected is raised in every mode. The IME mode follows the column only in editable
        ' modes, and entering a non-text column keeps the previous IME mode.
        Select Case Me.GridEditMode
            Case EGridEditMode.READ_ONLY, EGridEditMode.READ_ONLY_CELL

            Case Else
                Dim oClm As DataGridViewColumn = grdView.CurrentCell.OwningColumn
                If oClm.GetType.Equals(GetType(TComGrdDefTextColumn)) Then
                    Dim oTxtClm As TComGrdDefTextColumn = oClm
                    grdView.ImeMode = oTxtClm.GetIme
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Raises when the event of leaving the cell by clicking triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdView.CellLeave
        ' Values are recorded on leave, so LastRow and LastClm name the cell left most recently.
        ' Both are 0 until a cell has been left.
        m_iLastRow = e.RowIndex
        m_iLastClm = e.ColumnIndex
    End Sub
    ''' <summary>
    ''' Raises when the event of pressing(down) button triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdView.KeyDown
        ' KeyDn is raised for every key before the specific events. The row and column come from
        ' the selection and may be -1.
        RaiseEvent KeyDn(e)

        Dim iRowIdx As Integer = Me.SelectedIdx
        Dim iClmIdx As Integer = Me.SelectedClm
        Select Case e.KeyCode
            Case Keys.Enter
                RaiseEvent EnterClick(Me, iRowIdx, iClmIdx)

            Case Keys.Delete
                RaiseEvent DelKeyDn(Me, iRowIdx, iClmIdx)

            Case Keys.C
                ' Only the Control flag is tested, so Ctrl+Shift+C and Ctrl+Alt+C also raise
                ' KeyCtrlC.
                If e.Control Then
                    RaiseEvent KeyCtrlC(Me, iRowIdx, iClmIdx)
                End If

            Case Keys.V
                ' Only the Control flag is tested, so any Ctrl combination with V raises KeyCtrlV.
                If e.Control Then
                    RaiseEvent KeyCtrlV(Me, iRowIdx, iClmIdx)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Raises when the event of pressing mouse button down triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdView.MouseDown
        Dim oInfo As DataGridView.HitTestInfo = grdView.HitTest(e.X, e.Y)
        ' // Nothing MouseDown if the info is nothing(that is to say the point of click is charactors)
        If IsNothing(oInfo) Then Exit Sub

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Only the first press of a click raises RowMouseDown; the second press of a
                ' double click does not. RowIndex is -1 over the column header or empty space.
                If e.Clicks = 1 Then
                    RaiseEvent RowMouseDown(oInfo.RowIndex)
                End If
            Case Windows.Forms.MouseButtons.Right
                ' Both indexes are -1 when the click lands outside the cells.
                RaiseEvent RightClick(Me, oInfo.RowIndex, oInfo.ColumnIndex, e)
        End Select
    End Sub
    ''' <summary>
    ''' Raises when the event of double clicking mouse button triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdView.MouseDoubleClick
        Dim oInfo As DataGridView.HitTestInfo = grdView.HitTest(e.X, e.Y)
        ' // Nothing MouseDown if the info is nothing(that is to say the point of click is charactors)
        If IsNothing(oInfo) Then Exit Sub
        ' Only left double clicks raise DblClick. A click on a header passes -1 for that index.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        RaiseEvent DblClick(oInfo.RowIndex, oInfo.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Raises when the event of clicking the cell triggers
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub grdView_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdView.CellClick
        '// nothing to do if RelatedCelIdx is empty in DataGridView's CellClick.
        If e.RowIndex < 0 Then Exit Sub
        Dim bSelect As Boolean = False
        With Me.grdView
            ' For the grid with FullRowSelect mode,
            ' change the cetcher row index if it has already been selected.
            ' fire a grid event to stop
            If .SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
                If .SelectedRows.Count = 0 Then
                    ' // changing the row to next if no row is selected, because of the event occurs without select.
                    bSelect = True
                ElseIf .SelectedRows(0).Index <> e.RowIndex Then
                    ' // changing the row to next if the event occurs and another row is selected.
                    bSelect = True
                End If
            Else
                If .SelectedCells.Count = 0 Then
                    ' // changing the cell to next if no cell is selected, because of the event occurs without select.
                    bSelect = True
                ElseIf .SelectedCells(0).RowIndex <> e.RowIndex Then
                    ' // changing the cell to next if the event occurs and another row is selected.
                    bSelect = True
                End If
            End If
            ' The cell is reselected only when the click lands on a different row from the first
            ' selected one. Clicks inside the same row keep the selection the grid made.
            If bSelect = True Then
                ' A row header click has ColumnIndex -1, so SetCellSelected selects the whole row.
                Me.SetCellSelected(e.RowIndex, e.ColumnIndex)
            End If

            '// Select comboBox when a cell containing is clicked

            '// nothing to do in DataGrid's CellClick, because the cell isn't selectabled from ComboCell in DataGrid.
            If e.ColumnIndex < 0 Then GoTo FUNC_EXIT
            '// Selectabled only ComboCell
            If .Columns(e.ColumnIndex).GetType.Equals(GetType(TComGrdDefComboColumn)) = False Then GoTo FUNC_EXIT
            '// Nothing ReadOnly of Column.
            If .Columns(e.ColumnIndex).ReadOnly Then GoTo FUNC_EXIT
            '// Begin editing the cell
            If Not .BeginEdit(True) Then GoTo FUNC_EXIT

            ' to drop down ComboBox
            CType(.EditingControl, DataGridViewComboBoxEditingControl).DroppedDown = True


        End With
        ' The normal path ends here, after a writable combo cell has been put into edit mode with
        ' its list dropped down, so one click opens the list. FUNC_EXIT only marks the early exits
        ' for row headers, non-combo columns, read-only columns and a cell that does not enter edit
        ' mode.
        Return
FUNC_EXIT:
    End Sub
    ''' <summary>
    ''' Resizes the display of the grid
    ''' </summary>
    ''' <param name="sender">Class instance which fires the event</param>
    ''' <param name="e">Data related to this event</param>
    ''' <remarks></remarks>
    Private Sub CtlGrdDef_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The grid always fills the control. With exactly one column, that column's width follows
        ' the control width minus 20. Example: a 250-pixel control gives a 230-pixel column.
        Me.grdView.Size = Me.Size
        ' // adapt the width of the column when one clm
        If Me.ClmCnt = 1 Then Me.grdView.Columns(0).Width = Me.Width - 20
    End Sub
#End Region

#Region "life cycle"
    ''' <summary>
    ''' initializes the definition of the grid
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' InitializeComponent creates grdView, so it must run before anything below touches the
        ' grid.
        Me.InitializeComponent()

        'add any initialization after the InitializeComponent() call.
        Me.SetTextFont(CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.GRD_DEF))
        With Me.grdView
            ' Header visual styles are turned off so that header back colors from
            ' SetClmHeaderColor are drawn.
            .EnableHeadersVisualStyles = False
            ' // clear sample columns
            .Rows.Clear()
            .Columns.Clear()
            ' Row headers start hidden, so ClmWidth(-1) reads 0 until RowHeaderSelect shows them.
            .RowHeadersVisible = False
            .MultiSelect = True
            ' // set edit mode, Grid Default
            Me.GridEditMode = TComGrdDef.EGridEditMode.READ_ONLY
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LemonChiffon
        End With

        ' This is called last, after the grid is configured. In VB a derived class runs its field
        ' initializers and constructor body only after this constructor returns. An override must
        ' not depend on either.
        Me.pInitCtl()
    End Sub
#End Region

#Region "Interface"
    ''' <summary>
    ''' Defines attributes of list of tupples.
    ''' </summary>
    ''' <remarks></remarks>
    Interface DtList
        ''' <summary>
        ''' Gets the count of the tupples of list
        ''' </summary>
        ''' <remarks></remarks>
        ReadOnly Property Count() As Integer
        ''' <summary>
        ''' Gets the tupples of v_iIdx th
        ''' </summary>
        ''' <param name="v_iIdx">Index of the tupples</param>
        ''' <param name="v_colDataInfo">A list of data of all columns</param>
        ''' <remarks></remarks>
        Sub GetData(ByVal v_iIdx As Integer, ByVal v_colDataInfo As Util.CList)
    End Interface
#End Region

#Region "Define"
    ''' <summary>
    ''' Defines the edit mode of the cell
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECellEditMode
        TEXT   ' // text
        CHK    ' // checkmark
        SLCT    ' // selection
    End Enum
    ''' <summary>
    ''' Defines the edit mode of the grid
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EGridEditMode
        ''' <summary>Set grid's setting to read only. This is a default mode.</summary>
        ''' <remarks>ReadOnly = True, AllowUserToAddRows = False, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = True.</remarks>
        READ_ONLY
        ''' <summary>Set grid's setting to the selecting cell.</summary>
        ''' <remarks>ReadOnly = True, AllowUserToAddRows = False, SelectionMode = DataGridViewSelectionMode.CellSelect, MultiSelect = True.
        ''' Selected cell changes by [↑][↓][→][←] key</remarks>
        READ_ONLY_CELL
        ''' <summary>Set grid's setting to the value of cell editable. Adding new rows is also allowed.</summary>
        ''' <remarks>ReadOnly = False, AllowUserToAddRows = True, SelectionMode = DataGridViewSelectionMode.CellSelect, MultiSelect = False.
        ''' "*"column types(CheckBox, comboBox) is editable when a cell is selected. new rows can be add with moving the cell forward down.</remarks>
        FULL_EDITABLE
        ''' <summary>Set grid's setting to the value of cell editable. Adding new rows and deleting existing rows are prohibited.</summary>
        ''' <remarks>ReadOnly = False, AllowUserToAddRows = False, SelectionMode = DataGridViewSelectionMode.CellSelect, MultiSelect = False.
        ''' "*"column types(CheckBox, comboBox) is editable when a cell is selected. new rows can't be add with moving the cell forward down.</remarks>
        CELL_EDITABLE
    End Enum
#End Region

#Region "Event declear"
    ''' <summary>
    ''' Defines handler(delegate) of dbl-click event occured in the current grid
    ''' </summary>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub DblClickEventHandler(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of right-click event(push down and up) occured in the current grid
    ''' </summary>
    ''' <param name="v_oSender">current grid (v_sender, e)</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Public Delegate Sub RightClickEventHandler(ByVal v_oSender As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Defines handler(delegate) of down event occured in the the current grid
    ''' </summary>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub RowMouseDownEventHandler(ByVal v_iRowIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of cell-start-editing(before editing) event occured in the the current grid
    ''' </summary>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub CellEditStartEventHandler(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of cell-end-editing(editing done) event occured in the the current grid
    ''' </summary>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub CellEditEventHandler(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of cell-selecting(cell-selected) event occured in the the current grid
    ''' </summary>
    ''' <param name="v_grdList">current grid</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub CellSelectedEventHandler(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of cell-value-change event occured in the the current grid
    ''' </summary>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub CellChangedEventHandler(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of enter-click event occured in the the current grid
    ''' </summary>
    ''' <param name="v_grdList">current grid</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub EnterClickEventHandler(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of key-down event occured in the the current grid
    ''' </summary>
    ''' <param name="e">information of keyevent</param>
    ''' <remarks></remarks>
    Public Delegate Sub KeyDnEventHandler(ByVal e As System.Windows.Forms.KeyEventArgs)
    ''' <summary>
    ''' Defines handler(delegate) of deletekey-down event occured in the the current grid
    ''' </summary>
    ''' <param name="v_grdList">current grid</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub DelKeyDnEventHandler(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of ctrl+c event occured in the the current grid
    ''' </summary>
    ''' <param name="v_grdList">current grid</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub KeyCtrlCEventHandler(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
    ''' <summary>
    ''' Defines handler(delegate) of ctrl+v event occured in the the current grid
    ''' </summary>
    ''' <param name="v_grdList">current grid</param>
    ''' <param name="v_iRowIdx">row index of selecting cell</param>
    ''' <param name="v_iClmIdx">column index of selecting cell</param>
    ''' <remarks></remarks>
    Public Delegate Sub KeyCtrlVEventHandler(ByVal v_grdList As TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)

#End Region


End Class
