' Holds a table's layout as one width per column and one height per row, taking the row and column
' counts from the array lengths rather than storing them separately. The sizing methods resize or
' shrink those arrays in place. ZoomedSize and MakePercentClone instead build new CTblSize
' instances, scaled either to a target size or to percentage shares. ChkDiffByPercent runs
' MakePercentClone on both tables so that layouts of different absolute size can be compared by
' proportion. Both arrays start empty, so a caller sets the counts through SetRowClm or the ReSet
' methods before indexing any cell.
Imports System.Drawing
Imports Util

Namespace Mdl.Sb
    Public Class CTblSize
        Inherits CBaseElm

        Private m_iaCellWidth() As Integer = {}
        Public ReadOnly Property CellWidthAry() As Integer()
            Get
                Return m_iaCellWidth
            End Get
        End Property
        Private m_iaCellHeight() As Integer = {}
        Public ReadOnly Property CellHeightAry() As Integer()
            Get
                Return m_iaCellHeight
            End Get
        End Property

        Public ReadOnly Property RowCnt() As Integer
            Get
                Return m_iaCellHeight.Length
            End Get
        End Property

        Public ReadOnly Property ClmCnt() As Integer
            Get
                Return m_iaCellWidth.Length
            End Get
        End Property

        ''' <summary>
        ''' ReDim without Preserve replaces both arrays with zero-filled ones of the given lengths.
        ''' Passing 0 leaves an empty array.
        ''' </summary>
        Public Sub SetRowClm(v_iRow As Integer, v_iClm As Integer)
            ReDim m_iaCellWidth(v_iClm - 1)
            ReDim m_iaCellHeight(v_iRow - 1)
        End Sub
        Public Sub ReSetRowCnt(v_iCnt As Integer)
            Dim iaOldHeight() As Integer
            ' The ReDim below discards the old contents, so a copy of the heights is taken first
            ' and then passed, together with the new array, to CCommon.CopyIntAry.
            iaOldHeight = CCommon.CopyIntAry(m_iaCellHeight)
            ReDim m_iaCellHeight(v_iCnt - 1)
            CCommon.CopyIntAry(iaOldHeight, m_iaCellHeight)
        End Sub

        Public Sub ReSetClmCnt(v_iCnt As Integer)
            Dim iaOldWidth() As Integer
            iaOldWidth = CCommon.CopyIntAry(m_iaCellWidth)
            ReDim m_iaCellWidth(v_iCnt - 1)
            CCommon.CopyIntAry(iaOldWidth, m_iaCellWidth)
        End Sub

        Public Function GetTotalHeight() As Integer
            Dim iTotalHeight As Integer = 0
            For Each i As Integer In CellHeightAry
                iTotalHeight += i
            Next
            Return iTotalHeight
        End Function
        Public Function GetTotalWidth() As Integer
            Dim iTotalWidth As Integer = 0
            For Each i As Integer In CellWidthAry
                iTotalWidth += i
            Next
            Return iTotalWidth
        End Function
        ''' <summary>
        ''' The row indexes the heights and the column indexes the widths; either index out of range
        ''' throws.
        ''' </summary>
        Public Function GetCellSize(v_iRow As Integer, v_iClm As Integer) As Size
            Return New Size(CellWidthAry(v_iClm), CellHeightAry(v_iRow))
        End Function
        Public Function ZoomedSize(v_szNewSize As Size) As CTblSize
            ' Adding 1 to each total keeps the divisor nonzero for an empty or all-zero table, and
            ' it makes the scaled cells sum to slightly less than the target. For example, heights
            ' {10, 30} give a total of 41, and with a target height of 82 the new heights are
            ' 10*82/41 = 20 and 30*82/41 = 60.
            Dim iTotalHeight As Integer = GetTotalHeight() + 1, iTotalWidth As Integer = GetTotalWidth() + 1
            Dim recNewSize As New CTblSize
            With recNewSize
                ' The new instance starts with empty arrays, so its counts are set before the
                ' loops write into them.
                .ReSetRowCnt(CellHeightAry.Length)
                For iIdx As Integer = 0 To CellHeightAry.Length - 1
                    .CellHeightAry(iIdx) = CInt((CellHeightAry(iIdx) * v_szNewSize.Height) / iTotalHeight)
                Next
                .ReSetClmCnt(CellWidthAry.Length)
                For iIdx As Integer = 0 To CellWidthAry.Length - 1
                    .CellWidthAry(iIdx) = CInt((CellWidthAry(iIdx) * v_szNewSize.Width) / iTotalWidth)
                Next
            End With

            Return recNewSize
        End Function
        ''' <summary>
        ''' Shifts every later row down one slot, so heights {5, 6, 7} with v_iRow 1 become {5, 7}.
        ''' There must be at least one row, and v_iRow must lie between 0 and the last index.
        ''' </summary>
        Public Sub RemoveRow(v_iRow As Integer)
            Dim iaCopy() As Integer = CCommon.CopyIntAry(m_iaCellHeight)
            ReDim m_iaCellHeight(iaCopy.Length - 2)
            For i As Integer = 0 To v_iRow - 1
                m_iaCellHeight(i) = iaCopy(i)
            Next
            For i As Integer = v_iRow To m_iaCellHeight.Length - 1
                m_iaCellHeight(i) = iaCopy(i + 1)
            Next
        End Sub
        Public Sub RemoveClm(v_iClm As Integer)
            Dim iaCopy() As Integer = CCommon.CopyIntAry(m_iaCellWidth)
            ReDim m_iaCellWidth(iaCopy.Length - 2)
            For i As Integer = 0 To v_iClm - 1
                m_iaCellWidth(i) = iaCopy(i)
            Next
            For i As Integer = v_iClm To m_iaCellWidth.Length - 1
                m_iaCellWidth(i) = iaCopy(i + 1)
            Next
        End Sub

        Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
            CType(v_ndGroup, CXml.NodeTree).AddStrAryAsCommaAry(CCommon.IntAryToStrAry(m_iaCellWidth), "CELL_W_ARY", ",")
            CType(v_ndGroup, CXml.NodeTree).AddStrAryAsCommaAry(CCommon.IntAryToStrAry(m_iaCellHeight), "CELL_H_ARY", ",")
        End Sub
        Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
            With v_ndGroup
                ' The comma-joined children are read first. When they are absent, the per-node
                ' array children CELL_WIDTH_ARY and CELL_HEIGHT_ARY are read instead, so either
                ' form loads.
                If .ChildExists("CELL_W_ARY") Then
                    m_iaCellWidth = CCommon.StrAryToIntAry(.GetStrAryFromCommaAry("CELL_W_ARY", ","))
                Else
                    m_iaCellWidth = CCommon.StrAryToIntAry(.GetStrAryFromNodeAry("CELL_WIDTH_ARY"))
                End If
                If .ChildExists("CELL_H_ARY") Then
                    m_iaCellHeight = CCommon.StrAryToIntAry(.GetStrAryFromCommaAry("CELL_H_ARY", ","))
                Else
                    m_iaCellHeight = CCommon.StrAryToIntAry(.GetStrAryFromNodeAry("CELL_HEIGHT_ARY"))
                End If
            End With
        End Sub
        Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
            ' Only the two arrays are compared, and the argument must be a CTblSize.
            With CType(v_mdlData, CTblSize)
                If Not CCommon.ChkIntAryEqual(.m_iaCellWidth, m_iaCellWidth) Then Return True
                If Not CCommon.ChkIntAryEqual(.m_iaCellHeight, m_iaCellHeight) Then Return True
            End With
            Return False
        End Function
        ''' <summary>
        ''' Compares percentage shares with a tolerance of 2 points per cell. Widths {50, 50}
        ''' against {104, 96} give shares {50, 50} and {52, 48}; the gap of 2 is not above 2, so no
        ''' difference is reported. The loops use this table's counts, so the other table needs at
        ''' least as many rows and columns.
        ''' </summary>
        Public Function ChkDiffByPercent(v_recCmpTblSize As CTblSize) As Boolean
            Dim recPerThisSize As CTblSize = MakePercentClone()
            Dim recPerCmpSize As CTblSize = v_recCmpTblSize.MakePercentClone()

            For iClm As Integer = 0 To ClmCnt - 1
                If (Math.Abs(recPerThisSize.CellWidthAry(iClm) - recPerCmpSize.CellWidthAry(iClm))) > 2 Then
                    Return True
                End If
            Next
            For iRow As Integer = 0 To RowCnt - 1
                If (Math.Abs(recPerThisSize.CellHeightAry(iRow) - recPerCmpSize.CellHeightAry(iRow))) > 2 Then
                    Return True
                End If
            Next

            Return False
        End Function

        Public Function MakePercentClone() As CTblSize
            Dim recNewTblSize As New CTblSize
            recNewTblSize.SetRowClm(RowCnt, ClmCnt)
            Dim iTotalWidth As Integer = GetTotalWidth(), iTotalHeight As Integer = GetTotalHeight()
            For iClm As Integer = 0 To ClmCnt - 1
                ' The / operator divides as Double, so each share keeps its fraction until CInt
                ' rounds it; widths {1, 2} give 33 and 67. A zero total yields a non-finite
                ' quotient that CInt cannot convert, so each dimension needs a nonzero sum.
                recNewTblSize.CellWidthAry(iClm) = CInt(CellWidthAry(iClm) / iTotalWidth * 100)
            Next
            For iRow As Integer = 0 To RowCnt - 1
                recNewTblSize.CellHeightAry(iRow) = CInt(CellHeightAry(iRow) / iTotalHeight * 100)
            Next

            Return recNewTblSize
        End Function

        Public Overrides Sub Copy(v_mdlData As CBaseElm)
            ' Writes into the argument, assigning it the arrays that CCommon.CopyIntAry returns
            ' for this instance's widths and heights.
            With CType(v_mdlData, CTblSize)
                .m_iaCellWidth = CCommon.CopyIntAry(m_iaCellWidth)
                .m_iaCellHeight = CCommon.CopyIntAry(m_iaCellHeight)
            End With
        End Sub

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return New CTblSize
        End Function

        Public Overrides Sub SetMdlLink()
        End Sub
    End Class
End Namespace
