' Two loop elements for the logic model: a condition-driven While loop and a count-driven For
' loop, both built on CActionCondProc. Each constructor fixes the element type and description.
' Copy, HasDiff and XML save/load call the base first and then handle the class's own fields.
' MakeCode hands the condition or the counter, plus the code of the body expression (ProcExp), to
' a block builder. The For loop also lays out a two-row table image: a fixed 20-pixel header
' showing the range and a body cell drawn from ProcExp. Option Strict Off lets integers be
' assigned into String fields here by implicit conversion.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports Models.Mdl
Imports Util

Namespace Logics.Exp
    '─────────────────────────────────────
    '　○　While 連
    '─────────────────────────────────────
    Public Class CActionLoopProc
        Inherits CActionCondProc

        ':プロパティ
        Private m_bJudgeFinal As Boolean = False
        ''' <summary>
        ''' This flag is copied, compared and persisted, but MakeCode in this class does not read
        ''' it.
        ''' </summary>
        Public Property JudgeFinal() As Boolean
            Get
                JudgeFinal = m_bJudgeFinal
            End Get
            Set(ByVal Value As Boolean)
                m_bJudgeFinal = Value
            End Set
        End Property

        Public Overrides ReadOnly Property ExpSymbol() As String
            Get
                ExpSymbol = "While"
            End Get
        End Property


        Public Overrides Sub DrawSymbol(ByVal g As Graphics, ByVal v_rctArea As Rectangle)
            pDrawLoopSymbol(g, v_rctArea)
        End Sub


        ''' <summary>
        ''' The element type and description set here are the values the base class reports for this
        ''' loop kind.
        ''' </summary>
        Public Sub New()
            m_eElmType = EElmType.LOOP_WHILE
            m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_LOOP
        End Sub
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)

            ' Copy writes into the argument, so the target must be a CActionLoopProc or DirectCast
            ' throws InvalidCastException.
            DirectCast(v_mdlData, CActionLoopProc).m_bJudgeFinal = m_bJudgeFinal
        End Sub
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            ' Base fields are compared first and any base difference returns at once, so the flag
            ' is checked only when everything else matches.
            If MyBase.HasDiff(v_mdlData) = True Then Return True

            If DirectCast(v_mdlData, CActionLoopProc).m_bJudgeFinal <> m_bJudgeFinal Then Return True

            Return False
        End Function
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            With v_ndGroup
                ' Only a True flag is written. On load, a missing node leaves the field at its
                ' prior value, which is False on a new instance.
                If m_bJudgeFinal = True Then .AddData("JUDGE_FINAL", CStr(m_bJudgeFinal))
            End With
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With v_ndGroup
                If .ChildExists("JUDGE_FINAL") = True Then
                    ' CStr(True) was saved as "True", which CBool converts back.
                    m_bJudgeFinal = CBool(.GetChildVal("JUDGE_FINAL"))
                End If

            End With
        End Sub

        Public Overrides Function CreateEditCtrl() As TActionBase
            CreateEditCtrl = New TActionLoop
        End Function

        Public Overrides Function MakeCode() As String
            Dim oModLoop = New CodeGen.CCom.MakeBlock.LoopModule()

            ' The condition code is set before the body code is added. Both Cond and ProcExp come
            ' from the base class and must exist.
            oModLoop.SetCond(Cond.MakeCode())
            oModLoop.AddCode(ProcExp.MakeCode())

            Return oModLoop.GetCode()
        End Function

        Public Overrides Sub ExchangeExpInf(ByVal v_eTypeFr As EElmType, ByVal v_recExpFr As CActionBase)
            MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)

        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            ' Returns a new default instance and carries over no field values itself.
            Return GetNewRec()
        End Function

        Friend Shared Function GetNewRec() As CBaseElm
            GetNewRec = New CActionLoopProc
        End Function

        Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
            Return CApConf.ELogicExpColor.LOOP_UNIT
        End Function

    End Class

    '─────────────────────────────────────
    '　○　回数指定ループ
    '─────────────────────────────────────
    Public Class CLogicExpCntLoopProc
        Inherits CActionCondProc

        ''' <summary>
        ''' The count is held as text, so it may be a literal number or an expression. MakeTblItem
        ''' treats the two differently.
        ''' </summary>
        Private m_sCnt As String = ""
        Public Property Cnt() As String
            Get
                Cnt = m_sCnt
            End Get
            Set(ByVal Value As String)
                m_sCnt = Value
            End Set
        End Property

        Private m_sVarNm As String = ""
        Public Property VarNm() As String
            Get
                Return m_sVarNm
            End Get
            Set(ByVal Value As String)
                m_sVarNm = Value
            End Set
        End Property


        Public Overrides ReadOnly Property ExpSymbol() As String
            Get
                Return "For"
            End Get
        End Property

        Public Overrides Sub DrawSymbol(ByVal g As Graphics, ByVal v_rctArea As Rectangle)
            pDrawLoopSymbol(g, v_rctArea)
        End Sub

        Public Sub New()
            m_eElmType = EElmType.LOOP_FOR
            m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_LOOP_BY_CNT
        End Sub
        Public Overrides Sub ExchangeExpInf(ByVal v_eTypeFr As EElmType, ByVal v_recExpFr As CActionBase)
            MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)

        End Sub

        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)

            Dim mdlCopy As CLogicExpCntLoopProc = DirectCast(v_mdlData, CLogicExpCntLoopProc)

            mdlCopy.m_sCnt = m_sCnt
            mdlCopy.m_sVarNm = m_sVarNm
        End Sub
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) = True Then Return True

            With DirectCast(v_mdlData, CLogicExpCntLoopProc)
                If .m_sCnt <> m_sCnt Then Return True
                If .m_sVarNm <> m_sVarNm Then Return True
            End With

            Return False
        End Function

        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            With v_ndGroup
                ' Both values are always written, even when empty, because GetInfoByNode below
                ' reads them without checking that they exist.
                .AddData("CNT", m_sCnt)
                .AddData("VAR_NM", m_sVarNm)
            End With
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)

            With v_ndGroup
                m_sCnt = .GetChildVal("CNT")
                m_sVarNm = .GetChildVal("VAR_NM")
            End With
        End Sub

        Public Overrides Sub SetDefaultInfo()
            MyBase.SetDefaultInfo()

            ' The integer 10 is stored as the string "10" through implicit conversion.
            m_sCnt = 10
            m_sVarNm = "i"
        End Sub

        Public Overrides Function CreateEditCtrl() As TActionBase
            Return New TActionLoopByCnt
        End Function

        Public Overrides Function MakeCode() As String

            Dim oModLoop = New Models.CodeGen.CCom.MakeBlock.ForLoopModule() With
                           {
                               .NeedVarDcln = True
                           }

            ' The variable name and count text are passed as they are, so a non-numeric count goes
            ' into the generated loop unchanged.
            oModLoop.SetVarCount(m_sVarNm, m_sCnt)

            oModLoop.AddCode(ProcExp.MakeCode())

            Return oModLoop.GetCode()
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        Friend Shared Function GetNewRec() As CBaseElm
            GetNewRec = New CLogicExpCntLoopProc
        End Function

        Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor

            Return CApConf.ELogicExpColor.COUNT_LOOP_UNIT

        End Function

        ''' <summary>
        ''' The caller's size table is adjusted in place before the cells are built, so the arrays
        ''' it passes in are changed.
        ''' </summary>
        Public Overrides Function MakeTblItem(ByVal v_oModTblSize As Models.Mdl.Sb.CTblSize) As BoxView.CElmTableImg

            Dim sStruct = New BoxView.CElmTableImg

            With v_oModTblSize
                .CellWidthAry(0) -= 1 : .CellHeightAry(0) -= 1 ' 罫線分の 1 ピクセルを細くする

                ' 左セル "for - > ..." の高さを 20 にする
                Dim iAjustHeight = 20 - .CellHeightAry(0)

                ' The header row is forced to exactly 20 and the difference goes to row 1, so
                ' total height is unchanged. For example, heights 29 and 100 become 20 and 109.
                .CellHeightAry(0) += iAjustHeight
                .CellHeightAry(1) -= iAjustHeight

                ' The cell sizes are taken after the adjustments, so the image uses the shrunken
                ' widths and shifted heights.
                sStruct.InitCellSize(.CellWidthAry, .CellHeightAry)
            End With

            ' 最終変数に入る数を求める (変数が数字の場合は1を減じる)
            Dim sSetCnt = Me.Cnt + " - 1" : If Util.CCommon.IsIntNum(Me.Cnt) = True Then sSetCnt = (Integer.Parse(Me.Cnt) - 1)

            ' for( i : 0 -> 9 )
            Dim sForExp = Me.ExpSymbol & " ( " & Me.VarNm & " : 0 -> " & sSetCnt & " )"

            ' セル内容 color の利用
            Dim sCell = New Object(1, 0) {}, bgcBack = New Object(1, 0) {}

            With v_oModTblSize
                ' With Cnt "10" and VarNm "i" the header reads "For ( i : 0 -> 9 )". With Cnt "n"
                ' it reads "For ( i : 0 -> n - 1 )".
                sCell(0, 0) = sForExp : bgcBack(0, 0) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_COND)
                ' The body is rendered at the adjusted size of cell (1, 0), so it gets the height
                ' taken from the header.
                sCell(1, 0) = Me.ProcExp.GetCodeOrImage(.GetCellSize(1, 0)) : bgcBack(1, 0) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)
            End With

            ' The tables are two rows by one column, matching row 0 as the header and row 1 as the
            ' body.
            sStruct.SetByTbl(sCell)
            sStruct.SetColorTbl(bgcBack)

            ' 上セルは幅と高さが固定でないと枠が固定でなくなってしまう
            sStruct.SetFixHeightCell(0)
            Return sStruct
        End Function

    End Class

End Namespace
