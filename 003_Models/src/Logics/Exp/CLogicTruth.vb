' Implements a truth-table logic expression whose pattern table holds a T, F or none value for
' each row and condition column. SetDefaultInfo, AddPtrn and AddCond seed the default and newly
' added cells. The same table colours the view cells by value and drives code generation. MakeCode
' turns the rows into a shared branch tree of CIfElm nodes, one level per condition column, with
' each row's operation code at the leaf. pMakeCodeByElmTree then walks that tree into nested
' If-Else text.
Imports Models.Mdl
Imports Models.Mdl.Sb
Namespace Logics.Exp
    Public Class CLogicTruth
        Inherits CActionMultiCondProcBase
        '**************************************************
        '**** プロパティ
        '**************************************************
        Public Overrides ReadOnly Property ExpSymbol() As String
            Get
                Return "Truth"
            End Get
        End Property
        ''' <summary>
        ''' Returns the same object as CondTblBase, under the pattern-table name this class uses
        ''' throughout.
        ''' </summary>
        Public ReadOnly Property PtrnTbl() As CCodeTblTargetCond
            Get
                Return CondTblBase
            End Get
        End Property
        '**************************************************
        '**** 初期化・設定関連
        '**************************************************
        Public Overrides Sub SetDefaultInfo()
            MyBase.SetDefaultInfo()
            With PtrnTbl
                ' Row 0 becomes all none, row 1 all T and row 2 all F; any further row keeps the
                ' initial VAL_T, so in a 4-row table row 3 is all T.
                For r As Integer = 0 To .PtrnCnt - 1
                    Dim kind As CCodeTblTargetCond.ETTblVal = CCodeTblTargetCond.ETTblVal.VAL_T
                    Select Case r
                        Case 0
                            kind = CCodeTblTargetCond.ETTblVal.VAL_NONE
                        Case 1
                            kind = CCodeTblTargetCond.ETTblVal.VAL_T
                        Case 2
                            kind = CCodeTblTargetCond.ETTblVal.VAL_F
                    End Select
                    For c As Integer = 0 To .TargetCnt - 1
                        .PtrnVal(r, c) = kind
                    Next
                Next
            End With
            TblSize.CellHeightAry(0) = 50
        End Sub
        ''' <summary>
        ''' The base call appends the row, so PtrnCnt - 1 is the new row, and each of its cells
        ''' starts as T.
        ''' </summary>
        Public Overrides Sub AddPtrn()
            MyBase.AddPtrn()
            With PtrnTbl
                For c As Integer = 0 To .TargetCnt - 1
                    InitPtrnVal(.PtrnCnt - 1, c)
                Next
            End With
        End Sub
        ''' <summary>
        ''' The base call appends the column, so TargetCnt - 1 is the new column, and it is set to T
        ''' in every row.
        ''' </summary>
        Public Overrides Sub AddCond()
            MyBase.AddCond()
            With PtrnTbl
                For r As Integer = 0 To .PtrnCnt - 1
                    InitPtrnVal(r, .TargetCnt - 1)
                Next
            End With
        End Sub
        Public Sub InitPtrnVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
            PtrnTbl.PtrnVal(v_iRow, v_iClm) = CCodeTblTargetCond.ETTblVal.VAL_T
        End Sub
        '**************************************************
        '**** 入力関連
        '**************************************************
        Public Overrides Function CreateEditCtrl() As TActionBase
            Return New TLogicTruth
        End Function
        ''' <summary>
        ''' From a multi-condition source, the column at index 1 is removed once for each condition
        ''' the source has beyond this table. A source with 5 conditions and this table with 3
        ''' removes two columns; nothing is removed when the source has as many or fewer. From
        ''' another truth table, this element takes the source's table reference. Case and If
        ''' sources need nothing beyond the base call.
        ''' </summary>
        Public Overrides Sub ExchangeExpInf(v_eTypeFr As CActionBase.EElmType, ByVal v_recExpFr As CActionBase)
            MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)
            Dim i As Integer
            Dim rec As CLogicTruth
            Select Case v_eTypeFr
                Case CActionBase.EElmType.G_CASE
                    Dim rec2 As CExpCaseProc = CType(v_recExpFr, CExpCaseProc)
                Case CActionBase.EElmType.G_MULTI_COND
                    Dim rec2 As CExpMultiCondProc = CType(v_recExpFr, CExpMultiCondProc)
                    For i = 0 To (rec2.CondTblBase.TargetCnt - CondTblBase.TargetCnt - 1)
                        TblSize.RemoveClm(1)
                    Next
                Case CActionBase.EElmType.TRUTH
                    rec = CType(v_recExpFr, CLogicTruth)
                    m_recCondTblBase = rec.m_recCondTblBase
                Case CActionBase.EElmType.G_IF, CActionBase.EElmType.G_IF_ELSE
            End Select
        End Sub
        '**************************************************
        '**** 変換関連
        '**************************************************
        Public Overrides Function MakeCode() As String
            'テーブルheader作成。
            'テーブルの条件に対応するIf-Elseコードの生成。

            '■ヘッダ部基。
            Dim ret As String
            ' Built once and passed to pMakeOprtCode for every row.
            Dim sets As Util.CList = SettingTbl.MakeCode
            '■ヘッダ部条件。
            '現在の所、ヘッダ部条件は設定されない。
            '■値のある部分をIf-Elseコードへ置き換え。
            '※ヘッダ部を基として、順にコード置き換え・ネストを深めている。
            Dim top As New CIfElm
            With PtrnTbl
                ' Each row walks down from the shared root, one tree level per column, creating a
                ' child for the cell value only if none exists yet. Rows with equal leading values
                ' therefore share nodes, and rows with equal full patterns reach the same leaf,
                ' where the later row's code replaces the earlier one's.
                For r As Integer = 0 To (.PtrnCnt - 1)
                    '■行単位。
                    Dim row As CIfElm = top
                    Dim last As CIfElm = Nothing
                    For c As Integer = 0 To (.TargetCnt - 1)
                        '■列単位。
                        Dim kind As CCodeTblTargetCond.ETTblVal = .PtrnVal(r, c)
                        Dim next_row As CIfElm = row.GetNext(kind)
                        ' Every node at depth c gets condition column c, so a shared node receives
                        ' the same condition each time a row passes through it.
                        row.Cond = .TargetCond(c)
                        row = next_row
                        If c = (.TargetCnt - 1) Then
                            last = next_row
                        End If
                    Next
                    ' last is the node reached after the final column, which holds this row's
                    ' operation code.
                    last.OprtCode = pMakeOprtCode(r, sets)
                Next
            End With
            '■エレメントツリーからコードへ変換。
            Try
                ' Any failure is rethrown as a plain Exception carrying only the original message.
                ret = pMakeCodeByElmTree(top)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' A leaf returns its operation code. For an inner node, the none branch is emitted first
        ''' and unconditionally, then an If on the node's condition around the T branch, with an
        ''' Else only if the F branch produced text. Example with conditions A and B, row 1 = (T,
        ''' none, op1) and row 2 = (none, T, op2): the root's none branch yields an If on B around
        ''' op2, and its T branch yields op1 alone. The result is the If on B, a line break, then an
        ''' If on A around op1.
        ''' </summary>
        Private Function pMakeCodeByElmTree(ByVal v_oElm As CIfElm) As String
            If v_oElm.OprtCode.Length > 0 Then
                Return v_oElm.OprtCode
            End If

            Dim none_next As String = ""
            If Not IsNothing(v_oElm.NextNone) Then
                none_next = pMakeCodeByElmTree(v_oElm.NextNone)
            End If
            Dim ret As String = ""
            If Not IsNothing(v_oElm.NextT) Or Not IsNothing(v_oElm.NextF) Then
                Dim T_block As String = ""
                Dim F_block As String = ""
                If Not IsNothing(v_oElm.NextT) Then
                    T_block = pMakeCodeByElmTree(v_oElm.NextT)
                End If
                If Not IsNothing(v_oElm.NextF) Then
                    F_block = pMakeCodeByElmTree(v_oElm.NextF)
                End If
                Dim st As New CodeGen.CCom.MakeBlock.IfModule
                st.AddIfElse(v_oElm.Cond.MakeCode, T_block)
                If F_block.Length > 0 Then
                    st.AddElse(F_block)
                End If
                ret = st.GetCode
            End If
            ' A line break is inserted only when both parts have text.
            If none_next.Length > 0 And ret.Length > 0 Then
                ret = none_next + vbCrLf + ret
            Else
                ret = none_next + ret
            End If
            '■戻り。
            Return ret
        End Function
        '***********************************************
        '**** 作成関連
        '***********************************************
        Public Overrides Function MakeTblItemIfTbl() As BoxView.CElmTableImg
            ' Builds the table from a clone of TblSize rather than from TblSize itself.
            Dim public_size As Mdl.Sb.CTblSize = DirectCast(TblSize.Clone, Mdl.Sb.CTblSize)
            Dim result As BoxView.CElmTableImg = pMakeItemTbl(public_size)
            pSetItemColor(result)
            Return result
        End Function
        '■機能：アイテムを作成します。
        Protected Overloads Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
            Dim t As BoxView.CElmTableImg = pMakeItemTbl(TblSize)
            pSetItemColor(t)
            v_oItemMgr.AddItem(t)
        End Sub
        Protected Overloads Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As Size)
            ' Builds the table from a size zoomed to v_szSize instead of from TblSize.
            Dim pub As CTblSize = TblSize.ZoomedSize(v_szSize)
            Dim t As BoxView.CElmTableImg = pMakeItemTbl(pub)
            pSetItemColor(t)
            v_oItemMgr.AddItem(t)
        End Sub
        Private Sub pSetItemColor(ByVal v_oItemTbl As BoxView.CElmTableImg)
            ' VB array bounds make this (ProcList.Count + 1) by (ClmCnt + 1). Row 0 and column 0
            ' are never filled, so pattern cell (r, c) is coloured at (r + 1, c + 1); cell (0, 0),
            ' for example, lands at (1, 1). Cells holding any other value stay Nothing.
            Dim colors(ProcList.Count, ClmCnt) As Object
            With PtrnTbl
                Dim cc_t As Color = GetViewBgColorExt(CApConf.ELogicExpColor.COND_T)
                Dim cc_f As Color = GetViewBgColorExt(CApConf.ELogicExpColor.COND_F)
                Dim cc_p As Color = GetViewBgColor()
                For r As Integer = 0 To (.PtrnCnt - 1)
                    For c As Integer = 0 To (.TargetCnt - 1)
                        Select Case .PtrnVal(r, c)
                            Case CCodeTblTargetCond.ETTblVal.VAL_T
                                colors(r + 1, c + 1) = cc_t
                            Case CCodeTblTargetCond.ETTblVal.VAL_F
                                colors(r + 1, c + 1) = cc_f
                            Case CCodeTblTargetCond.ETTblVal.VAL_NONE
                                colors(r + 1, c + 1) = cc_p
                            Case Else
                                Continue For
                        End Select
                    Next
                Next
            End With
            v_oItemTbl.SetColorTbl(colors)
        End Sub
        '***********************************************
        '**** 内部処理関数
        '***********************************************
        Protected Overloads Overrides Function pCreateClone() As CBaseElm
            ' A clone starts as a fresh CLogicTruth from GetNewRec.
            Return GetNewRec()
        End Function
        '***********************************************
        '**** 内部処理関数
        '***********************************************
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CLogicTruth
        End Function
        Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
            Return CApConf.ELogicExpColor.TRUTH_LOGIC
        End Function
        ''' <summary>If-Else部構造作成に使用</summary>
        Private Class CIfElm
            ''' <summary>
            ''' Condition column tested at this node, set by MakeCode whenever a row passes through.
            ''' </summary>
            Public Cond As CActionCond = Nothing
            ''' <summary>値がNone(なにもしない)のケース。</summary>
            Public NextNone As CIfElm = Nothing
            ''' <summary>値がT(真)のケース。</summary>
            Public NextT As CIfElm = Nothing
            ''' <summary>値がF(偽)のケース。</summary>
            Public NextF As CIfElm = Nothing
            ''' <summary>この分岐エレメントが条件部の「行」のエレメントの場合に使用する。</summary>
            Public OprtCode As String = ""
            ''' <summary>
            ''' Returns the child for the given cell value, creating it on first use; any other
            ''' value returns Nothing.
            ''' </summary>
            Public Function GetNext(ByVal v_eKind As CCodeTblTargetCond.ETTblVal) As CIfElm
                Dim ret As CIfElm = Nothing
                Select v_eKind
                    Case CCodeTblTargetCond.ETTblVal.VAL_NONE
                        If NextNone Is Nothing Then
                            NextNone = New CIfElm
                        End If
                        ret = NextNone
                    Case CCodeTblTargetCond.ETTblVal.VAL_T
                        If NextT Is Nothing Then
                            NextT = New CIfElm
                        End If
                        ret = NextT
                    Case CCodeTblTargetCond.ETTblVal.VAL_F
                        If NextF Is Nothing Then
                            NextF = New CIfElm
                        End If
                        ret = NextF
                End Select
                Return ret
            End Function
        End Class
        '***********************************************
        '**** 初期化
        '***********************************************
        Public Sub New()
            ' Each instance starts with its own new condition table, which ExchangeExpInf from
            ' another truth table can replace.
            m_eElmType = CActionBase.EElmType.TRUTH
            m_sMdlDscn = CWordResLogics.Inst.ELM_NM_LOGIC_TTBL()
            m_recCondTblBase = CCodeTblTargetCond.GetNewRec
        End Sub
    End Class

End Namespace
