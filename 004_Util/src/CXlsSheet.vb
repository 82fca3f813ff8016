' Wraps one Excel worksheet through late-bound COM calls, giving string access to cells, cell and
' range formatting, merging, borders, and drawing of lines, text boxes and rectangles on the
' sheet's Shapes collection. Init must receive the worksheet before any other member is used, and
' Term passes it to CXls.ReleaseObj at the end. Single cells come from pCell and are released
' right after use. Multi-cell work goes through pSetRange, which stores the range in the shared
' field m_shtRange, and pReleaseRange, which releases it after the one assignment. A current row
' and column, set by MoveCell and cleared by Reset, is the default start for CurCell, SetAry and
' SetList.
Option Explicit On

Imports System.Drawing

'********************************************************************************
'	CXlsSheet.vb
'
'    Excel操作用クラス
'********************************************************************************

Public Class CXlsSheet
    ''' <summary>
    ''' Worksheet given to Init; every cell, range and shape access goes through it, so members
    ''' called before Init fail, except the Cell getter, which returns "" because pCell catches the
    ''' error.
    ''' </summary>
    Private m_shtSheet As Object ' worksheet

    ''' <summary>
    ''' Scratch range shared by every range method: pSetRange fills it and pReleaseRange releases
    ''' it, so each method must pair the two calls with no other range call in between.
    ''' </summary>
    Private m_shtRange As Object

    ''' <summary>
    ''' Current position used by CurCell, SetAry and SetList when no start is given. Excel's Cells
    ''' is 1-based, so with the initial 0 a CurCell read finds no cell and returns "" until MoveCell
    ''' or CurRow and CurClm set real values.
    ''' </summary>
    Private m_iCurRow As Integer = 0
    Private m_iCurClm As Integer = 0
'---------------------------------------------------------------------------------
'プロパティ定義
'---------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    'セルプロパティ
    Public Property CurCell() As String
        Get
            Return Me.Cell(Me.CurRow, Me.CurClm)
        End Get
        Set(ByVal value As String)
            Me.Cell(Me.CurRow, Me.CurClm) = value
        End Set
    End Property
    ''' <summary>
    ''' Forwards to the row and column indexer, so the empty-string and error rules below apply here
    ''' as well.
    ''' </summary>
    Default Public Property Cell(ByVal v_oCellPos As CCellPos) As String
        Get
            With (v_oCellPos)
                Return Me.Cell(.Row, .Clm)
            End With
        End Get
        Set(ByVal value As String)
            With (v_oCellPos)
                Me.Cell(.Row, .Clm) = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' Default indexer that the other writers all go through: the getter reads the cell's Value and
    ''' the setter writes it, and each call fetches a fresh cell from pCell and releases it before
    ''' returning.
    ''' </summary>
    Default Public Property Cell(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
        Get
            Dim pvarCell As Object
            pvarCell = pCell(v_iRow, v_iClm)
            If IsNothing(pvarCell) = False Then
                Dim v_sBuf As String
                ' Value may be a number or a date; the implicit conversion to String happens here,
                ' before the cell is released.
                v_sBuf = pvarCell.value
                CXls.ReleaseObj(pvarCell)
                Return v_sBuf
            Else
                ' Reached only when pCell caught an error, such as row or column 0.
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            Dim pvarCell As Object
            pvarCell = pCell(v_iRow, v_iClm)

            ' A Nothing value is written as "" so the cell is cleared, and any exception from the
            ' write is swallowed, so a failed write gives no sign to the caller.
            If (IsNothing(pvarCell) = False) Then
                Try
                    If IsNothing(value) Then
                        pvarCell.value = ""
                    Else
                        pvarCell.value = value
                    End If
                Catch ex As Exception

                End Try
                CXls.ReleaseObj(pvarCell)
            End If
        End Set
    End Property
    '-----------------------------------------------------------------------------
    '現在位置プロパティ
    Public Property CurRow() As Integer
        Get
            Return Me.m_iCurRow
        End Get
        Set(ByVal value As Integer)
            Me.m_iCurRow = value
        End Set
    End Property
    Public Property CurClm() As Integer
        Get
            Return Me.m_iCurClm
        End Get
        Set(ByVal value As Integer)
            Me.m_iCurClm = value
        End Set
    End Property
    '-----------------------------------------------------------------------------
    '文字
    Public Property FontBold(ByVal v_oPos As CCellPos) As Boolean
        Get
            Dim v_objCell As Object

            ' Unlike the Cell getter there is no check for Nothing, so a position pCell cannot
            ' resolve makes the Font access throw to the caller.
            v_objCell = pCell(v_oPos.Row, v_oPos.Clm)
            Dim v_svBold As Boolean
            v_svBold = v_objCell.Font.Bold
            CXls.ReleaseObj(v_objCell)

            Return v_svBold
        End Get
        Set(ByVal value As Boolean)
            Dim v_objCell As Object
            v_objCell = pCell(v_oPos.Row, v_oPos.Clm)
            v_objCell.Font.Bold = value
            CXls.ReleaseObj(v_objCell)
        End Set
    End Property
    ''' <summary>
    ''' Range form: pSetRange spans the two corner cells and the flag is read from or written to the
    ''' whole range at once.
    ''' </summary>
    Public Property FontBold(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos) As Boolean
        Get
            pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
            Dim v_svBold As Boolean
            v_svBold = m_shtRange.Font.Bold
            pReleaseRange()

            Return v_svBold
        End Get
        Set(ByVal value As Boolean)
            pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
            m_shtRange.Font.Bold = value
            pReleaseRange()
        End Set
    End Property
    '-----------------------------------------------------------------------------
    Public Property FontItalic(ByVal v_oPos As CCellPos) As Boolean
        Get
            Dim v_objCell As Object

            v_objCell = pCell(v_oPos.Row, v_oPos.Clm)
            Dim v_svItalic As Boolean
            v_svItalic = v_objCell.Font.Italic
            CXls.ReleaseObj(v_objCell)

            Return v_svItalic
        End Get
        Set(ByVal value As Boolean)
            Dim v_objCell As Object
            v_objCell = pCell(v_oPos.Row, v_oPos.Clm)
            v_objCell.Font.Italic = value
            CXls.ReleaseObj(v_objCell)
        End Set
    End Property
    Public Property FontItalic(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos) As Boolean
        Get
            pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
            Dim v_svItalic As Boolean
            v_svItalic = m_shtRange.Font.Italic
            pReleaseRange()

            Return v_svItalic
        End Get
        Set(ByVal value As Boolean)
            pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
            m_shtRange.Font.Italic = value
            pReleaseRange()
        End Set
    End Property
    '********************************************************************************
    '	Reset

    '	RowCol 初期化

    '	Parameter
    '		(none)

    '	Return
    '		(none)

    '********************************************************************************
    Public Sub Reset()
        ' Returns the position to its initial 0, 0, which is not a valid Excel cell, so MoveCell
        ' must follow before CurCell is used.
        Me.m_iCurRow = 0
        Me.m_iCurClm = 0
    End Sub
    '********************************************************************************
    '	Init

    '	初期処理

    '	Parameter
    '		v_oXlsSheet  :シートオブジェクト

    '	Return
    '		(none)

    '********************************************************************************
    Public Sub Init(ByVal v_oXlsSheet As Object)
        ' Only stores the reference; nothing is read from the sheet until a member is used.
        m_shtSheet = v_oXlsSheet
    End Sub
    '********************************************************************************
    '	Term

    '	終期処理

    '	Parameter
    '		none

    '	Return
    '		(none)

    '********************************************************************************
    Public Sub Term()
        ' Passes the sheet to CXls.ReleaseObj; members used after this work on the released
        ' reference.
        CXls.ReleaseObj(m_shtSheet)
    End Sub
    '********************************************************************************
    '   セル　整列
    '********************************************************************************
    Public Enum EAlignment
        'xlLeft 	-4131 	Left.  xlCellTypeComments 	-4144 	Cells containing notes. 
        'xlRight 	-4152 	Right.  xlCellTypeConstants 	2 	Cells containing constants. 
        'xlTop 	-4160 	Top.  xlCellTypeFormulas 	-4123 	Cells containing formulas. 
        'xlBottom 	-4107 	Bottom.  xlCellTypeLastCell 	11 	The last cell in the range. 
        'xlCenter 	-4108

        ALIGN_LEFT = -4131
        ALIGN_RIGHT = -4152
        ALIGN_TOP = -4160
        ALIGN_BOTTOM = -4107
        ALIGN_CENTER = -4108
    End Enum
    ''' <summary>
    ''' Sets both alignments in one call, e.g. ALIGN_CENTER, ALIGN_CENTER centers the text both
    ''' ways; the values are passed to Excel unchanged.
    ''' </summary>
    Public Sub SetCellAlign(ByVal v_oPos As CCellPos,
                            ByVal v_eHAlign As EAlignment, ByVal v_eVAlign As EAlignment)

        Dim pvarCell As Object
        pvarCell = pCell(v_oPos.Row, v_oPos.Clm)

        pvarCell.HorizontalAlignment = v_eHAlign
        pvarCell.VerticalAlignment = v_eVAlign

        CXls.ReleaseObj(pvarCell)
    End Sub
    '********************************************************************************
    '   セル　整列
    '********************************************************************************
    Public Sub SetCellAlign(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos,
                            ByVal v_eHAlign As EAlignment, ByVal v_eVAlign As EAlignment)

        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)

        m_shtRange.HorizontalAlignment = v_eHAlign
        m_shtRange.VerticalAlignment = v_eVAlign

        pReleaseRange()
    End Sub
    '********************************************************************************
    '   セル　色
    '********************************************************************************
    Public Enum EColorIdx
        'Value 	Description
        'xlColorIndexAutomatic 	Manual formatting.  
        'xlColorIndexNone 	No formatting. 
        'Integer Value 	Specific color index value, see below.
        DEF_COLOR = 0
        BLUE = 32
        LIGHT_BLUE = 34
        LIGHT_GREEN = 35
        LIGHT_PURPLE = 39
        GOLD = 44
        ORANGE = 45
    End Enum
    ''' <summary>
    ''' ColorIndex selects an entry in the workbook's colour palette, not an RGB value, so EColorIdx
    ''' holds palette indices.
    ''' </summary>
    Public Sub SetCellColor(ByVal v_oPos As CCellPos, ByVal v_eColorIdx As EColorIdx)

        Dim pvarCell As Object

        pvarCell = pCell(v_oPos.Row, v_oPos.Clm)
        pvarCell.Interior.ColorIndex = v_eColorIdx
        CXls.ReleaseObj(pvarCell)
    End Sub
    '********************************************************************************
    '   セル範囲　色
    '********************************************************************************
    Public Sub SetCellColor(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos, ByVal v_eColorIdx As EColorIdx)
        ' Same as the single-cell form but fills every cell of the rectangle between the two
        ' corners in one COM call.
        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
        m_shtRange.Interior.ColorIndex = v_eColorIdx
        pReleaseRange()
    End Sub
    ''' <summary>
    ''' Changes the text colour of the range through the same palette index as SetCellColor.
    ''' </summary>
    Public Sub SetFontColor(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos, ByVal v_eColorIdx As EColorIdx)
        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
        m_shtRange.Font.ColorIndex = v_eColorIdx
        pReleaseRange()
    End Sub
    '********************************************************************************
    '   セル　縮小
    '********************************************************************************
    Public Sub SetCellShrink(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos, ByVal v_bShrink As Boolean)
        ' Turns Excel's shrink-to-fit on or off for every cell in the range.
        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
        m_shtRange.ShrinkToFit = v_bShrink
        pReleaseRange()
    End Sub
    '********************************************************************************
    '   セル　範囲　高さ
    '********************************************************************************
    Public Sub SetCellHeight(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos, ByVal v_iHeight As Integer)
        ' RowHeight is set on the range, so every row it covers gets the same height in points.
        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
        m_shtRange.RowHeight = v_iHeight
        pReleaseRange()
    End Sub
    '********************************************************************************
    '   セル　範囲　幅
    '********************************************************************************
    Public Sub SetCellWidth(ByVal v_oPosFr As CCellPos, ByVal v_oPosTo As CCellPos, ByVal v_iWidth As Integer)
        ' ColumnWidth is in Excel's character-width units, not points, and applies to every column
        ' in the range.
        pSetRange(v_oPosFr.Row, v_oPosFr.Clm, v_oPosTo.Row, v_oPosTo.Clm)
        m_shtRange.ColumnWidth = v_iWidth
        pReleaseRange()
    End Sub


    '********************************************************************************
    '	CxlsMoveCell

    '	Cursor 移動

    '	Parameter
    '		v_iRowIdx   :OUT 行
    '		v_iClmIdx   :OUT 列


    '	Return
    '		(none)

    '********************************************************************************
    Public Sub MoveCell(ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer)
        ' Only moves the stored cursor; the sheet itself is not touched and the active cell does
        ' not change.
        Me.m_iCurRow = v_iRowIdx
        Me.m_iCurClm = v_iClmIdx
    End Sub
'---------------------------------------------------------------------------------'SetAry
    Public Sub SetAry(ByVal v_saAry As String())
        SetAry(v_saAry, Me.CurRow, Me.CurClm)
    End Sub
    Public Sub SetAry(ByVal v_saAry As String(), ByVal v_posStartPos As CCellPos)
        SetAry(v_saAry, v_posStartPos.Row, v_posStartPos.Clm)
    End Sub
    ''' <summary>
    ''' Writes one element per cell rightwards from the start, e.g. {"a","b","c"} at row 2, column 3
    ''' fills columns 3, 4 and 5 of row 2. Each element is a separate Cell write, and an empty array
    ''' writes nothing.
    ''' </summary>
    Public Sub SetAry(ByVal v_saAry As String(), ByVal v_iRowFr As Integer, ByVal v_iClmFr As Integer)
        Dim v_iIdx As Integer

        For v_iIdx = 0 To v_saAry.Length - 1 'IGNORE:ARY0
            Me.Cell(v_iRowFr, v_iClmFr + v_iIdx) = v_saAry(v_iIdx)
        Next
    End Sub
    '---------------------------------------------------------------------------------
    Public Sub SetAryForVertical(ByVal v_saAry As String(), ByVal v_posStartPos As CCellPos)
        SetAryForVertical(v_saAry, v_posStartPos.Row, v_posStartPos.Clm)
    End Sub
    ''' <summary>
    ''' Same as SetAry but moves down a row per element, e.g. three elements at row 2, column 3 fill
    ''' rows 2 to 4 of column 3.
    ''' </summary>
    Public Sub SetAryForVertical(ByVal v_saAry As String(), ByVal v_iRowFr As Integer, ByVal v_iClmFr As Integer)
        Dim v_iIdx As Integer

        For v_iIdx = 0 To v_saAry.Length - 1 'IGNORE:ARY0
            Me.Cell(v_iRowFr + v_iIdx, v_iClmFr) = v_saAry(v_iIdx)
        Next
    End Sub

    '********************************************************************************
    '	SetList

    '	配列（Stringのリスト）　セット

    '	Parameter
    '		v_lstList	:LIST 配列
    '		v_iRowFr	:LIST 行
    '		v_iClmFr	:LIST 列

    '	Return
    '		(none)

    '********************************************************************************
    '---------------------------------------------------------------------------------'SetList
    Public Sub SetList(ByVal v_lstList As CList)
        SetList(v_lstList, Me.CurRow, Me.CurClm)
    End Sub
    Public Sub SetList(ByVal v_lstList As CList, ByVal v_posStartPos As CCellPos)
        With v_posStartPos
            SetList(v_lstList, .Row, .Clm)
        End With
    End Sub
    '---------------------------------------------------------------------------------
    Public Sub SetListForVertical(ByVal v_lstList As CList, ByVal v_posStartPos As CCellPos)
        Dim v_iIdx As Integer
        Dim v_iRow As Integer
        Dim v_iClm As Integer

        With v_posStartPos
            v_iRow = .Row
            v_iClm = .Clm

            With v_lstList
                ' Each item is converted with CStr and written one row lower than the last,
                ' starting at the given cell.
                For v_iIdx = 0 To .Count - 1
                    Me.Cell(v_iRow + v_iIdx, v_iClm) = CStr(.Item(v_iIdx))
                Next
            End With
        End With
    End Sub
    '---------------------------------------------------------------------------------
    Public Sub SetList(ByVal v_lstList As CList, ByVal v_iRowFr As Integer)
        ' Row-only form: the column comes from the current cursor column.
        SetList(v_lstList, v_iRowFr, Me.CurClm)
    End Sub
    Public Sub SetList(ByVal v_lstList As CList, ByVal v_iRowFr As Integer, ByVal v_iClmFr As Integer)
        Dim v_iIdx As Integer
        Dim v_sBuf As String

        With v_lstList
            ' Items go rightwards from the start, one per column, each converted with CStr before
            ' the Cell write.
            For v_iIdx = 0 To .Count - 1
                v_sBuf = CStr(.Item(v_iIdx))
                Me.Cell(v_iRowFr, v_iClmFr + v_iIdx) = v_sBuf
            Next
        End With
    End Sub
    '********************************************************************************
    '   罫線(格子) セット (レコードセットから書く時用)
    '********************************************************************************
    Public Sub SetGridLine(ByVal v_iRowFr As Integer, ByVal v_iClmFr As Integer, ByVal v_iRowTo As Integer, ByVal v_iClmTo As Integer)
        ' Borders without an index covers the outer edges and inner lines together, which is what
        ' gives the grid look.
        pSetRange(v_iRowFr, v_iClmFr, v_iRowTo, v_iClmTo)
        m_shtRange.Borders.LineStyle = True
        pReleaseRange()
    End Sub
    Public Sub SetGridLine(ByVal v_posCellFr As CCellPos, ByVal v_posCellTo As CCellPos)
        SetGridLine(v_posCellFr.Row, v_posCellFr.Clm, v_posCellTo.Row, v_posCellTo.Clm)
    End Sub
    Public Sub SetGridLine(ByVal v_posCellFr As CCellPos, ByVal v_iRowLen As Integer, ByVal v_iClmLen As Integer)
        ' Only a zero length skips the call; otherwise the end cell is start plus length minus
        ' one, e.g. start row 3, column 2 with 4 rows and 5 columns draws over rows 3 to 6 and
        ' columns 2 to 6.
        If v_iRowLen = 0 Or v_iClmLen = 0 Then
        Else
            With v_posCellFr
                SetGridLine(.Row, .Clm, .Row + v_iRowLen - 1, .Clm + v_iClmLen - 1)
            End With
        End If
    End Sub

    '********************************************************************************
    '   罫線(外枠) セット (レコードセットから書く時用)
    '********************************************************************************
    Public Enum ELineStyle
        '定数 	説明 
        'xlLineStyleNone 	Does not assign a line style.  
        'xlContinuous 	A single line. 
        'xlDash 	Dashed line
        'xlDashDot 	Alternating dashes and dots
        'xlDashDotDot 	Alternating dashes and double dots.
        'xlDot 	Dotted line.
        'xlDouble 	Double line.
        'xlLineStyle 	Same as xlContinuous.  Compatibility only.

        CONTINUOUS = 1
        DASH = -4115
        DASH_DOT = 4
        DASH_DOTDOT = 5
        DOT = -4118
        DOUBLE_LINE = -4119
    End Enum
    Public Enum EBorderWeight
        '名前 	値 	説明 
        'xlHairline 	1 	Thin border 
        'xlThin 	2 	Thin border 
        'xlMedium 	-4138 	Medium border 
        'xlThick 	4 	Thick border 

        HAIRLINE = 1
        THIN = 2
        MEDIUM = -4138
        THICK = 4
    End Enum
    Public Sub SetOutLine(ByVal v_iRowFr As Integer, ByVal v_iClmFr As Integer,
                          ByVal v_iRowTo As Integer, ByVal v_iClmTo As Integer)
        pSetRange(v_iRowFr, v_iClmFr, v_iRowTo, v_iClmTo)
        ' BorderAround draws only the outer edge of the range, as a continuous thin line, leaving
        ' inner cells without lines.
        m_shtRange.BorderAround(ELineStyle.CONTINUOUS, EBorderWeight.THIN)
        pReleaseRange()
    End Sub
    '---------------------------------------------------------------------------------
    Public Sub SetOutLine(ByVal v_posCellFr As CCellPos, ByVal v_posCellTo As CCellPos)
        SetOutLine(v_posCellFr.Row, v_posCellFr.Clm, v_posCellTo.Row, v_posCellTo.Clm)
    End Sub
    Public Sub SetOutLine(ByVal v_posCellFr As CCellPos, ByVal v_iRowLen As Integer, ByVal v_iClmLen As Integer)
        ' Same length rule as SetGridLine: zero in either direction draws nothing, e.g. 2 rows by
        ' 3 columns from row 5, column 1 frames rows 5 to 6 and columns 1 to 3.
        If v_iRowLen = 0 Or v_iClmLen = 0 Then
        Else
            With v_posCellFr
                SetOutLine(.Row, .Clm, .Row + v_iRowLen - 1, .Clm + v_iClmLen - 1)
            End With
        End If
    End Sub
    '********************************************************************************
    '   セル　結合
    '********************************************************************************
    Public Sub MargeCells(ByVal v_oStartPos As CCellPos, ByVal v_iRowLen As Integer, ByVal v_iClmLen As Integer)

        ' Zero rows or columns skip the merge here; the row and column overload below has no such
        ' check.
        If v_iRowLen = 0 Or v_iClmLen = 0 Then
        Else
            MargeCells(v_oStartPos.Row, v_oStartPos.Clm, v_iRowLen, v_iClmLen)
        End If
    End Sub
    '---------------------------------------------------------------------------------'MargeCells
    Public Sub MargeCells(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_iRowCnt As Integer, ByVal v_iClmCnt As Integer)
        ' Counts become an end cell, e.g. row 5, column 2 with 2 rows and 3 columns merges rows 5
        ' to 6 and columns 2 to 4 into one cell.
        pSetRange(v_iRow, v_iClm, v_iRow + v_iRowCnt - 1, v_iClm + v_iClmCnt - 1)
        m_shtRange.MergeCells = True
        pReleaseRange()
    End Sub

    '********************************************************************************
    '   セル　横方向結合（行ごと）
    '********************************************************************************
    Public Sub MargeCellsHrizontal(ByVal v_oStartPos As CCellPos, ByVal v_iRowCnt As Integer, ByVal v_iClmCnt As Integer)
        Dim posStart As CCellPos

        ' Merges one row at a time, then steps the position down with MoveDown, so 3 rows by 4
        ' columns gives three separate 1-by-4 merged cells rather than one block. A row count of 0
        ' runs no loop, and a column count of 0 is skipped by MargeCells.
        posStart = v_oStartPos.Clone
        For i As Integer = 0 To (v_iRowCnt - 1)
            MargeCells(posStart, 1, v_iClmCnt)
            posStart.MoveDown()
        Next
    End Sub

    '********************************************************************************
    '   セル　結合解除（エクセル9以上）
    '********************************************************************************
    Public Sub MergeCellsReleased(ByVal v_sStartRow As Single, ByVal v_sStartClm As Single,
                                  ByVal v_sCountRow As Single, ByVal v_sCountClm As Single)

        ' The end cell is start plus count minus one, so start row 3 with
        ' count 2 unmerges rows 3 to 4. CInt rounds the Single arguments half to even, so 2.5
        ' becomes 2.
        pSetRange(CInt(v_sStartRow), CInt(v_sStartClm), CInt(v_sStartRow + v_sCountRow - 1), CInt(v_sStartClm + v_sCountClm - 1))
        m_shtRange.MergeCells = False
        pReleaseRange()
    End Sub

    '********************************************************************************
    '   セル領域取得
    '********************************************************************************
    Public Function GetCellArea(ByVal v_oPos As Util.CCellPos) As System.Drawing.Rectangle
        Return GetCellArea(v_oPos.Row, v_oPos.Clm)
    End Function
    ''' <summary>
    ''' Reads the cell's Left, Top, Width and Height in points from the sheet's top-left corner.
    ''' Rectangle holds Integers, so each value is rounded when assigned, e.g. Left 48.75 becomes
    ''' 49.
    ''' </summary>
    Public Function GetCellArea(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As System.Drawing.Rectangle
        Dim pvarCell As Object
        Dim prc As System.Drawing.Rectangle

        pvarCell = pCell(v_iRow, v_iClm)
        prc.X = pvarCell.Left
        prc.Y = pvarCell.Top
        prc.Width = pvarCell.Width
        prc.Height = pvarCell.Height

        CXls.ReleaseObj(pvarCell)

        Return prc
    End Function

    '********************************************************************************
    '   ( X, Y )位置のセル位置
    '********************************************************************************
    Public Function ChangePntToCell(ByVal v_pnfPnt As System.Drawing.PointF) As CCellPos
        ' Each axis is resolved on its own, so either Clm or Row can come back as -1 while the
        ' other is valid.
        Return New CCellPos With {
            .Clm = ChangeXtoClm(v_pnfPnt.X),
            .Row = ChangeYtoRow(v_pnfPnt.Y)}
    End Function

    '---------------------------------------------------------------------------------
    'IGNORE -1:ERR
    Public Function ChangeXtoClm(ByVal v_fltX As Single) As Integer
        ' Pixels at 96 per inch become points at 72 per inch, e.g. 192 pixels becomes 144 points,
        ' the unit of a cell's Left.
        v_fltX = v_fltX * 72 / 96       '画素値→inch→p
        Dim v_iMinClm, v_iMaxClm, v_iClm As Integer
        Dim v_prc As System.Drawing.Rectangle

        v_iMinClm = 0
        v_iMaxClm = 0
        ' Coarse scan over columns 1, 11, 21 up to 251 in row 1, stopping at the first whose left
        ' edge lies past x, so the target column is in the ten before it.
        For v_iClm = 1 To 256 Step 10               '10列刻みで該当範囲の最初のcolumn値を求める
            v_prc = GetCellArea(1, v_iClm)
            If v_prc.Left > v_fltX Then
                v_iMinClm = v_iClm - 10
                v_iMaxClm = v_iClm
                Exit For
            End If
        Next
        ' If column 1 already starts past x the minimum is -9, and if no left edge up to column
        ' 251 passes x it stays 0. Both cases return -1.
        If v_iMinClm < 1 Then
            Return -1
        Else
            ' Fine scan: with the coarse hit at column 21 this checks columns 11 to 21 and returns
            ' the one before the first whose left edge passes x, i.e. the column containing x.
            For v_iClm = v_iMinClm To v_iMaxClm                             '範囲内で一番細かいcolumn値を求める
                If GetCellArea(1, v_iClm).Left > v_fltX Then
                    Return v_iClm - 1
                End If
            Next
        End If
        Return -1
    End Function
    '---------------------------------------------------------------------------------
    Public Function ChangeYtoRow(ByVal v_fltY As Single) As Integer
        Dim v_iMinRow, v_iMaxRow, v_iRow As Integer
        Dim v_prc As System.Drawing.Rectangle
        v_iMinRow = 0
        v_iMaxRow = 0
        ' Coarse scan over rows 1, 101, 201 up to 65501; if row 201 is the first whose top lies
        ' past y, the fine scan covers rows 101 to 201.
        For v_iRow = 1 To 65535 Step 100               '最初のROWを100分割した最初のROW値を求める
            v_prc = GetCellArea(v_iRow, 1)
            If v_prc.Top > v_fltY Then
                v_iMinRow = v_iRow - 100
                v_iMaxRow = v_iRow
                Exit For
            End If
        Next
        ' A first row already below y, or no top past y up to row 65501, leaves the minimum under
        ' 1 and returns -1.
        If v_iMinRow < 1 Then
            Return -1
        Else
            For v_iRow = v_iMinRow To v_iMaxRow                             '100分割した一番細かい ROW値を求める
                If GetCellArea(v_iRow, 1).Top > v_fltY Then
                    Return v_iRow - 1
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' The sheet's Shapes collection; each drawing method takes it, makes one Add call and releases
    ''' it straight away.
    ''' </summary>
    Protected ReadOnly Property pItems() As Object
        Get
            Return m_shtSheet.Shapes
        End Get
    End Property

    ''' <summary>
    ''' The sheet is selected first because Excel only lets a cell be selected on the active sheet;
    ''' Paste then puts the clipboard at that cell. Any error is swallowed, so a failed paste gives
    ''' no sign to the caller.
    ''' </summary>
    Public Sub PasteFromClipboard(ByVal v_iRow As Integer, ByVal v_iClm As Integer)

        Try
            SelectSheet()
            '現レコードから 書く
            m_shtSheet.Cells(v_iRow, v_iClm).select()
            '貼り付け
            m_shtSheet.Paste()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SelectSheet()
        Try
            ' Errors from Select are swallowed, so callers cannot tell whether the sheet became
            ' active.
            m_shtSheet.select()

        Catch ex As Exception
        End Try
    End Sub

    '矢印書く
    Private Enum MsoAutoShapeType
        ST_RECTANGLE = 1  '矩形 (四角)
        ST_ROUND_RECTANGLE = 5  '四角 (角丸)
        ST_OVAL = 9   '楕円
    End Enum
    ''' <summary>
    ''' Draws a straight line with an arrowhead at the To end only. v_oColor is an RGB value and
    ''' v_oWeight the line weight; the Shapes collection is released as soon as the line exists, and
    ''' the line after it is styled.
    ''' </summary>
    Public Sub ImgArrow(ByVal v_pnfPosFr As System.Drawing.PointF,
                        ByVal v_pnfPosTo As System.Drawing.PointF,
                        ByVal v_oColor As Integer,
                        ByVal v_oWeight As Integer)

        '矢印
        Dim v_objArrow As Object

        Dim v_objItems As Object = pItems
        ' Coordinates are passed to AddLine as given, measured in points from the sheet's
        ' top-left, the same unit GetCellArea returns.
        v_objArrow = v_objItems.AddLine(v_pnfPosFr.X, v_pnfPosFr.Y, v_pnfPosTo.X, v_pnfPosTo.Y)
        CXls.ReleaseObj(v_objItems)
        With v_objArrow.Line
            .ForeColor.RGB = v_oColor
            .EndArrowheadStyle = ArrowheadStyle.ARW_STEALTH
            .EndArrowheadLength = ArrowHeadLength.ARW_LONG
            .EndArrowheadWidth = ArrowHeadWidth.ARW_WIDE
            .Weight = v_oWeight
        End With
        CXls.ReleaseObj(v_objArrow)
    End Sub
    'テキストボックス態
    Public Enum ETextBoxKind
        BLOCK_WITH_ARROW
        RECTANGLE
        SMALL_RECTANGLE
        RECT_WITH_LINE
        ROUNDED_RECT
        CODE_TEXT
        '黒字
    End Enum
    ''' <summary>
    ''' Always adds a horizontal text box at the given area, puts the text in it, then styles it by
    ''' kind. v_iColor is used only by RECTANGLE, SMALL_RECTANGLE, RECT_WITH_LINE and ROUNDED_RECT,
    ''' as fill or outline colour.
    ''' </summary>
    Public Sub ImgTextBox(ByVal v_rcfArea As System.Drawing.RectangleF,
                          ByVal v_eTextBoxKind As ETextBoxKind,
                          ByVal v_sMsg As String,
                          ByVal v_iColor As Integer)

        'テキストボックスに文字を書き、種類に応じて枠・背景を設定
        Dim v_objTextBox, v_objMsg As Object

        Dim v_objItems As Object = pItems
        v_objTextBox = v_objItems.AddTextbox(TextOrientation.TXT_HORIZONTAL,
                                            v_rcfArea.X, v_rcfArea.Y, v_rcfArea.Width, v_rcfArea.Height)
        CXls.ReleaseObj(v_objItems)

        v_objMsg = v_objTextBox.TextFrame.Characters
        v_objMsg.Text = v_sMsg

        ' Visible uses Office's tri-state values: 0 hides the fill or outline and -1 shows it.
        ' Kinds that set no fill or line keep Excel's defaults for a new text box.
        Select Case v_eTextBoxKind
            Case ETextBoxKind.BLOCK_WITH_ARROW
                v_objMsg.Font.Size = 8
                ' AutoSize lets the box grow or shrink to its text, so the given width and height
                ' only place it.
                v_objTextBox.TextFrame.AutoSize = True      'ワード枠に併せて種類変更
                v_objTextBox.Fill.Visible = 0               '　　　　　　背景色　　　　なし
                v_objTextBox.Line.Visible = 0               '外線　　　　　　　　　　　なし
            Case ETextBoxKind.RECTANGLE
                v_objMsg.Font.Size = 9
                v_objTextBox.Fill.ForeColor.RGB = v_iColor  '背景色RGB
                v_objTextBox.Fill.Transparency = 0.2        '背景色透明度・・・大きい程薄い（0～1）
                v_objTextBox.Line.ForeColor.RGB = 55        '外枠色RGB
                v_objTextBox.Line.Weight = 1.5
            Case ETextBoxKind.SMALL_RECTANGLE
                v_objMsg.Font.Size = 8
                v_objTextBox.Fill.Visible = 0               '　　　　　　背景色　　　　なし
                v_objTextBox.Line.ForeColor.RGB = v_iColor  '外枠色RGB
                v_objTextBox.Line.Weight = 1.5
            Case ETextBoxKind.RECT_WITH_LINE
                v_objMsg.Font.Size = 9
                v_objTextBox.Fill.ForeColor.RGB = v_iColor
                v_objTextBox.Line.ForeColor.RGB = 55
                v_objTextBox.Fill.Transparency = 0.8
                v_objTextBox.Line.Visible = 0
            Case ETextBoxKind.ROUNDED_RECT
                v_objMsg.Font.Size = 9
                v_objTextBox.Fill.ForeColor.RGB = v_iColor
                v_objTextBox.Line.Weight = 1.5
            Case ETextBoxKind.CODE_TEXT
                v_objMsg.Font.Size = 8
                v_objTextBox.TextFrame.AutoSize = True      'ワード枠に併せて種類変更
                v_objTextBox.Fill.Visible = 0               '　　　　　　背景色　　　　なし
                v_objTextBox.Line.Visible = -1               '外線　　　　　　　　　　　あり
        End Select

        ' Both the text box and its Characters object are released, the box first.
        CXls.ReleaseObj(v_objTextBox)
        CXls.ReleaseObj(v_objMsg)

    End Sub

    Private Enum TextOrientation
        TXT_HORIZONTAL = 1  '	縦方向に拡張しない　横文字
        TXT_UPWARD = 2      '	下から上に拡張　角度のついた文字
        TXT_DOWNWARD = 3    '	上から下に拡張　角度のついた文字
        TXT_VERTICAL = 5    '	文字を90度回転 縦向き文字
    End Enum
    '長方形書く
    Private Enum ArrowheadStyle
        ARW_NONE = 1
        ARW_TRIANGLE = 2
        ARW_OPEN = 3
        ARW_STEALTH = 4
        ARW_DIAMOND = 5
        ARW_OVAL = 6
    End Enum
    Private Enum ArrowHeadLength
        ARW_SHORT = 1
        ARW_MEDIUM = 2
        ARW_LONG = 3
    End Enum
    Private Enum ArrowHeadWidth
        ARW_NARROW = 1
        ARW_MEDIUM = 2
        ARW_WIDE = 3
    End Enum
    ''' <summary>
    ''' 枠だけの矩形
    ''' </summary>
    ''' <param name="v_rcfArea">領域</param>
    ''' <param name="v_fltLineWidth">幅</param>
    ''' <remarks></remarks>
    Public Sub SetLineRect(ByVal v_rcfArea As System.Drawing.RectangleF, ByVal v_fltLineWidth As Single)

        Dim v_objRect As Object

        Dim v_objItems As Object = pItems
        ' A rectangle AutoShape with its fill hidden, so only the outline is drawn, with
        ' v_fltLineWidth as the line weight in points.
        v_objRect = v_objItems.AddShape(MsoAutoShapeType.ST_RECTANGLE,
                                         v_rcfArea.X, v_rcfArea.Y, v_rcfArea.Width, v_rcfArea.Height)
        CXls.ReleaseObj(v_objItems)

        With v_objRect
            .Fill.Visible = 0
            .Line.Weight = v_fltLineWidth
        End With

        CXls.ReleaseObj(v_objRect)
    End Sub

    ''' <summary>
    ''' Returns the cell object or Nothing when Cells throws, e.g. for row or column 0. Every caller
    ''' owns the result and releases it with CXls.ReleaseObj.
    ''' </summary>
    Protected ReadOnly Property pCell(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        Get
            Dim pvarCell As Object
            Try

                pvarCell = m_shtSheet.Cells(v_iRow, v_iClm)
                Return pvarCell
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Range(begin, end) spans the rectangle between the two cells, so the corner order does not
    ''' matter; the two corner cells are released once the range holds its own reference.
    ''' </summary>
    Private Sub pSetRange(ByVal v_iBeginRow As Integer, ByVal v_iBeginClm As Integer, ByVal v_iEndRow As Integer, ByVal v_iEndClm As Integer)
        Dim v_svBeginCell, v_svEndCell As Object
        With m_shtSheet
            v_svBeginCell = .Cells(v_iBeginRow, v_iBeginClm)
            v_svEndCell = .Cells(v_iEndRow, v_iEndClm)

            m_shtRange = .Range(v_svBeginCell, v_svEndCell)

            CXls.ReleaseObj(v_svBeginCell)
            CXls.ReleaseObj(v_svEndCell)
        End With
    End Sub
    ''' <summary>
    ''' Releases the scratch range left by pSetRange; the field keeps its reference afterwards, and
    ''' the next pSetRange call replaces it.
    ''' </summary>
    Private Sub pReleaseRange()
        If m_shtRange Is Nothing Then
        Else
            CXls.ReleaseObj(m_shtRange)
        End If
    End Sub
End Class
