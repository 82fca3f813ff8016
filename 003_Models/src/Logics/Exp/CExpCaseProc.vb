' Models a "Case" (switch) logic element and produces its code. The first target of the condition
' table is the switch subject. MakeCode goes through the process list in order: it pairs each
' process with its condition and optional comment/memo text, and adds a case to a SwitchModule. A
' blank condition becomes the default branch, and if there is none an empty default is added.
' ExchangeExpInf adapts the condition table when the element is converted from another element
' type.
Imports Models.Mdl
Imports Models.CodeGen.CCom.MakeBlock

Namespace Logics.Exp
Public Class CExpCaseProc
    Inherits CActionMultiCondProcBase

#Region "定数定義"

    Public Overrides ReadOnly Property ExpSymbol() As String
        Get
            Return "Case"
        End Get
    End Property

#End Region

#Region "変数定義"

    Public Property Target() As String
        Get
            ' The switch subject is the first target of the condition table.
            Return CondTbl2.TargetAry(0)
        End Get
        Set(ByVal Value As String)
            ' With no target column yet, one is added first so that index 0 exists before it is
            ' written.
            If CondTbl2.TargetCnt = 0 Then
                Me.AddCond()
            End If
            CondTbl2.TargetAry(0) = Value
        End Set
    End Property

    Public ReadOnly Property CondTbl2() As Logics.Exp.CCodeTblCond
        Get
            ' The table is created as a CCodeTblCond in the constructor; ExchangeExpInf may later
            ' replace it with another element's table.
            Return CType(CondTblBase, Logics.Exp.CCodeTblCond)
        End Get
    End Property
#End Region

#Region "Initの追加処理"

    '========================================
    'デフォルト情報を作成する
    Public Overrides Sub SetDefaultInfo()
        MyBase.SetDefaultInfo()
    End Sub

#End Region

#Region "論理式制御部作成"

    '========================================
    'コントロールの生成
    Public Overrides Function CreateEditCtrl() As TActionBase
        Return New TActionCaseProc()
    End Function

#End Region

#Region "コード作成"

    '========================================
    'Caseのコードを生成する
    Public Overrides Function MakeCode() As String

        'コメントとメモを作成
        Dim slComMemo As Util.CList = MyBase.SettingTbl.MakeCode()
        ' Becomes True once a blank condition has been emitted as the default branch.
        Dim bNoDef As Boolean = False

        Dim oSw As New SwitchModule(Me.Target)
        For i As Integer = 0 To Me.ProcList.Count - 1
            Dim strComMemo As String = ""

            ' The comment/memo list may be shorter than the process list; processes beyond it get
            ' no comment.
            If i < slComMemo.Count Then
                strComMemo = CStr(slComMemo.Item(i))
            End If

            'プロセスのコードを作る
            Dim strProcCode As String = CType(Me.ProcList.Item(i), CActionBase).MakeCode()

            'コメントとメモを追加
            If strComMemo.Trim.Length > 0 And strProcCode.Trim.Length > 0 Then
                strProcCode = strComMemo & vbCrLf & strProcCode
            Else
                strProcCode = strComMemo & strProcCode
            End If

            '条件のコードを作る
            Dim oCond As Logics.Exp.CActionCond = Me.CondTbl2.Cond(i, 0)
            ' A logical condition expands into several case labels. Only the last label carries
            ' the process code, so three values give two empty labels followed by one label with
            ' the body.
            If oCond.IsLogical Then
                Dim slCondList As Util.CList = oCond.MakeCondList()
                For j As Integer = 0 To slCondList.Count - 1
                    Dim strCondList As String = CStr(slCondList.Item(j))
                    If j < (slCondList.Count - 1) Then
                        oSw.AddCase(strCondList, "", False)
                    Else
                        oSw.AddCase(strCondList, strProcCode, True)
                    End If
                Next
            Else
                Dim strCond As String = oCond.MakeCode()
                If strCond.Trim.Length > 0 Then
                    oSw.AddCase(strCond, strProcCode, True)
                Else
                    oSw.AddDefault(strProcCode)
                    bNoDef = True
                    Exit For
                End If
            End If
        Next

        ' Without a blank condition an empty default is added, so the output always has a default
        ' branch.
        If bNoDef = False Then
            oSw.AddDefault("")
        End If

        Return oSw.GetCode()
    End Function

#End Region

#Region "Formの追加処理"

    '========================================
    'ユーザ情報の交換を行う
    Public Overrides Sub ExchangeExpInf(ByVal v_eTypeFr As CActionBase.EElmType, ByVal v_recExpFr As Logics.Exp.CActionBase)
        MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)

        Select Case v_eTypeFr
            Case CActionBase.EElmType.G_CASE
                ' Converting from another Case takes over that element's condition table as it is.
                With CType(v_recExpFr, CExpCaseProc)
                    Me.m_recCondTblBase = .m_recCondTblBase
                End With
            Case CActionBase.EElmType.G_MULTI_COND
                With CType(v_recExpFr, CExpMultiCondProc)
                    Me.m_recCondTblBase = .CondTblBase
                    ' Keeps only the first target column. The bound is evaluated once, so with 3
                    ' targets the loop runs twice, removing index 1 each time, and 1 target
                    ' remains.
                    For icl As Integer = 0 To Me.CondTblBase.TargetCnt - 2
                        Me.RemoveCond(1)
                    Next
                End With
            Case CActionBase.EElmType.TRUTH
                With CType(v_recExpFr, Logics.Exp.CLogicTruth)
                    ' From a truth table, removes as many columns as the source had targets minus
                    ' one, always at index 1.
                    For icl As Integer = 0 To .CondTblBase.TargetCnt - 2
                        Me.TblSize.RemoveClm(1)
                    Next
                End With
            ' If and If-Else conversions need nothing beyond the base exchange.
            Case CActionBase.EElmType.G_IF,
                 CActionBase.EElmType.G_IF_ELSE
            Case Else
        End Select
    End Sub

    '複製用メソッド
    Protected Overrides Function pCreateClone() As CBaseElm
        ' Returns a fresh Case element, with the type, description and empty condition table set
        ' by the constructor.
        Return GetNewRec()
    End Function
    '新規作成時に呼び出す
    Friend Shared Function GetNewRec() As CBaseElm
        Return New CExpCaseProc()
    End Function
#End Region

    '========================================
    '色情報のIDを取得する I：入力I/F O：出力I/F  E：それ以外
    Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
        Return CApConf.ELogicExpColor.CASE_UNIT
    End Function

#Region "生成と破棄"

    '========================================
    'コンストラクタ
    Public Sub New()
        ' Sets the element type, the localized "Case" description and a new condition table, so
        ' CondTbl2's cast holds from the start.
        m_eElmType = CActionBase.EElmType.G_CASE
        m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_CASE()
        m_recCondTblBase = CCodeTblCond.GetNewRec()
    End Sub

#End Region

End Class
End Namespace
