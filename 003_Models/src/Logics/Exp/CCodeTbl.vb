' Defines rule tables in which each row is a pattern and each column is a target, plus a small
' item factory for a sequence box view. CCodeTblBase declares the table contract. CCodeTblStr
' stores every cell as a string in a CStrTbl and forwards each row or column edit to it.
' CCodeTblSetting keeps a target string for each column, and CCodeTblTargetCond keeps a
' CActionCond for each column. Each of these two overrides a column edit by calling the base first
' and then mirroring the edit, so the targets keep the same count and order as the table's
' columns. Search, replace, value-group rewrite, XML save and load, copy and diff all handle the
' base cells first and then the targets.
Imports System.Drawing

Namespace Logics.Exp
    ''' <summary>
    ''' Box-view factory: new blocks are CItemAction and new arrows are CItemConnector, and it
    ''' refuses connectors that are not linked at both ends.
    ''' </summary>
    Public Class CSeqItemCreator
        Inherits CComBoxviewMakeItem

        Sub New()
        End Sub
        ''' <summary>
        ''' The public entry returns the same connector the protected factory builds, so outside
        ''' callers also get a CItemConnector.
        ''' </summary>
        Public Overrides Function GetNewArrow() As BoxView.CElmLine
            Return pGetNewArrow()
        End Function
        Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
            Return New CItemAction()
        End Function
        Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
            Return New CItemConnector()
        End Function
        ''' <summary>
        ''' Any item that is not an arrow is accepted. An arrow is accepted only when both
        ''' LinkBlockStart and LinkBlockEnd are set, so a connector with a free end is refused.
        ''' </summary>
        Public Overrides Function CanAddThisItem(ByVal v_oItem As BoxView.CElm) As Boolean
            If v_oItem.ItemKind <> BoxView.CElm.EItemKind.ARROW Then Return True
            Dim oArrow As CItemConnector = v_oItem

            ' Or evaluates both sides, and a missing end on either side returns False.
            If IsNothing(oArrow.LinkBlockStart) Or IsNothing(oArrow.LinkBlockEnd) Then Return False

            oArrow = Nothing
            Return True
        End Function
        Public Class CItemAction
            Inherits CActionBase.CViewItem
            Public Sub New()
            End Sub
        End Class
        ''' <summary>
        ''' Connector arrow that differs from the base arrow here only in its Khaki background,
        ''' which is set at construction.
        ''' </summary>
        Public Class CItemConnector
            Inherits CComBoxviewItemArrow
            Public Sub New()
                BgColor = Color.Khaki
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Setting table: each column holds a target string and each row holds the values assigned to
    ''' those targets, which MakeCode turns into assignment lines.
    ''' </summary>
    Public Class CCodeTblSetting
        Inherits CCodeTblStr

        ''' <summary>
        ''' Holds one target per table column, in column order. It starts empty, so TargetCnt is 0
        ''' before ResetTbl or loading.
        ''' </summary>
        Private m_saTargetAry() As String = {}

        Public Overrides ReadOnly Property TargetCnt() As Integer
            Get
                Return m_saTargetAry.Length
            End Get
        End Property
        ''' <summary>
        ''' Indexes the array directly, so v_iClm must be in 0..TargetCnt-1.
        ''' </summary>
        Default Public Overloads Overrides Property Target(ByVal v_iClm As Integer) As Object
            Get
                Return m_saTargetAry(v_iClm)
            End Get
            Set(ByVal Value As Object)
                m_saTargetAry(v_iClm) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live array rather than a copy, and SwapClm relies on this to swap entries in
        ''' place.
        ''' </summary>
        Public ReadOnly Property TargetAry() As String()
            Get
                Return m_saTargetAry
            End Get
        End Property

        ''' <summary>
        ''' String view of the base cell at pattern row v_iRow and target column v_iClm.
        ''' </summary>
        Public Property SettingVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
            Get
                Return Cell(v_iRow, v_iClm)
            End Get
            Set(ByVal value As String)
                Cell(v_iRow, v_iClm) = value
            End Set
        End Property

        ''' <summary>
        ''' The base resizes the string table first, and then the targets are rebuilt as empty
        ''' names. For example, ResetTbl(3, 2) leaves targets {"", "", ""} over 2 pattern rows.
        ''' </summary>
        Public Overrides Sub ResetTbl(ByVal v_iTargetCnt As Integer, ByVal v_iPtrnCnt As Integer)
            MyBase.ResetTbl(v_iTargetCnt, v_iPtrnCnt)

            ReDim m_saTargetAry(v_iTargetCnt - 1)
            For ifor As Integer = 0 To v_iTargetCnt - 1
                m_saTargetAry(ifor) = ""
            Next ifor
        End Sub
        ''' <summary>
        ''' The new count is read from the table after the base has added its column, so the array
        ''' grows to match. For example, targets {a, b} become {a, b, ""}.
        ''' </summary>
        Public Overrides Sub AddClm()
            MyBase.AddClm()

            Dim iNewTargetCnt As Integer = TblClmCnt
            Dim saTmpAry(iNewTargetCnt - 1) As String

            Util.CCommon.CopyStrAry(m_saTargetAry, saTmpAry)

            saTmpAry(iNewTargetCnt - 1) = "" '新しい列

            ReDim m_saTargetAry(iNewTargetCnt - 1)
            Util.CCommon.CopyStrAry(saTmpAry, m_saTargetAry)
        End Sub
        ''' <summary>
        ''' After the base removes the column, TblClmCnt is the new count N while the array still
        ''' has N+1 slots. Entries right of v_iClm shift left and the array is cut to N. For
        ''' example, {a, b, c} with v_iClm = 1 gives N = 2, slot 1 takes c, and the result is {a,
        ''' c}.
        ''' </summary>
        Public Overrides Sub RemoveClm(ByVal v_iClm As Integer)
            MyBase.RemoveClm(v_iClm)

            Dim iNewTargetCnt As Integer = TblClmCnt
            For ifor As Integer = v_iClm To iNewTargetCnt - 1
                m_saTargetAry(ifor) = m_saTargetAry(ifor + 1)
            Next ifor
            Dim saTmpAry(iNewTargetCnt - 1) As String
            Util.CCommon.CopyStrAry(m_saTargetAry, saTmpAry)
            ReDim m_saTargetAry(iNewTargetCnt - 1)
            Util.CCommon.CopyStrAry(saTmpAry, m_saTargetAry)
        End Sub
        ''' <summary>
        ''' Swaps the table columns and then the matching names through the live array, so each name
        ''' stays with its column.
        ''' </summary>
        Public Overrides Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)
            MyBase.SwapClm(v_iClm1, v_iClm2)

            Dim sbuf As String = TargetAry(v_iClm1)
            TargetAry(v_iClm1) = TargetAry(v_iClm2)
            TargetAry(v_iClm2) = sbuf
        End Sub
        ''' <summary>
        ''' Builds one string per pattern row in row order, so the list length equals PtrnCnt even
        ''' when a row is blank. Each non-blank cell adds a "target = value;" line, and
        ''' whitespace-only cells are skipped. For example, targets {x, y} with row {"1", " "} give
        ''' only "x = 1;".
        ''' </summary>
        Public Overrides Function MakeCode() As Util.CList
            Dim lstCode As New Util.CList

            For ifor_Row As Integer = 0 To PtrnCnt - 1
                Dim sb As New Util.CStrBuff
                For ifor_Clm As Integer = 0 To TargetCnt - 1
                    Dim v_sSettingVal As String = SettingVal(ifor_Row, ifor_Clm)
                    If v_sSettingVal.Trim.Length > 0 Then
                        sb.AppendLine(TargetAry(ifor_Clm) & " = " & v_sSettingVal & ";")
                    End If
                Next ifor_Clm
                lstCode.Add(sb.ToString)
            Next ifor_Row

            Return lstCode
        End Function
        ''' <summary>
        ''' The header for a column here is just its target string, and the size argument is unused.
        ''' </summary>
        Public Overrides Function GetCodeOrImageOfTarget(ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object
            Return TargetAry(v_iClm)
        End Function
        ''' <summary>
        ''' The base rewrites the cells, then each target name gets the same rewrite, and a change
        ''' in either sets the result.
        ''' </summary>
        Public Overrides Function ReplaceValGrpOnDt(ByVal v_recDt As Mdl.Worker.Dt.CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
            Dim bChg As Boolean = MyBase.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf)

            For ifor As Integer = 0 To m_saTargetAry.Length - 1
                Dim sbef As String = m_saTargetAry(ifor)
                m_saTargetAry(ifor) = v_recDt.ReplaceValGrpOnCode(m_saTargetAry(ifor), v_recValGrpBef, v_recValGrpAf)
                If m_saTargetAry(ifor) <> sbef Then bChg = True
            Next ifor

            Return bChg
        End Function
        ''' <summary>
        ''' Starts from the base's match count over the cells and adds the matches found in each
        ''' target name.
        ''' </summary>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As Models.CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
            Dim iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

            For ifor As Integer = 0 To m_saTargetAry.Length - 1
                Dim sVal As String = m_saTargetAry(ifor)

                iCnt += pSearchStrAndAddToList(m_saTargetAry(ifor), v_sSearch, v_lstInfoList, v_mdlViewData)
            Next ifor

            Return iCnt
        End Function
        ''' <summary>
        ''' Target names join the replace pass: pSearchStrRep returns a match count and passes the
        ''' rewritten text back in soutStr, which is written to the array only when it differs.
        ''' </summary>
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

            For ifor As Integer = 0 To m_saTargetAry.Length - 1
                Dim soutStr As String = ""
                iCnt += pSearchStrRep(m_saTargetAry(ifor), v_sSearch, v_sReplace, soutStr)
                If m_saTargetAry(ifor) <> soutStr Then
                    m_saTargetAry(ifor) = soutStr
                End If
            Next ifor

            Return iCnt
        End Function
        ''' <summary>
        ''' v_bWordRep selects whole-word replacement through CSrchRep.ReplaceWord. Otherwise
        ''' String.Replace swaps every case-sensitive substring occurrence.
        ''' </summary>
        Public Overrides Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim bChg As Boolean = MyBase.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep)

            For ifor As Integer = 0 To m_saTargetAry.Length - 1
                Dim sbuf As String = m_saTargetAry(ifor)
                If v_bWordRep Then
                    m_saTargetAry(ifor) = Util.CSrchRep.ReplaceWord(m_saTargetAry(ifor), v_sBefNm, v_sAftNm)
                Else
                    m_saTargetAry(ifor) = m_saTargetAry(ifor).Replace(v_sBefNm, v_sAftNm)
                End If
                If sbuf <> m_saTargetAry(ifor) Then bChg = True
            Next ifor

            Return bChg
        End Function
        ''' <summary>
        ''' After the base has written the table, the targets are written as one delimited value
        ''' under TARGET.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            v_ndGroup.AddStrAryAsCommaAry(m_saTargetAry, "TARGET", "/#")
        End Sub
        ''' <summary>
        ''' Replaces the array wholesale with the value saved under TARGET, so its length comes from
        ''' the saved data and not from the table.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                m_saTargetAry = .GetStrAryFromCommaAry("TARGET", "/#")
            End With
        End Sub
        ''' <summary>
        ''' Copies from this instance into v_mdlData, which must be a CCodeTblSetting. The
        ''' destination gets its own array, so later edits on one side do not reach the other.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
            MyBase.Copy(v_mdlData)

            With DirectCast(v_mdlData, CCodeTblSetting)
                ReDim .m_saTargetAry(m_saTargetAry.Length - 1)
                Util.CCommon.CopyStrAry(m_saTargetAry, .m_saTargetAry)
            End With
        End Sub
        ''' <summary>
        ''' A base difference wins first, and a different target count always counts as a
        ''' difference. Target text is compared, joined with spaces, only when
        ''' CMainCtrl.NoCodeDiffChk is False.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True
            With DirectCast(v_mdlData, CCodeTblSetting)
                If .m_saTargetAry.Length <> m_saTargetAry.Length Then Return True
                If CMainCtrl.NoCodeDiffChk = False Then
                    If Join(.m_saTargetAry, " ") <> Join(m_saTargetAry, " ") Then Return True
                End If

            End With

            Return False
        End Function
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns a new, empty table, and pCreateClone uses this so a clone starts as a blank
        ''' CCodeTblSetting.
        ''' </summary>
        Friend Shared Function GetNewRec() As Mdl.CBaseElm
            Return New CCodeTblSetting
        End Function
        Protected Overrides Function pCreateClone() As Mdl.CBaseElm
            Return GetNewRec()
        End Function
        Public Sub New()
        End Sub

        Public Overrides Sub SetMdlLink()

        End Sub
    End Class

    ''' <summary>
    ''' Shared string storage for the derived tables: cells live in a CStrTbl, and every row or
    ''' column edit is forwarded to it.
    ''' </summary>
    Public MustInherit Class CCodeTblStr
        Inherits CCodeTblBase

        ''' <summary>
        ''' The row index is the pattern and the column index is the target.
        ''' </summary>
        Private m_oSettingTbl As New Util.CStrTbl

        Protected Sub New()
        End Sub
        ''' <summary>
        ''' Column count of the underlying table, which subclasses read after a base column edit to
        ''' size their target lists.
        ''' </summary>
        Public ReadOnly Property TblClmCnt() As Integer
            Get
                Return m_oSettingTbl.ClmCnt
            End Get
        End Property

        Public Overrides ReadOnly Property PtrnCnt() As Integer
            Get
                Return m_oSettingTbl.RowCnt
            End Get
        End Property
        ''' <summary>
        ''' Two-argument default property, so Me(row, clm) here and in subclasses reads or writes a
        ''' cell as a string. The one-argument default Target is a separate overload.
        ''' </summary>
        Default Public Overloads Property CellStr(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
            Get
                Return Cell(v_iRow, v_iClm)
            End Get
            Set(ByVal Value As String)
                Cell(v_iRow, v_iClm) = Value
            End Set
        End Property
        ''' <summary>
        ''' Object-typed access over CStrTbl.Val, so a subclass can read the value as a string or as
        ''' ETTblVal.
        ''' </summary>
        Public Overrides Property Cell(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
            Get
                Return m_oSettingTbl.Val(v_iRow, v_iClm)
            End Get
            Set(ByVal Value As Object)
                m_oSettingTbl.Val(v_iRow, v_iClm) = Value
            End Set
        End Property
        ''' <summary>
        ''' The argument order flips: this contract takes targets then patterns, while
        ''' CStrTbl.ResetTbl takes rows (patterns) then columns (targets).
        ''' </summary>
        Public Overrides Sub ResetTbl(ByVal v_iTargetCnt As Integer, ByVal v_iPtrnCnt As Integer)
            m_oSettingTbl.ResetTbl(v_iPtrnCnt, v_iTargetCnt)
        End Sub
        Public Overrides Sub AddRow()
            m_oSettingTbl.AddRow()
        End Sub
        Public Overrides Sub AddClm()
            m_oSettingTbl.AddClm()
        End Sub

        Public Overrides Sub RemoveRow(ByVal v_iRow As Integer)
            m_oSettingTbl.RemoveRow(v_iRow)
        End Sub
        Public Overrides Sub RemoveClm(ByVal v_iClm As Integer)
            m_oSettingTbl.RemoveClm(v_iClm)
        End Sub

        Public Overrides Sub SwapRow(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)
            m_oSettingTbl.SwapRow(v_iRow1, v_iRow2)
        End Sub
        Public Overrides Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)
            m_oSettingTbl.SwapClm(v_iClm1, v_iClm2)
        End Sub
        ''' <summary>
        ''' Writes the imported text straight into the cell, so v_iRow and v_iClm must already
        ''' exist.
        ''' </summary>
        Public Overrides Sub ImportCode(ByVal v_sCode As String, ByVal v_iRow As Integer, ByVal v_iClm As Integer)
            Me(v_iRow, v_iClm) = v_sCode
        End Sub
        ''' <summary>
        ''' Returns one pattern row with one entry per target. It relies on TargetCnt matching the
        ''' table's column count, which DebguClmChk tests.
        ''' </summary>
        Public Function MakeCodeAry(ByVal v_iRow As Integer) As String()
            Dim saCode(TargetCnt - 1) As String
            For ifor As Integer = 0 To TargetCnt - 1
                Dim v_sCode As String = Me(v_iRow, ifor)
                saCode(ifor) = v_sCode
            Next ifor

            Return saCode
        End Function
        Public Overrides Function GetCode(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
            Return Me(v_iRow, v_iClm)
        End Function
        Public Overrides Function GetCodeOrImage(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object
            Return Me(v_iRow, v_iClm)
        End Function

        ''' <summary>
        ''' There is no base call because the base member is abstract. Each cell is rewritten and
        ''' compared with its old text, and the result is True if any cell changed.
        ''' </summary>
        Public Overrides Function ReplaceValGrpOnDt(ByVal v_recDt As Mdl.Worker.Dt.CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
            Dim bChg As Boolean = False

            For ifor_Ptrn As Integer = 0 To PtrnCnt - 1
                For ifor_Target As Integer = 0 To TargetCnt - 1
                    Dim sbef As String = Me(ifor_Ptrn, ifor_Target)
                    Me(ifor_Ptrn, ifor_Target) = v_recDt.ReplaceValGrpOnCode(Me(ifor_Ptrn, ifor_Target), v_recValGrpBef, v_recValGrpAf)
                    If Me(ifor_Ptrn, ifor_Target) <> sbef Then bChg = True
                Next ifor_Target
            Next ifor_Ptrn

            Return bChg
        End Function
        ''' <summary>
        ''' Adds match counts from every cell, row by row and then column by column, to the base
        ''' count.
        ''' </summary>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As Models.CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
            Dim iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

            For ifor_Ptrn As Integer = 0 To PtrnCnt - 1
                For ifor_Target As Integer = 0 To TargetCnt - 1
                    iCnt += pSearchStrAndAddToList(Me(ifor_Ptrn, ifor_Target), v_sSearch, v_lstInfoList, v_mdlViewData)
                Next ifor_Target
            Next ifor_Ptrn

            Return iCnt
        End Function
        ''' <summary>
        ''' soutStr starts as the cell text, and the cell is written back only when the replace
        ''' produced something different.
        ''' </summary>
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

            For ifor_Ptrn As Integer = 0 To PtrnCnt - 1
                For ifor_Target As Integer = 0 To TargetCnt - 1
                    Dim soutStr As String = Me(ifor_Ptrn, ifor_Target)
                    iCnt += pSearchStrRep(Me(ifor_Ptrn, ifor_Target), v_sSearch, v_sReplace, soutStr)
                    If Me(ifor_Ptrn, ifor_Target) <> soutStr Then
                        Me(ifor_Ptrn, ifor_Target) = soutStr
                    End If
                Next ifor_Target
            Next ifor_Ptrn

            Return iCnt
        End Function
        ''' <summary>
        ''' Walks the cells the same way as ReplaceMdlInfo, with v_bWordRep choosing whole-word or
        ''' substring replacement, and returns True if any cell changed.
        ''' </summary>
        Public Overrides Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim bChg As Boolean = False

            For ifor_Ptrn As Integer = 0 To PtrnCnt - 1
                For ifor_Target As Integer = 0 To TargetCnt - 1
                    Dim sbuf As String = Me(ifor_Ptrn, ifor_Target)
                    If v_bWordRep Then
                        Me(ifor_Ptrn, ifor_Target) = Util.CSrchRep.ReplaceWord(Me(ifor_Ptrn, ifor_Target), v_sBefNm, v_sAftNm)
                    Else
                        Me(ifor_Ptrn, ifor_Target) = Me(ifor_Ptrn, ifor_Target).Replace(v_sBefNm, v_sAftNm)

                    End If
                    If sbuf <> Me(ifor_Ptrn, ifor_Target) Then bChg = True
                Next ifor_Target
            Next ifor_Ptrn

            Return bChg
        End Function

        ''' <summary>
        ''' Always True for every table derived from this class.
        ''' </summary>
        Public Overrides ReadOnly Property TitleIsInvalid() As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' CLM_CNT is saved separately because with zero rows nothing under SETTING_PTRN records
        ''' the width. Each pattern row becomes one REC array of strings.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                .AddData("CLM_CNT", CStr(m_oSettingTbl.ClmCnt))

                Dim nL As Util.CXml.NodeArray = .AddArrayOfArray("SETTING_PTRN")
                With m_oSettingTbl
                    For ifor_Ptrn As Integer = 0 To .RowCnt - 1
                        Dim nRec As Util.CXml.NodeArray = nL.AddArray("REC", Util.CXml.NodeArray.AryDtKind.DataAry)
                        Dim sList() As String = m_oSettingTbl.GetRow(ifor_Ptrn)
                        nRec.AddStrAry(sList)
                    Next ifor_Ptrn
                End With
            End With
        End Sub
        ''' <summary>
        ''' Rebuilds from scratch: it clears the table, sets zero rows with the saved column count,
        ''' and appends each saved REC as a row. A missing SETTING_PTRN leaves an empty table of the
        ''' right width.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With v_ndGroup
                Dim iClmCnt As Integer = .GetChildVal("CLM_CNT")

                m_oSettingTbl.Clear()
                m_oSettingTbl.ResetTbl(0, iClmCnt)

                If .ChildExists("SETTING_PTRN") Then
                    Dim lstNode As Util.CList = DirectCast(.GetChild("SETTING_PTRN"), Util.CXml.NodeTree).ChildNodes
                    For ifor_ptrn As Integer = 0 To lstNode.Count - 1
                        Dim nRec As Util.CXml.NodeArray = lstNode(ifor_ptrn)
                        m_oSettingTbl.AddRow(nRec.GetValAsStrAry())
                    Next ifor_ptrn

                    lstNode = Nothing
                End If

            End With
        End Sub
        ''' <summary>
        ''' After the base copy, the table pair is passed to CStrTbl.Copy, and v_mdlData must be a
        ''' CCodeTblStr.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
            MyBase.Copy(v_mdlData)

            With DirectCast(v_mdlData, CCodeTblStr)
                m_oSettingTbl.Copy(.m_oSettingTbl)
            End With
        End Sub
        ''' <summary>
        ''' Returns False when the subclass's target count and the table's column count have drifted
        ''' apart.
        ''' </summary>
        Public Overrides Function DebguClmChk() As Boolean
            If TargetCnt <> m_oSettingTbl.ClmCnt Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Row counts are always compared, while cell contents are compared with ChkEqual only when
        ''' CMainCtrl.NoCodeDiffChk is False.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True

            With DirectCast(v_mdlData, CCodeTblStr)
                If .m_oSettingTbl.RowCnt <> m_oSettingTbl.RowCnt Then Return True

                If CMainCtrl.NoCodeDiffChk = False Then
                    If .m_oSettingTbl.ChkEqual(m_oSettingTbl) = False Then Return True

                End If

            End With

            Return False
        End Function
    End Class

    ''' <summary>
    ''' Condition table: each column is a CActionCond and each cell holds an ETTblVal for that
    ''' condition in that pattern row. It produces no code of its own.
    ''' </summary>
    Public Class CCodeTblTargetCond
        Inherits CCodeTblStr

        ''' <summary>
        ''' Holds one CActionCond per table column, in column order.
        ''' </summary>
        Private m_lstTargetCondList As New Util.CList

        Public Overrides ReadOnly Property TargetCnt() As Integer
            Get
                Return m_lstTargetCondList.Count
            End Get
        End Property
        Default Public Overloads Overrides Property Target(ByVal v_iClm As Integer) As Object
            Get
                Return m_lstTargetCondList(v_iClm)
            End Get
            Set(ByVal Value As Object)
                m_lstTargetCondList(v_iClm) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the same item as Target, typed as CActionCond.
        ''' </summary>
        Public ReadOnly Property TargetCond(ByVal v_iClm As Integer) As CActionCond
            Get
                Return Target(v_iClm)
            End Get
        End Property
        ''' <summary>
        ''' Gives the display symbol for a cell: "*" for VAL_NONE, "T" for VAL_T and "F" for VAL_F,
        ''' and any other value yields "".
        ''' </summary>
        Public Shared Function GetValDscn(ByVal v_eKind As ETTblVal) As String
            Select Case v_eKind
                Case ETTblVal.VAL_NONE : Return "*"
                Case ETTblVal.VAL_T : Return "T"
                Case ETTblVal.VAL_F : Return "F"
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Reads the cell as ETTblVal, and the setter stores the enum through the base Cell.
        ''' </summary>
        Public Property PtrnVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As ETTblVal
            Get
                Return Cell(v_iRow, v_iClm)
            End Get
            Set(ByVal value As ETTblVal)
                Cell(v_iRow, v_iClm) = value
            End Set
        End Property

        ''' <summary>
        ''' After the base resizes, the condition list is emptied and refilled with v_iTargetCnt
        ''' fresh conditions, each bound to the current m_recLogicRef.
        ''' </summary>
        Public Overrides Sub ResetTbl(ByVal v_iTargetCnt As Integer, ByVal v_iPtrnCnt As Integer)
            MyBase.ResetTbl(v_iTargetCnt, v_iPtrnCnt)

            m_lstTargetCondList.Clear()
            For ifor_Clm As Integer = 0 To v_iTargetCnt - 1
                pAddNewCond()
            Next ifor_Clm
        End Sub
        Public Overrides Sub AddRow()
            MyBase.AddRow()
        End Sub
        ''' <summary>
        ''' The base adds the table column first, and then one default condition is appended so the
        ''' two counts stay equal.
        ''' </summary>
        Public Overrides Sub AddClm()
            MyBase.AddClm()
            pAddNewCond()
        End Sub
        ''' <summary>
        ''' The parent is attached before SetDefaultInfo runs, so defaults are filled with
        ''' m_recLogicRef in place. That field holds whatever SetLogicRefWithChild last stored.
        ''' </summary>
        Private Sub pAddNewCond()
            Dim oNewCond As CActionCond = CActionCond.GetNewRec

            oNewCond.SetParentBehaviorInfoWithChild(m_recLogicRef)
            oNewCond.SetDefaultInfo()

            m_lstTargetCondList.Add(oNewCond)
        End Sub
        ''' <summary>
        ''' Removes the column from the table and then drops the condition for the same column.
        ''' </summary>
        Public Overrides Sub RemoveClm(ByVal v_iClm As Integer)
            MyBase.RemoveClm(v_iClm)
            m_lstTargetCondList.Remove(v_iClm)
        End Sub
        Public Overrides Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)
            MyBase.SwapClm(v_iClm1, v_iClm2)
            m_lstTargetCondList.SwapItem(v_iClm1, v_iClm2)
        End Sub
        ''' <summary>
        ''' Keeps the owner for columns added later and pushes it to every existing condition.
        ''' </summary>
        Public Overrides Sub SetLogicRefWithChild(ByVal v_recLogicRef As CActionGrp)
            MyBase.SetLogicRefWithChild(v_recLogicRef)
            For Each oTargetCond As CActionCond In m_lstTargetCondList
                oTargetCond.SetParentBehaviorInfoWithChild(v_recLogicRef)
            Next
        End Sub
        Public Overrides Function MakeCode() As Util.CList
            Return New Util.CList
        End Function
        ''' <summary>
        ''' The cell text is the symbol from GetValDscn, so a VAL_T cell shows "T".
        ''' </summary>
        Public Overrides Function GetCode(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
            Return GetValDscn(PtrnVal(v_iRow, v_iClm))
        End Function
        Public Overrides Function GetCodeOrImage(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object
            Return GetCode(v_iRow, v_iClm)
        End Function
        ''' <summary>
        ''' A text condition is shown as its generated code, and any other condition is rendered by
        ''' itself at the requested size.
        ''' </summary>
        Public Overrides Function GetCodeOrImageOfTarget(ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object
            Dim oCond As CActionCond = TargetCond(v_iClm)
            If oCond.IsText() Then
                Return oCond.MakeCode()
            Else
                Return oCond.GetCodeOrImage(v_szSize)
            End If
        End Function
        ''' <summary>
        ''' Returns True when the base cell pass or any condition reports a change, and every
        ''' condition is visited even after one has changed.
        ''' </summary>
        Public Overrides Function ReplaceValGrpOnDt(ByVal v_recDt As Mdl.Worker.Dt.CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
            Dim bChg As Boolean = MyBase.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf)

            For Each oCond As CActionCond In m_lstTargetCondList
                If oCond.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then bChg = True
            Next

            Return bChg
        End Function
        ''' <summary>
        ''' Adds the match count from each condition to the count over the cells.
        ''' </summary>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As Models.CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
            Dim iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

            For Each oCond As CActionCond In m_lstTargetCondList
                iCnt += oCond.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            Next

            Return iCnt
        End Function
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)
            For Each oCond As CActionCond In m_lstTargetCondList
                iCnt += oCond.ReplaceMdlInfo(v_sSearch, v_sReplace)
            Next

            Return iCnt
        End Function
        ''' <summary>
        ''' Cell text is replaced by the base, each condition does its own replacement, and any
        ''' change sets the result.
        ''' </summary>
        Public Overrides Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim bChg As Boolean = MyBase.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep)

            For Each oCond As CActionCond In m_lstTargetCondList
                If oCond.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) Then bChg = True
            Next

            Return bChg
        End Function
        ''' <summary>
        ''' After the base has written the cell table, each condition writes itself into its own
        ''' group under EXP_LIST, in column order.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            With v_ndGroup
                Dim nL As Util.CXml.NodeArray = .AddGrpArray("EXP_LIST")
                For Each oExp As CActionCond In m_lstTargetCondList
                    oExp.SetInfoToNode(nL.AddGroup())
                Next oExp
            End With
        End Sub
        ''' <summary>
        ''' Each saved group becomes a new condition and is appended in saved order. The list is not
        ''' cleared here, so it starts from whatever the instance already holds.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With DirectCast(v_ndGroup.GetChild("EXP_LIST"), Util.CXml.NodeArray)
                For Each nExp As Util.CXml.NodeGroup In .ChildNodes
                    Dim oExp As CActionCond

                    oExp = CActionCond.GetNewRec
                    oExp.GetInfoByNode(nExp)
                    m_lstTargetCondList.Add(oExp)

                Next nExp
            End With
        End Sub
        ''' <summary>
        ''' Appends a clone of each condition to the destination's list, so the two tables do not
        ''' share condition objects.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
            MyBase.Copy(v_mdlData)

            With DirectCast(v_mdlData, CCodeTblTargetCond)
                For Each oExp As CActionCond In m_lstTargetCondList
                    .m_lstTargetCondList.Add(oExp.Clone)
                Next

            End With
        End Sub
        ''' <summary>
        ''' The condition count and each condition's own HasDiff, column by column, are checked only
        ''' when CMainCtrl.NoCodeDiffChk is False.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True

            With DirectCast(v_mdlData, CCodeTblTargetCond)
                If CMainCtrl.NoCodeDiffChk = False Then

                    If .m_lstTargetCondList.Count <> m_lstTargetCondList.Count Then Return True
                    With .m_lstTargetCondList
                        For ifor_Clm As Integer = 0 To .Count - 1
                            If DirectCast(.Item(ifor_Clm), CActionCond).HasDiff(m_lstTargetCondList(ifor_Clm)) Then Return True
                        Next ifor_Clm
                    End With

                End If
            End With

            Return False
        End Function
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function
        Friend Shared Function GetNewRec() As Mdl.CBaseElm
            Return New CCodeTblTargetCond
        End Function
        Protected Overrides Function pCreateClone() As Mdl.CBaseElm
            Return GetNewRec()
        End Function
        Public Sub New()
        End Sub

        Public Overrides Sub SetMdlLink()

        End Sub
        Public Enum ETTblVal
            VAL_NONE
            VAL_T
            VAL_F
        End Enum
    End Class

    ''' <summary>
    ''' Abstract contract for a pattern-by-target table, covering edit, code, display and search or
    ''' replace members, with rows as patterns and columns as targets.
    ''' </summary>
    Public MustInherit Class CCodeTblBase
        Inherits Mdl.CSubElm

        ''' <summary>
        ''' Owning action group, which is set by SetLogicRefWithChild and used by CCodeTblTargetCond
        ''' when it creates conditions.
        ''' </summary>
        Protected m_recLogicRef As CActionGrp

        Public MustOverride ReadOnly Property TargetCnt() As Integer
        Public MustOverride ReadOnly Property PtrnCnt() As Integer
        Public MustOverride Sub ResetTbl(ByVal v_iTargetCnt As Integer, ByVal v_iPtrnCnt As Integer)
        Public MustOverride Sub AddRow()
        Public MustOverride Sub AddClm()

        Public MustOverride Sub RemoveRow(ByVal v_iRow As Integer)
        Public MustOverride Sub RemoveClm(ByVal v_iClm As Integer)
        Public MustOverride Sub SwapRow(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)
        Public MustOverride Sub SwapClm(ByVal v_iClm1 As Integer, ByVal v_iClm2 As Integer)

        Default Public MustOverride Overloads Property Target(ByVal v_iClm As Integer) As Object
        Public MustOverride Property Cell(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As Object
        ''' <summary>
        ''' CCodeTblTargetCond calls this first and then passes the same owner on to its conditions.
        ''' </summary>
        Public Overridable Sub SetLogicRefWithChild(ByVal v_recLogicRef As CActionGrp)
            m_recLogicRef = v_recLogicRef
        End Sub

        Public MustOverride Function MakeCode() As Util.CList


        Public MustOverride Sub ImportCode(ByVal v_sCode As String, ByVal v_iRow As Integer, ByVal v_iClm As Integer)

        Public MustOverride Function GetCode(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As String
        Public MustOverride Function GetCodeOrImage(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object
        Public MustOverride Function GetCodeOrImageOfTarget(ByVal v_iClm As Integer, ByVal v_szSize As System.Drawing.Size) As Object

        Public Overridable Sub MakeVarConstCodeAndRegist(ByVal v_oFunc As CodeStruct.SimpleCode.CFunc)

        End Sub
        Public Overridable Sub ImportCond(ByVal v_recCond As CActionCond)
        End Sub

        Public MustOverride Function ReplaceValGrpOnDt(ByVal v_recDt As Mdl.Worker.Dt.CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
        ''' <summary>
        ''' By default this reports no change, and CCodeTblStr replaces it with a pass over every
        ''' cell.
        ''' </summary>
        Public Overridable Function ReplaceStrOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' By default this passes, and CCodeTblStr instead compares the target count with the
        ''' column count.
        ''' </summary>
        Public Overridable Function DebguClmChk() As Boolean
            Return True
        End Function

    End Class
End Namespace
