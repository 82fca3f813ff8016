' Edits a pattern table: the leading columns hold condition targets, the next columns hold setting
' targets, and the last column holds one nested action panel per pattern row. SetInfo builds every
' header before any row from the CActionMultiCondProcBase in DataInfo, and GetInfo copies headers,
' cells and nested panels back into it. A condition column shows code labels when its header has
' text and nested editor panels when the header is blank, and pSetTarget swaps them when an edit
' crosses that line. One shared text box edits any label in place, and the row and column menus
' change model and grid together, then renumber label positions.
Imports Util
Imports Models.Logics.Exp
Imports Models.Logics.Exp.CLogicState

'
'マルチプルパターン処理の基本クラス
'
Partial Public Class TActionMultiCondProcBase
    Inherits TActionBase

    '比較対象選択メニュー
    Private Enum ESelectionMenu
        '選択しました
        SELECTION
        '定義を参照した
        VIEW_DEF
    End Enum
    Private Enum ECondMenu
        TO_LOGICAL
        TO_CODE
    End Enum
    '列ヘッダーメニュー計置
    Private Enum EClmMenu
        '条件を追加しました
        ADD_COND
        '条件を削除しました
        REMOVE_COND
        '設定を追加しました
        ADD_SETTING
        '設定を削除しました
        REMOVE_SETTING
        '設定対象を選択しました
        TARGET_SETTING
        '各挙動要素を参照したい
        TARGET_SETTING_STD_ELM
        '定義を参照したい
        VIEW_DEF
    End Enum

    '対象の種別
    Protected Enum ETargetKind
        ''' <summary>
        ''' STR keeps the value as plain code text with no model element. DT values are resolved
        ''' against the data item's value group and STD_ELM values against a state group. EVNT is
        ''' only rendered for headers, so a cell under an EVNT header falls back to STR because no
        ''' case resolves it.
        ''' </summary>
        STR
        DT
        EVNT
        STD_ELM
    End Enum
    ''' <summary>
    ''' Adds the grid slot a label sits in, so handlers and the shared editor can map a label back
    ''' to its row and column; row -1 denotes a column header.
    ''' </summary>
    Protected Class TLblExt
        Inherits TComLblDef
        '位置
        Public CellPos As CCellPos
    End Class

    ''' <summary>
    ''' Keeps the stored value in Tag rather than Text, so the displayed Text (a title or view code)
    ''' can differ from the name written into the model, and pairs it with the element and kind it
    ''' was resolved to.
    ''' </summary>
    Protected Class TLblMdlInfo
        Inherits TLblExt
        Public Overrides Property Val() As String
            Get
                ' An unset Tag reads as an empty string, so callers can Trim and measure Val
                ' without a null check.
                If Me.Tag Is Nothing Then
                    Return ""
                End If
                Return CType(Me.Tag, String)
            End Get
            Set(ByVal value As String)
                Me.Tag = value
            End Set
        End Property

        '種別
        Public TargetKind As ETargetKind = ETargetKind.STR
        'モデル要素
        Public MdlElm As Mdl.CBaseElm
    End Class


    '条件付き二項選択肢(単一二項選択の拡張)が不要な場合にTrueに設定する
    Protected m_bCondLabelFixed As Boolean = False
    Public Property CondLabelFixed() As Boolean
        Get
            Return m_bCondLabelFixed
        End Get
        Set(ByVal value As Boolean)
            m_bCondLabelFixed = value
        End Set
    End Property

    ''' <summary>条件が単一の場合に、条件の追加削除を禁止する場合にTrueに設定する</summary>
    Protected m_bCondIsSingle As Boolean = False

    '項選択メニュー
    Private WithEvents m_oRowMenu As New CComMnu

    '列ヘッダーメニュー
    Private WithEvents m_oClmMenu As New CMnu

    '解除対象選択メニュー
    Private WithEvents m_oTargetSelectMenu As New CComMnu

    '範囲選択参照文字列入力パネル

    Private WithEvents m_oText As New TComTxtMlt

    '並び変え時のゴミパネルリスト
    Private m_lstGabagePanelList As New CList

#Region "初期化"

    '
    'アイテムの初期化
    '
    Public Overrides Sub Init()
        ' Base initialization runs first, and the menus below are built only once here, so
        ' m_bCondIsSingle has to be set before Init for the condition add and remove entries to be
        ' left out.
        MyBase.Init()

        Dim sMsg As String = ""

        Dim oWordRes As CComWordRes = CComWordRes.Inst
        '行メニュー
        With Me.m_oRowMenu
            ' The row menu offers add, delete and move entries but no edit; its clicks arrive in
            ' m_oRowMenu_MenuClick2 with the row index in LinkData.
            .HasEdit = False
            .HasAdd = True
            sMsg = CMsgMgr.MakeMsg(oWordRes.ADD_SOME(), oWordRes.ROW(), "", "")
            .MenuTitle(CComMnu.EMenu.ADD) = sMsg
            .HasDelete = False
            .HasDelete = True
            sMsg = CMsgMgr.MakeMsg(oWordRes.DELETE_SOME(), oWordRes.ROW(), "", "")
            .MenuTitle(CComMnu.EMenu.DELETE) = sMsg
            .HasUpDown = True
        End With
        '列ヘッダーメニュー
        With Me.m_oClmMenu
            ' Condition add and remove entries exist only when the number of conditions may vary;
            ' the setting entries are always added.
            If Me.m_bCondIsSingle = False Then
                '追加メニュー
                sMsg = CMsgMgr.MakeMsg(oWordRes.ADD_SOME(), oWordRes.CONDITION(), "", "")
                .AddMenu(sMsg, EClmMenu.ADD_COND)
            End If
            sMsg = CMsgMgr.MakeMsg(oWordRes.ADD_SOME(), oWordRes.SETTING_TARGET(), "", "")
            .AddMenu(sMsg, EClmMenu.ADD_SETTING)
            If Me.m_bCondIsSingle = False Then
                '削除メニュー
                sMsg = CMsgMgr.MakeMsg(oWordRes.DELETE_SOME(), oWordRes.CONDITION(), "", "")
                .AddMenu(sMsg, EClmMenu.REMOVE_COND)
            End If
            sMsg = CMsgMgr.MakeMsg(oWordRes.DELETE_SOME(), oWordRes.SETTING_TARGET(), "", "")
            .AddMenu(sMsg, EClmMenu.REMOVE_SETTING)
            ' "データを選択"
            .AddNoEventMenu(oWordRes.TARGET_DATA_SELECT(), EClmMenu.TARGET_SETTING)
            ' The data selection entry is added as a parent without its own click event and starts
            ' hidden, as does the definition entry.
            .MenuVisible(EClmMenu.TARGET_SETTING) = False
            ' "定義を見る"
            .AddMenu(CComFrmWordRes.Inst.VIEW_DEF(), EClmMenu.VIEW_DEF)
            .MenuVisible(EClmMenu.VIEW_DEF) = False
        End With

        '解除対象選択メニュー
        With Me.m_oTargetSelectMenu

            ' Value menu for a body cell: pLabelRightClick refills the SELECTION parent with
            ' choices on every right-click, and picks arrive in
            ' m_oTargetSelectMenu_AddedMenuClick2.
            .HasDelete = False
            ' "値を選択"
            .AddNoEventMenu(oWordRes.VAL_SELECT(), ESelectionMenu.SELECTION)
            ' "定義を見る"
            .AddMenu(CComFrmWordRes.Inst.VIEW_DEF(), ESelectionMenu.VIEW_DEF)
            ' This menu's keys are the enum's numeric value as text, hence the CStr(CInt(...))
            ' conversion.
            .MenuVisible(CStr(CInt(ESelectionMenu.VIEW_DEF))) = False
        End With

        '範囲選択参照文字列入力パネル
        With Me.m_oText
            ' EnterToLeave makes Enter end editing, which fires m_oText_Leave and commits the text
            ' to the label being edited; Tab is not taken as input.
            .TextKind = TComTxtMlt.ETextKind.CODE_L
            .TabAccept = False
            .EnterToLeave = True
        End With

    End Sub

    '
    'リソースの初期化
    '
    Protected Overrides Sub pLoadRes()

        MyBase.pLoadRes()

    End Sub
#End Region

#Region "ダンプ"


    Public Overrides Sub Term()

        ' Releases handlers in the same column order the table was built: condition headers,
        ' setting headers, then per row the condition cells, the setting labels and the nested
        ' action panel in the last column.
        MyBase.Term()

        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
        With Me.pnlCtlTbl
            Dim iCondCnt As Integer = recExp.CondTblBase.TargetCnt

            '条件対象のヘッダーを処理
            For I As Integer = 0 To iCondCnt - 1
                pCondHeaderTerm(I)
            Next

            '条件値のヘッダーを処理
            For iClm As Integer = iCondCnt To .ClmCnt - 2
                ' Columns from the condition count up to ClmCnt - 2 are setting columns; ClmCnt -
                ' 1 is the action panel and is left out of this loop.
                pLabelTerm(pTargetLabel(iClm))
            Next

            For iRow As Integer = 0 To .RowCnt - 1
                For iClm As Integer = 0 To iCondCnt - 1
                    pCondCellTerm(iRow, iClm)
                Next

                For iClm As Integer = iCondCnt To .ClmCnt - 2
                    pLabelTerm(Me.pValLabelOfMdl(iRow, iClm))
                Next

                Me.pGetPanel(iRow, .ClmCnt - 1).Term()
            Next

        End With

        ' Editor panels replaced by labels in pExchangeCondCell are parked in this list instead of
        ' being disposed at swap time; they are unhooked, terminated and disposed here.
        For Each oAction As TActionBase In Me.m_lstGabagePanelList
            RemoveHandler oAction.ElmSelected, AddressOf m_pnlProcElm_ElmClick
            RemoveHandler oAction.ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            RemoveHandler oAction.FlowSelected, AddressOf m_pnlProcElm_FlowClick
            RemoveHandler oAction.FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
            oAction.Term()
            oAction.Dispose()
        Next


    End Sub
#End Region

#Region "編集モード"
    Public Overloads Overrides Sub SetInsertAndSelectionMenu( _
            ByVal v_mnuInsertMenu As CComMnuInsert, _
            ByVal v_bHasDlyOprt As Boolean, _
            ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        ' Only controls that are action panels receive the menus: condition headers and cells in
        ' label form are skipped, and the nested panel in the last column always receives them.
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)

        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
        With Me.pnlCtlTbl
            Dim iCondCnt As Integer = recExp.CondTblBase.TargetCnt

            '条件対象のヘッダーを処理
            For I As Integer = 0 To iCondCnt - 1
                ' pCondHeaderIsLabel returns True in this class, so headers are passed on only
                ' when a derived class makes them panels.
                If Not Me.pCondHeaderIsLabel(I) Then
                    Me.pTargetPanel(I).SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
                End If
            Next

            For iRow As Integer = 0 To .RowCnt - 1
                '条件部
                For iClm As Integer = 0 To iCondCnt - 1
                    If Not Me.pCondCellIsLabel(iClm) Then
                        Me.pGetPanel(iRow, iClm).SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
                    End If
                Next


                Me.pGetPanel(iRow, .ClmCnt - 1).SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
            Next

        End With

    End Sub
    Public Overloads Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)

        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
        With Me.pnlCtlTbl
            Dim iCondCnt As Integer = recExp.CondTblBase.TargetCnt

            '条件対象のヘッダーを処理
            For I As Integer = 0 To iCondCnt - 1
                ' Uses the same label tests as SetInsertAndSelectionMenu: labels are skipped and
                ' edit mode is pushed only to nested action panels.
                If Not Me.pCondHeaderIsLabel(I) Then
                    Me.pTargetPanel(I).SetEditMode(v_bEditable)
                End If
            Next

            For iRow As Integer = 0 To .RowCnt - 1
                '条件部
                For iClm As Integer = 0 To iCondCnt - 1
                    If Not Me.pCondCellIsLabel(iClm) Then
                        Me.pGetPanel(iRow, iClm).SetEditMode(v_bEditable)
                    End If
                Next

                Me.pGetPanel(iRow, .ClmCnt - 1).SetEditMode(v_bEditable)
            Next

        End With

    End Sub
#End Region

#Region "ロジック式部品データモデルの読み込み"

    Public Overrides Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.SetInfo(v_recLogicExp)

        ' Layout is suspended while the whole grid is rebuilt and resumed in reverse order at the
        ' end.
        Me.SuspendLayout()
        Me.pnlCtlTbl.SuspendLayout()

        With DirectCast(v_recLogicExp, Models.Logics.Exp.CActionMultiCondProcBase)
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSettingCnt As Integer = .SettingTbl.TargetCnt
            Dim iClmCnt As Integer = .ClmCnt

            ' The grid gets one row per pattern in ProcList and the model's column count; the
            ' headers and then the rows fill it.
            Me.pnlCtlTbl.ResetTbl(.ProcList.Count, iClmCnt)
            Me.pnlCtlTbl.SetCellSizeAry(.TblSize)

            '条件対象のヘッダーを処理
            For I As Integer = 0 To .CondTblBase.TargetCnt - 1
                ' Headers are built before any row because cell construction reads them:
                ' pCondCellIsLabel tests the header text, and pSetValLabelByVal copies the
                ' header's kind and model element.
                Me.pCreateCondHeaderLabel(I)
                ' False means no exchange, because the row cells do not exist yet.
                Me.pSetCondTarget(I, .CondTblBase(I), False)
            Next

            '設定対象の処理
            With .SettingTbl
                For I As Integer = 0 To .TargetCnt - 1
                    ' Setting header indices start right after the condition columns; for example,
                    ' with 2 conditions the first setting header is column 2.
                    Me.pCreateSettingHeaderLabel(iCondCnt + I)
                    Me.pSetSettingTarget(iCondCnt + I, .TargetAry(I))
                Next
            End With

            '項数の処理
            For iRow As Integer = 0 To .ProcList.Count - 1
                Me.pInitRow(iRow)
            Next
        End With

        Me.pnlCtlTbl.ResumeLayout()
        Me.ResumeLayout()

    End Sub

    Public Overrides Sub GetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.GetInfo(v_recLogicExp)

        With DirectCast(v_recLogicExp, Models.Logics.Exp.CActionMultiCondProcBase)
            ' Writes back in the same layout SetInfo read: sizes, then headers, then each row's
            ' condition cells, setting values and nested action.
            Me.pnlCtlTbl.GetCellSizeAry(.TblSize)

            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSettingCnt As Integer = .SettingTbl.TargetCnt
            ' Condition columns plus setting columns plus one for the action panel; for example 2
            ' + 1 + 1 = 4, so the action sits in column 3.
            Dim iClmCnt As Integer = iCondCnt + iSettingCnt + 1


            For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
                Me.pGetTargetCondPanelInfo(iClm, .CondTblBase)
            Next

            With .SettingTbl

                For I As Integer = 0 To .TargetCnt - 1
                    ' Only the stored Val reaches the model, never the displayed Text.
                    .TargetAry(I) = Me.pTargetLabel(iCondCnt + I).Val()
                Next

            End With


            For iRow As Integer = 0 To .ProcList.Count - 1
                For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
                    ' Label cells are parsed back with ImportCode; panel cells write into the
                    ' model cell object they were built from.
                    Me.pGetCellCondPanelInfo(iRow, iClm, .CondTblBase)
                Next

                With .SettingTbl
                    For iClm As Integer = 0 To .TargetCnt - 1
                        .SettingVal(iRow, iClm) = Me.pValLabelOfMdl(iRow, iCondCnt + iClm).Val
                    Next
                End With

                Dim oProc As CActionBase = CType(.ProcList(iRow), Models.Logics.Exp.CActionBase)
                ' Each nested panel writes into the pattern at the same ProcList index, so grid
                ' row order must match ProcList order, which the row menu keeps by moving both.
                Me.pGetPanel(iRow, iClmCnt - 1).GetInfo(oProc)
            Next

        End With

    End Sub
#End Region

#Region "ロジック式部品の正当性チェック"
    Public Overrides Function ChkValid() As Boolean
        With DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

            ' Stops at the first failure, opens the shared editor on the offending label before
            ' warning, and returns False. Condition columns are not checked here; the nested
            ' action panels check themselves.
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSettingCnt As Integer = .SettingTbl.TargetCnt
            Dim iClmCnt As Integer = iCondCnt + iSettingCnt + 1

            '設定対象を処理
            For iClm As Integer = 0 To .SettingTbl.TargetCnt - 1
                Dim sText As String = _
                    Me.pTargetLabel(iCondCnt + iClm).Val

                ' A setting header must not be blank, while blank setting values in rows are
                ' accepted.
                If sText.Trim.Length = 0 Then
                    '入力してください
                    Me.pViewAndHighlightLabel(Me.pTargetLabel(iCondCnt + iClm))
                    CMsgMgr.ViewWarn( _
                        CComMsgRes.NOT_INPUT, _
                        CComWordRes.Inst.SETTING_TARGET(), _
                        "", "")

                    Return False
                End If

                ' A semicolon is refused in setting headers and setting values alike.
                If sText.IndexOf(";") >= 0 Then
                    '入力してください
                    Me.pViewAndHighlightLabel(Me.pTargetLabel(iCondCnt + iClm))
                    CMsgMgr.ViewWarn( _
                        CMsgResLogics.NO_SEMICOLON, _
                        "", _
                        "", "")

                    Return False
                End If

            Next

            '説明
            For iRow As Integer = 0 To .ProcList.Count - 1

                '設定対象を処理
                For iClm As Integer = 0 To .SettingTbl.TargetCnt - 1
                    Dim sText As String = _
                        Me.pValLabel(iRow, iCondCnt + iClm).Val

                    If sText.IndexOf(";") >= 0 Then
                        '入力してください
                        Me.pViewAndHighlightLabel(CType(Me.pValLabel(iRow, iCondCnt + iClm), TLblMdlInfo))
                        CMsgMgr.ViewWarn( _
                            CMsgResLogics.NO_SEMICOLON, _
                            "", _
                            "", "")

                        Return False
                    End If

                Next

                ' A failing action panel receives focus so the user lands on it.
                If Me.pGetPanel(iRow, iClmCnt - 1).ChkValid = False Then
                    Me.pGetPanel(iRow, iClmCnt - 1).Focus()
                    Return False
                End If

                If Not Me.pGetPanel(iRow, iClmCnt - 1).pSemiColonChk Then
                    Return False
                End If


            Next

        End With

        Return True
    End Function
#End Region


#Region "処理部品タイトル説明の更新"
    ''' <summary>
    ''' Refreshes displayed texts in table order: condition headers, setting headers, then per row
    ''' the condition cells, setting labels and nested panel.
    ''' </summary>
    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()

        With DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

            '列数
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSetCnt As Integer = .SettingTbl.TargetCnt
            Dim iClmCnt As Integer = iCondCnt + iSetCnt + 1

            '条件対象
            For I As Integer = 0 To .CondTblBase.TargetCnt - 1
                Me.pCondHeaderUpdate(I)
            Next

            '条件値
            For iClm As Integer = 0 To .SettingTbl.TargetCnt - 1
                Me.pTargetLabelUpdate(iCondCnt + iClm)

            Next


            'セル
            For iRow As Integer = 0 To .ProcList.Count - 1

                For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1
                    Me.pCondCellUpdate(iRow, iClm)
                Next

                For iClm As Integer = 0 To .SettingTbl.TargetCnt - 1
                    Me.pValLabelUpdate(iRow, iCondCnt + iClm)
                Next

                Me.pGetPanel(iRow, iClmCnt - 1).UpdateDscnTitle()

            Next
        End With
    End Sub
#End Region
    '検索対象文字列のハイライト処理
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        ' Passes the search text to every header label, every label cell and every nested panel;
        ' condition cells go to the panel or the label depending on their current form.
        With DirectCast(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSettingCnt As Integer = .SettingTbl.TargetCnt
            '条件項目
            For iClm As Integer = 0 To CInt(.CondTblBase.TargetCnt) - 1
                If Me.pCondCellIsLabel(iClm) Then
                    CType(Me.pTargetLabel(iClm), TComLblDef).HighlightText(v_sTarget)
                Else
                    CType(Me.pTargetLabel(iClm), TComLblDef).HighlightText(v_sTarget)
                End If
            Next iClm

            '設定項目
            For iClm As Integer = 0 To CInt(.SettingTbl.TargetCnt) - 1
                CType(Me.pTargetLabel(iCondCnt + iClm), TComLblDef).HighlightText(v_sTarget)
            Next iClm

            '各行
            For iRow As Integer = 0 To CInt(.ProcList.Count) - 1
                For iClm As Integer = 0 To CInt(.CondTblBase.TargetCnt) - 1
                    If Not Me.pCondCellIsLabel(iClm) Then
                        Me.pGetPanel(iRow, iClm).HighlightText(v_sTarget)
                    Else
                        CType(Me.pValLabelOfMdl(iRow, iClm), TComLblDef).HighlightText(v_sTarget)
                    End If
                Next iClm
                '設定項目
                For iClm As Integer = 0 To CInt(.SettingTbl.TargetCnt) - 1
                    CType(Me.pValLabelOfMdl(iRow, iCondCnt + iClm), TComLblDef).HighlightText(v_sTarget)
                Next iClm

                '処理値
                Me.pGetPanel(iRow, .ClmCnt - 1).HighlightText(v_sTarget)

            Next iRow
        End With
    End Sub
    ''' <summary>名称のコードが存在するか否か</summary>
    ''' <param name="v_sNm">検査を行う名称</param>
    ''' <returns>名称がコード上存在する場合Trueを返す</returns>
    ''' <remarks>設定内容をコードに変換してから検査する</remarks>
    Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        '自身が含む場合はTrue
        If MyBase.ChkNmOnCode(v_sNm) Then
            Return True
        End If

        ' The grid is first written into DataInfo with GetInfo so that MakeCode reflects unsaved
        ' edits, which means this check also updates the model. The name is searched in the
        ' generated code from position 0, and any index of 0 or more counts as found.
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

            'C#コードに変換
            Me.GetInfo(CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase))

            Dim iChkIdx As Integer = _
                CSrchRep.SearchWordOnCCode(.MakeCode, v_sNm, 0, False)

            If iChkIdx >= 0 Then
                'みつかった
                Return True
            End If
        End With

        Return False
    End Function

    ''' <summary>名称のコードが存在した場合、置換する</summary>
    Public Overrides Sub ReplaceNmOnCode( _
        ByVal v_sBefNm As String, _
        ByVal v_sAftNm As String)
        '自身の置き換えを行う
        MyBase.ReplaceNmOnCode(v_sBefNm, v_sAftNm)

        'インプットを採集する
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

            ' Renames in place on the grid: label values are rewritten with ReplaceWord, and
            ' condition panels and the action panel replace inside themselves. The model receives
            ' the new names on the next GetInfo.
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            Dim iSettingCnt As Integer = .SettingTbl.TargetCnt
            Dim iClmCnt As Integer = iCondCnt + iSettingCnt + 1

            '条件設定データの値を採集する
            '条件対象のヘッダーを処理
            For I As Integer = 0 To .CondTblBase.TargetCnt - 1
                With Me.pTargetLabel(I)
                    .Val = CSrchRep.ReplaceWord(.Val, v_sBefNm, v_sAftNm)
                End With
            Next

            '設定項目のヘッダーを処理
            For I As Integer = 0 To .SettingTbl.TargetCnt - 1
                With Me.pTargetLabel(iCondCnt + I)
                    .Val = CSrchRep.ReplaceWord(.Val, v_sBefNm, v_sAftNm)
                End With
            Next

            For iRow As Integer = 0 To .ProcList.Count - 1

                '行の置き換えを行う
                For iClm As Integer = 0 To .CondTblBase.TargetCnt - 1

                    ' Label or panel form is decided by the column header, as everywhere else.
                    If Me.pCondCellIsLabel(iClm) Then
                        With Me.pValLabelOfMdl(iRow, iClm)
                            .Val = CSrchRep.ReplaceWord(.Val, v_sBefNm, v_sAftNm)
                        End With

                    Else
                        Me.pGetPanel(iRow, iClm).ReplaceNmOnCode(v_sBefNm, v_sAftNm)
                    End If
                Next

                For iSetIdx As Integer = 0 To .SettingTbl.TargetCnt - 1
                    With Me.pValLabelOfMdl(iRow, iCondCnt + iSetIdx)
                        .Val = CSrchRep.ReplaceWord(.Val, v_sBefNm, v_sAftNm)
                    End With

                Next

                'パターン処理の置き換えを行う
                Me.pGetPanel(iRow, iClmCnt - 1).ReplaceNmOnCode(v_sBefNm, v_sAftNm)

            Next iRow

        End With

    End Sub

    ''' <summary>
    ''' Flattens a data list into menu entries under one parent key. Groups are descended
    ''' recursively, so only non-group items become entries, each with its title, the key v_sPKey
    ''' &amp; item key, and the item as tag. In the column menu such a tag makes
    ''' m_oClmMenu_MenuClick take the item's name as header target.
    ''' </summary>
    Private Sub pSetRecListToMenu(ByVal v_mnuMenu As CMnu, ByVal v_acsRecList As Models.Mdl.Worker.Dt.CDtBaseList, ByVal v_sPKey As String)

        'DT一覧表示
        With v_acsRecList
            For iIdx As Integer = 0 To .Count - 1
                Dim recElm As Mdl.Worker.Dt.CDtBase = CType(.GetElm(iIdx), Mdl.Worker.Dt.CDtBase)

                If recElm.IsGrp Then
                    '記録項目群の場合、再帰呼び出し
                    pSetRecListToMenu( _
                        v_mnuMenu, _
                        recElm.AsGrp.DtList, _
                        v_sPKey)


                Else
                    '基本形の場合、作成
                    With CType(recElm, Mdl.Worker.Dt.CDtBase)


                        v_mnuMenu.AddMenu( _
                            v_sPKey, _
                            .Title, _
                            v_sPKey & .Key, _
                            recElm)

                    End With

                End If
            Next iIdx
        End With
    End Sub

    ''' <summary>
    ''' Each logic state in the list adds its own standard-variable entries under v_sPKey; the flag
    ''' is passed through unchanged.
    ''' </summary>
    Private Sub pSetStdElmListToMenu( _
        ByVal v_mnuMenu As CMnu, _
        ByVal v_acsElmList As Models.Mdl.CBaseList, _
        ByVal v_sPKey As String, _
        ByVal v_bIsJavaLike As Boolean)
        With v_acsElmList
            For iIdx As Integer = 0 To .Count - 1
                CType(.GetElm(iIdx), CLogicState).SetStdVarMenu(v_mnuMenu, v_sPKey, v_bIsJavaLike)
            Next

        End With
    End Sub

    '条件パターンの割り当て処理
    Protected Overridable Sub pCreateCondPanel( _
            ByVal v_iRow As Integer, _
            ByVal v_iClm As Integer, ByVal v_recCondTbl As Models.Logics.Exp.CCodeTblBase)

        With v_recCondTbl
            ' Header text decides the form: code text from the table becomes a label, and
            ' otherwise a nested panel is built from the table's cell object for this row and
            ' column.
            If Me.pCondCellIsLabel(v_iClm) Then
                'セルがコードでの場合
                Me.pCreateCondLabel(v_iRow, v_iClm, .GetCode(v_iRow, v_iClm))
            Else
                '各行のパネル
                Me.pnlCtlTbl(v_iRow, v_iClm) = pCreatePanel(.Cell(v_iRow, v_iClm))
            End If
        End With

    End Sub

    '行ごとの設定
    '行追加、行挿入した際に呼び出される
    Private Sub pCreateCondLabel(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_sText As String)
        'セルにコードの文字列が設定されている場合

        '値パネル割り当て
        Me.pnlCtlTbl(v_iRow, v_iClm) = pCreateCondLabel()

        'ラベル初期化
        pInitLabel(v_iRow, v_iClm)

        '表示名称枠、実態枠設定
        Me.pSetValLabelByVal(v_iRow, v_iClm, v_sText)

        ' The label is placed in the grid first because pInitLabel and pSetValLabelByVal both
        ' fetch it back by row and column; the background then marks it as a code cell.
        Me.pValLabel(v_iRow, v_iClm).BackColor = Me.DataInfo.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)

    End Sub

    Private Sub pCreateSettingLabel(ByVal v_iRow As Integer, ByVal v_iClm As Integer)

        ' Setting cells start empty; pInitRow fills them afterwards from SettingVal, while cells
        ' of a newly added setting column stay empty.
        Dim oLabel As TLblExt = pCreateSettingLabel()
        oLabel.BackColor = Me.DataInfo.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)
        Me.pnlCtlTbl(v_iRow, v_iClm) = oLabel

        'ラベル初期化
        pInitLabel(v_iRow, v_iClm)
    End Sub

    '列ごとの設定

    Protected Overridable Sub pCreateCondHeaderLabel(ByVal v_iClm As Integer)

        '選択対象設定    
        Dim oLabel As TLblExt = pCreateCondLabel()
        ' Row -1 addresses the column header, and pInitLabel(-1, ...) reads this header back
        ' through the same grid indexer that body cells use.
        Me.pnlCtlTbl.ClmHeader(v_iClm) = oLabel

        'ラベルの初期化
        Me.pInitLabel(-1, v_iClm)
    End Sub

    Private Sub pCreateSettingHeaderLabel(ByVal v_iClm As Integer)
        '選択対象設定
        Dim oLabel As TLblExt = pCreateSettingLabel()

        ' Setting headers get a fixed background, while the condition header color is set in
        ' pSetCondTarget depending on whether the header has text.
        oLabel.BackColor = Me.DataInfo.GetViewBgColorExt(CApConf.ELogicExpColor.HDR_SETTING)

        Me.pnlCtlTbl.ClmHeader(v_iClm) = oLabel

        'ラベルの初期化
        Me.pInitLabel(-1, v_iClm)
    End Sub

    '条件項目に対するラベル作成処理
    Protected Overridable Function pCreateCondLabel() As TLblExt
        ' All condition and setting headers and cells are TLblMdlInfo, which the casts in
        ' pValLabelOfMdl and pTargetLabel rely on.
        Return New TLblMdlInfo With {
            .TextAlign = TComLblDef.ETextAlign.CENTER,
            .TextAlignV = TComLblDef.ETextAlignV.CENTER}

    End Function

    '設定項目に対するラベル作成処理
    Protected Function pCreateSettingLabel() As TLblExt
        Return New TLblMdlInfo With {
                .TextAlign = TComLblDef.ETextAlign.CENTER,
                .TextAlignV = TComLblDef.ETextAlignV.CENTER}
    End Function

    '
    '各パネルの初期化
    '
    Protected Sub pInitLabel(ByVal v_iRow As Integer, ByVal v_iClm As Integer)

        ' Hooks double-click (opens the shared editor) and right-click (value or column menu) and
        ' records the label's slot; pLabelTerm removes the same two handlers.
        Dim oLabel As TLblExt = CType(Me.pnlCtlTbl(v_iRow, v_iClm), TLblExt)

        'イベントハンドラ
        AddHandler oLabel.MouseDoubleClick, AddressOf pLabelDoubleClick

        AddHandler oLabel.RightClick, AddressOf pLabelRightClick

        'クリック時の位置と値の管理設定
        Me.pValLabel(v_iRow, v_iClm).CellPos = New CCellPos(v_iRow, v_iClm)
    End Sub


    '
    'パネル終期化
    '
    Protected Sub pLabelTerm(ByVal v_oLbl As TComLblDef)

        'イベント除去
        RemoveHandler v_oLbl.MouseDoubleClick, AddressOf pLabelDoubleClick

        RemoveHandler v_oLbl.RightClick, AddressOf pLabelRightClick

    End Sub

    '条件パターンの値の取得処理
    Protected Overridable Sub pGetTargetCondPanelInfo( _
        ByVal v_iClm As Integer, _
        ByVal v_recCondTbl As Models.Logics.Exp.CCodeTblBase)
        ' Stores the condition header value into the condition table by column index.
        v_recCondTbl(v_iClm) = Me.pTargetLabel(v_iClm).Val
    End Sub
    '条件パターンの値の取得処理
    Protected Overridable Sub pGetCellCondPanelInfo( _
            ByVal v_iRow As Integer, _
            ByVal v_iClm As Integer, _
            ByVal v_recPanel As Models.Logics.Exp.CCodeTblBase)
        With v_recPanel
            If Me.pCondCellIsLabel(v_iClm) Then
                .ImportCode(Me.pValLabelOfMdl(v_iRow, v_iClm).Val, v_iRow, v_iClm)
            Else
                Me.pGetPanel(v_iRow, v_iClm).GetInfo(CType(.Cell(v_iRow, v_iClm), CActionBase))
            End If
        End With

    End Sub

    ''' <summary>
    ''' Default property, so Me(row, column) returns the grid control as a label; row -1 yields the
    ''' column header, as pInitLabel and pCorrectLabelPos use it.
    ''' </summary>
    Default Protected ReadOnly Property pValLabel(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As TLblExt
        Get
            Return CType(Me.pnlCtlTbl(v_iRow, v_iClm), TLblExt)
        End Get
    End Property
    Private ReadOnly Property pValLabelOfMdl(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As TLblMdlInfo
        Get
            Return CType(Me.pValLabel(v_iRow, v_iClm), TLblMdlInfo)
        End Get
    End Property

    ''' <summary>
    ''' Column headers as labels; pTargetPanel reads the same slot as an action panel for derived
    ''' classes whose headers are panels.
    ''' </summary>
    Protected ReadOnly Property pTargetLabel(ByVal v_iClm As Integer) As TLblMdlInfo
        Get
            Return CType(Me.pnlCtlTbl.ClmHeader(v_iClm), TLblMdlInfo)
        End Get
    End Property
    Protected ReadOnly Property pTargetPanel(ByVal v_iClm As Integer) As TActionBase
        Get
            Return CType(Me.pnlCtlTbl.ClmHeader(v_iClm), TActionBase)
        End Get
    End Property

    '値の割り当て処理(ロード時)

    Private Sub pSetValLabelByVal(ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_sText As String)
        'ラベルデータ取得
        Dim oValLabel As TLblMdlInfo = Me.pValLabelOfMdl(v_iRow, v_iClm)

        ' The cell inherits its kind from the column header, so the header must be set before its
        ' cells are filled.
        oValLabel.TargetKind = pTargetLabel(v_iClm).TargetKind


        ' Val is stored first and Text starts equal to it, and MdlElm is cleared so a stale
        ' element cannot survive a new value.
        oValLabel.Val = v_sText
        oValLabel.Text = oValLabel.Val
        oValLabel.MdlElm = Nothing
        '値があれば
        If oValLabel.Val.Trim().Length > 0 Then
            Dim recTargetMdlModel As Mdl.CBaseElm = pTargetLabel(v_iClm).MdlElm
            Select Case oValLabel.TargetKind
                Case ETargetKind.DT
                    ' Example: under a DT header whose value group lists a value with short name
                    ' A, typing A binds that value. If the short-name lookup fails, the full name
                    ' is tried. Without a value group nothing is bound.
                    With DirectCast(recTargetMdlModel, Models.Mdl.Worker.Dt.CDt)
                        If .ValGrp Is Nothing Then
                            Exit Select
                        End If
                        '列挙項目の場合、まず短名称で検索
                        oValLabel.MdlElm = .ValGrp.ValList.GetElmByNm(oValLabel.Val)
                        If oValLabel.MdlElm Is Nothing Then
                            '次に、長名称で検索
                            oValLabel.MdlElm = .ValGrp.GetValByFullNm(oValLabel.Val)
                        End If
                    End With
                Case ETargetKind.STD_ELM
                    ' The header's element is read as a state group, and the value is looked up by
                    ' state name.
                    With DirectCast(recTargetMdlModel, CLogicState.CStateGrp)
                        oValLabel.MdlElm = .GetStateByStateNm(oValLabel.Val)
                    End With

                Case ETargetKind.STR
                    oValLabel.Text = pMakeViewCode(oValLabel.Val)
            End Select
        End If
        ' Any value that did not resolve falls back to STR, so pValLabelUpdate reads MdlElm only
        ' for kinds that have one.
        If oValLabel.MdlElm Is Nothing Then
            oValLabel.TargetKind = ETargetKind.STR
        End If

        'ラベル表示の更新処理
        Me.pValLabelUpdate(v_iRow, v_iClm)

    End Sub

    Private Sub pValLabelUpdate(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        'ラベルデータ取得
        Dim oValLabel As TLblMdlInfo = Me.pValLabelOfMdl(v_iRow, v_iClm)

        ' A bound element rewrites the stored Val (the full value name or the state name for model
        ' code) and shows its title, so a value typed by short name is saved under its full name.
        ' STR keeps Val and shows it through pMakeViewCode.
        Select Case oValLabel.TargetKind
            Case ETargetKind.DT
                With CType(oValLabel.MdlElm, Mdl.Worker.Dt.CEnum.CIoValInf)
                    oValLabel.Val = .FullNm
                    oValLabel.Text = .Title
                End With

            Case ETargetKind.STD_ELM
                With CType(oValLabel.MdlElm, CLogicState.CElmState)
                    oValLabel.Val = .StateNmForMdlCode
                    oValLabel.Text = .Title
                End With

            Case ETargetKind.STR
                oValLabel.Text = pMakeViewCode(oValLabel.Val)
        End Select
    End Sub
    Private Sub pTargetLabelUpdate(ByVal v_iClm As Integer)
        'ラベルデータ取得
        Dim oValLabel As TLblMdlInfo = Me.pTargetLabel(v_iClm)

        ' Header display: DT and EVNT show the element title, STD_ELM the state group's variable
        ' title, and STR the view code of the stored text.
        Select Case oValLabel.TargetKind
            Case ETargetKind.DT, ETargetKind.EVNT
                oValLabel.Text = oValLabel.MdlElm.Title

            Case ETargetKind.STD_ELM
                With CType(oValLabel.MdlElm, CLogicState.CStateGrp)
                    oValLabel.Text = .StateVarTitle
                End With

            Case ETargetKind.STR
                oValLabel.Text = pMakeViewCode(oValLabel.Val)
        End Select
    End Sub

    Protected Function pGetPanel(ByVal v_iRow As Integer, ByVal v_iClm As Integer) As TActionBase
        Return CType(Me.pnlCtlTbl(v_iRow, v_iClm), TActionBase)
    End Function

    ''' <summary>
    ''' Overridable hooks for header and cell refresh, termination and form tests let a derived
    ''' class treat condition columns differently; the base versions use labels for headers and
    ''' header text for cells.
    ''' </summary>
    Protected Overridable Sub pCondHeaderUpdate(ByVal v_iClm As Integer)
        Me.pTargetLabelUpdate(v_iClm)
    End Sub
    '
    '更新処理
    '
    Protected Overridable Sub pCondCellUpdate(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        If Me.pCondCellIsLabel(v_iClm) Then
            Me.pValLabelUpdate(v_iRow, v_iClm)
        Else
            Me.pGetPanel(v_iRow, v_iClm).UpdateDscnTitle()
        End If
    End Sub

    Protected Overridable Sub pCondHeaderTerm(ByVal v_iClm As Integer)
        Me.pLabelTerm(Me.pTargetLabel(v_iClm))
    End Sub

    Protected Overridable Sub pCondCellTerm(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        ' Setting columns always hold labels, while condition columns hold a label or a panel
        ' depending on the header.
        If Me.pIsCondCell(v_iClm) Then
            If Me.pCondCellIsLabel(v_iClm) Then
                Me.pLabelTerm(Me.pValLabelOfMdl(v_iRow, v_iClm))
            Else
                Me.pGetPanel(v_iRow, v_iClm).Term()
            End If
        Else
            Me.pLabelTerm(Me.pValLabelOfMdl(v_iRow, v_iClm))
        End If
    End Sub

    ''' <summary>
    ''' A condition column is in label form exactly when its header value has non-blank text: a
    ''' header x gives label cells, and a blank header gives editor panels.
    ''' </summary>
    Protected Overridable Function pCondCellIsLabel(ByVal v_iClm As Integer) As Boolean
        '該当セル以外にコードがある場合、ラベルにする
        If CType(Me.pTargetLabel(v_iClm), TLblMdlInfo).Val.Trim().Length > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Condition headers are always labels in this class.
    ''' </summary>
    Protected Overridable Function pCondHeaderIsLabel(ByVal v_iClm As Integer) As Boolean
        Return True
    End Function

    '行追加処理
    Private Sub pInitRow(ByVal v_iRow As Integer)

        ' Builds one row from the pattern at the same index: condition cells in their header's
        ' form, setting labels filled from SettingVal, and the nested action panel, whose
        ' selection and double-click events are forwarded through this control's own events.
        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

        '条件パターンの割り当て処理
        With recExp
            For I As Integer = 0 To .CondTblBase.TargetCnt - 1
                Me.pCreateCondPanel(v_iRow, I, .CondTblBase)
            Next
        End With

        With recExp.SettingTbl

            Dim iCondCnt As Integer = recExp.CondTblBase.TargetCnt

            For iClm As Integer = 0 To .TargetCnt - 1
                '値要素の作成
                Me.pCreateSettingLabel(v_iRow, iCondCnt + iClm)

                '初期値を入れる
                pSetValLabelByVal(v_iRow, iCondCnt + iClm, .SettingVal(v_iRow, iClm))
            Next

        End With

        '処理部品
        Dim oProc As CActionBase = CType(recExp.ProcList.Item(v_iRow), Models.Logics.Exp.CActionBase)
        ' The last grid column is ClmCnt - 1, so the row must already exist in the grid with all
        ' its columns.
        Me.pnlCtlTbl(v_iRow, Me.pnlCtlTbl.ClmCnt - 1) = Me.pCreatePanel(oProc)
        With CType(Me.pnlCtlTbl(v_iRow, Me.pnlCtlTbl.ClmCnt - 1), TActionBase)
            AddHandler .ElmSelected, AddressOf m_pnlProcElm_ElmClick
            AddHandler .ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
            AddHandler .FlowSelected, AddressOf m_pnlProcElm_FlowClick
            AddHandler .FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
        End With
    End Sub

    '条件の追加処理
    Private Sub pInitClmCond(ByVal v_iClm As Integer, ByVal v_iIdx As Integer)
        'ヘッダーの作成
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            ' Runs after the column has been inserted into both grid and model; the header comes
            ' first, then cells for every current row from the model's condition table.
            Dim oTblBase As Models.Logics.Exp.CCodeTblBase = .CondTblBase

            Me.pCreateCondHeaderLabel(v_iClm)

            'パネル生成及び初期化
            For iRow As Integer = 0 To Me.pnlCtlTbl.RowCnt - 1

                '値パネル割り当て
                Me.pCreateCondPanel(iRow, v_iClm, .CondTblBase)

            Next iRow
        End With
    End Sub

    '設定パネル追加処理
    Private Sub pInitClmSetting(ByVal v_iClm As Integer, ByVal v_iIdx As Integer)

        'ヘッダーの作成
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase).SettingTbl

            'ヘッダーの作成
            Me.pCreateSettingHeaderLabel(v_iClm)

            '各パネルの作成
            For iRow As Integer = 0 To Me.pnlCtlTbl.RowCnt - 1

                ' New setting cells start empty and are not filled from SettingVal.
                Me.pCreateSettingLabel(iRow, v_iClm)

            Next iRow
        End With
    End Sub


#Region "メニュー処理"
    Private Sub pnlCtlTbl_RightClick( _
            ByVal v_oSender As Models.Misc.CtlPanel.Tbl.TPanelTbl, _
            ByVal v_pntPos As System.Drawing.Point, _
            ByVal v_iRow As Integer, ByVal v_iClm As Integer, ByVal v_oItem As TCtrlBase) _
            Handles pnlCtlTbl.RightClick
        ' Acts only when exactly one index is negative: a negative column means the row header and
        ' a negative row means the column header, so body cells and the corner are ignored.
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            '範囲外クリックなら処理しない
            If (v_iRow >= 0 And v_iClm >= 0) _
                    Or (Not v_iRow >= 0 And Not v_iClm >= 0) Then
                '外部要因
                Return
            End If
            If v_iClm < 0 Then
                '行に対してのメニュー設定

                With Me.m_oRowMenu
                    ' The row index travels to m_oRowMenu_MenuClick2 through LinkData.
                    .LinkData = v_iRow
                    .ShowMenu(v_oSender, v_pntPos.X, v_pntPos.Y)
                End With
            Else
                '列ヘッダーてきすとメニュー作成

                pMakeAndShowClmHeaderMenuWithTarget(v_iClm, v_oSender, v_pntPos, CModelsCtlr.Inst.IsJava)
            End If
        End With
    End Sub

    ''' <summary>選択可能な列ヘッダーメニューの作成</summary>
    ''' <param name="v_iClm">クリックした列インデックス</param>
    ''' <param name="v_oPanel">リンク元パネル</param>
    ''' <param name="v_pntPos"></param>
    ''' <param name="v_bIsJavaLike"></param>
    ''' <remarks></remarks>
    Protected Sub pMakeAndShowClmHeaderMenuWithTarget( _
        ByVal v_iClm As Integer, _
        ByVal v_oPanel As TCtrlBase, _
        ByVal v_pntPos As System.Drawing.Point, _
        ByVal v_bIsJavaLike As Boolean)
        'ヘッダーメニュー設定
        Me.pSetClmHeaderMenu(v_iClm)
        Me.pSetClmHeaderTargetMenu(v_iClm, v_bIsJavaLike)

        'メニュー表示
        Me.m_oClmMenu.ShowMenu(v_oPanel, v_pntPos.X, v_pntPos.Y)

    End Sub

    ''' <summary>無効にされた列ヘッダーメニューの作成</summary>
    ''' <param name="v_iClm">クリックした列インデックス</param>
    ''' <param name="v_oPanel">リンク元パネル</param>
    ''' <param name="v_pntPos"></param>
    ''' <remarks></remarks>
    Protected Sub pMakeAndShowClmHeaderMenuWithoutTarget( _
        ByVal v_iClm As Integer, _
        ByVal v_oPanel As TCtrlBase, _
        ByVal v_pntPos As System.Drawing.Point)
        'ヘッダーメニュー設定
        Me.pSetClmHeaderMenu(v_iClm)
        ' Same menu as the target variant, but with the data selection entry hidden.
        Me.m_oClmMenu.MenuVisible(EClmMenu.TARGET_SETTING) = False

        'メニュー表示
        Me.m_oClmMenu.ShowMenu(v_oPanel, v_pntPos.X, v_pntPos.Y)

    End Sub

    ''' <summary>列ヘッダーメニューの設定</summary>
    ''' <param name="v_iClm">クリックした列インデックス</param>
    ''' <remarks></remarks>
    Private Sub pSetClmHeaderMenu(ByVal v_iClm As Integer)
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            Dim iCondCnt As Integer = .CondTblBase.TargetCnt
            With Me.m_oClmMenu
                ' LinkData carries the clicked column to m_oClmMenu_MenuClick.
                .LinkData = v_iClm

                ' The last column is the action panel and gets no remove or target entry. A
                ' condition column may be removed only while more than one condition remains; with
                ' 1 condition REMOVE_COND is hidden. Setting columns offer only REMOVE_SETTING.
                If v_iClm = Me.pnlCtlTbl.ClmCnt - 1 Then
                    .MenuVisible(EClmMenu.REMOVE_COND) = False
                    .MenuVisible(EClmMenu.REMOVE_SETTING) = False
                    .MenuVisible(EClmMenu.TARGET_SETTING) = False

                ElseIf v_iClm < iCondCnt Then
                    If iCondCnt > 1 Then
                        .MenuVisible(EClmMenu.REMOVE_COND) = True

                    Else
                        .MenuVisible(EClmMenu.REMOVE_COND) = False

                    End If
                    .MenuVisible(EClmMenu.REMOVE_SETTING) = False

                Else
                    .MenuVisible(EClmMenu.REMOVE_COND) = False
                    .MenuVisible(EClmMenu.REMOVE_SETTING) = True

                End If


            End With
        End With

    End Sub

    '列ヘッダーメニュー(チャート解釈モード限定)
    Private Sub pSetClmHeaderTargetMenu(ByVal v_iClm As Integer, ByVal v_bIsJavaLike As Boolean)

        '最終列ではない
        If v_iClm <> Me.pnlCtlTbl.ClmCnt - 1 Then
            With Me.m_oClmMenu
            End With
        End If
    End Sub


    '行ヘッダーメニュー(行追加削除)
    Protected Overridable Sub pLabelRightClick(ByVal v_oSender As TComCtrlDef, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' The sender's slot comes from the grid, not from its stored CellPos. Header labels open
        ' the column menu, and body labels open the value menu only when their column header is
        ' bound to an element.
        Dim oCellPos As CCellPos = Me.pnlCtlTbl.GetItemPos(v_oSender)

        If oCellPos.Row < 0 Then
            '列メニューの表示
            Me.pMakeAndShowClmHeaderMenuWithTarget(oCellPos.Clm, v_oSender, e.Location, CModelsCtlr.Inst.IsJava)
        Else
            With Me.m_oTargetSelectMenu
                '定義選択メニュー
                Dim oValLabel As TLblMdlInfo = Me.pTargetLabel(oCellPos.Clm)

                ' Choices are rebuilt on every click from the header's element after the previous
                ' entries under SELECTION are cleared, so they follow header changes.
                If oValLabel.TargetKind <> ETargetKind.STR Then
                    .MenuVisible(CStr(CInt(ESelectionMenu.SELECTION))) = True

                    '既存の定義を消去する
                    .RemoveUnderParent(ESelectionMenu.SELECTION)
                    'DT要素選択メニュー
                    Select Case oValLabel.TargetKind
                        Case ETargetKind.DT
                            Me.pSetDtValSelectMenu(Me.m_oTargetSelectMenu, _
                                CType(oValLabel.MdlElm, Mdl.Worker.Dt.CDtBase), ESelectionMenu.SELECTION)

                        Case ETargetKind.STD_ELM
                            Me.pSetStdStateSelectMenu(Me.m_oTargetSelectMenu, _
                                CType(oValLabel.MdlElm, CLogicState.CStateGrp), ESelectionMenu.SELECTION)
                    End Select

                    ' The cell slot reaches the menu handlers through LinkData.
                    .LinkData = oCellPos
                    .ShowMenu(v_oSender, e.X, e.Y)
                Else
                    .MenuVisible(CStr(CInt(ESelectionMenu.SELECTION))) = False
                End If

            End With

        End If

    End Sub

    Private Sub pSetDtValSelectMenu( _
            ByVal v_mnuMenu As CComMnu, _
            ByVal v_recIo As Mdl.Worker.Dt.CDtBase, _
            ByVal v_sPKey As String)

        'DT一覧表示
        With CType(v_recIo, Models.Mdl.Worker.Dt.CDt)
            ' The parent entry is shown only when the data item has a value group. Each value
            ' appears as name plus description in parentheses, keyed by parent key, data key and
            ' value key, with the value element as tag.
            v_mnuMenu.MenuVisible(v_sPKey) = False

            If Not IsNothing(.ValGrp) Then
                v_mnuMenu.MenuVisible(v_sPKey) = True

                With .ValGrp.ValList
                    For iIdx As Integer = 0 To .Count - 1
                        Dim recElm As Mdl.CBaseElm = .GetElm(iIdx)
                        With CType(recElm, Mdl.CBaseElm)
                            Dim sText As String = .Nm & " (" & .Dscn & ")"
                            Dim sKey As String = v_sPKey & v_recIo.Key & .Key
                            v_mnuMenu.AddMenu(v_sPKey, sText, sKey, recElm)
                        End With

                    Next iIdx

                End With

            End If


        End With
    End Sub

    Private Sub pSetStdStateSelectMenu( _
        ByVal v_mnuMenu As CComMnu, _
        ByVal v_recStdElm As CLogicState.CStateGrp, _
        ByVal v_sPKey As String)

        'DT一覧表示
        With v_recStdElm.StatePosList


            For iIdx As Integer = 0 To .Count - 1
                Dim recElm As Mdl.CBaseElm = .GetElm(iIdx)
                With CType(recElm, Mdl.CBaseElm)
                    Dim sText As String = _
                        .Nm & " (" & .Dscn & ")"
                    ' State entries are keyed by the state key alone.
                    v_mnuMenu.AddMenu(v_sPKey, sText, .Key, recElm)
                End With

            Next iIdx

        End With
    End Sub
#End Region
    '目的地項目選択
    Protected Overridable Sub pSetCondTarget(ByVal v_iClm As Integer, ByVal v_oVal As Object, ByVal v_bWithExchange As Boolean)
        ' v_oVal is taken as a string. A non-blank header gets the condition header color, and a
        ' blank one takes the parent's background when there is a parent.
        Dim sStr As String = CType(v_oVal, String)
        Dim oTargetLbl As TLblExt = Me.pTargetLabel(v_iClm)
        '空の場合
        If sStr.Trim.Length > 0 Then
            oTargetLbl.BackColor = Me.DataInfo.GetViewBgColorExt(CApConf.ELogicExpColor.HDR_COND)
        Else
            '背景色なしの場合
            If Me.Parent IsNot Nothing Then
                oTargetLbl.BackColor = Me.Parent.BackColor
            End If
        End If

        '設定
        Me.pSetTarget(v_iClm, sStr, v_bWithExchange)

    End Sub

    Private Sub pSetSettingTarget(ByVal v_iClm As Integer, ByVal v_sStr As String)

        ' Setting columns never switch cell form, so no exchange is requested.
        Me.pSetTarget(v_iClm, v_sStr, False)

    End Sub

    Protected Sub pSetTarget(ByVal v_iClm As Integer, ByVal v_sStr As String, ByVal v_bWithExchange As Boolean)

        Dim bIsStdElm As Boolean

        Dim recTargetMdlModel As Mdl.CBaseElm = Nothing
        'まず、STD Elmか否か調べる
        Dim sOldText As String = ""
        Dim sNewText As String = ""
        Dim oTargetLbl As TLblMdlInfo = Me.pTargetLabel(v_iClm)
        ' The old value is captured before the header changes, so the exchange below can compare
        ' blank against non-blank.
        sOldText = oTargetLbl.Val.Trim()
        If recTargetMdlModel IsNot Nothing Then

            'STDElmか否か
            If bIsStdElm Then
                '各挙動要素の場合
                oTargetLbl.TargetKind = ETargetKind.STD_ELM

            Else
                With CType(recTargetMdlModel, Models.Mdl.Worker.Dt.CDtBase)
                    If Not .IsGrp Then
                        If .IsEvent Then
                            oTargetLbl.TargetKind = ETargetKind.EVNT
                        Else
                            oTargetLbl.TargetKind = ETargetKind.DT
                        End If
                    Else
                        'グループは許可しない
                        recTargetMdlModel = Nothing
                    End If
                End With
            End If

        End If

        '実体
        oTargetLbl.MdlElm = recTargetMdlModel

        '表示
        If recTargetMdlModel IsNot Nothing Then
            '実体あり
            oTargetLbl.Val = recTargetMdlModel.Nm
        Else
            '文字列
            oTargetLbl.Val = v_sStr
            ' Without a model element the header keeps the typed string and is treated as STR.
            oTargetLbl.TargetKind = ETargetKind.STR
        End If

        sNewText = oTargetLbl.Val

        'ラベルの更新
        Me.pTargetLabelUpdate(v_iClm)
        If v_bWithExchange Then
            With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase).CondTblBase
                ' Only a crossing between blank and non-blank swaps the column's cells: empty to x
                ' turns panels into labels, x to blank turns labels into panels, and x to y leaves
                ' the cells alone.
                If sOldText.Length = 0 And sNewText.Trim.Length > 0 Then
                    '空から文字列に変わった

                    '全体の値ラベルへ交換
                    Me.pExchangeCondCell(v_iClm, True)
                ElseIf sOldText.Length > 0 And sNewText.Trim.Length = 0 Then
                    '文字列から空に変わった

                    '全体の値ラベルをパネルに変換
                    Me.pExchangeCondCell(v_iClm, False)
                End If
            End With

        End If
    End Sub

    ''' <summary>列の値をコードで書き込み可能なものにするかエディタにするかの切り替え</summary>
    ''' <param name="v_iClm">切り替えを行う列インデックス</param>
    ''' <param name="v_bToLabel">Trueの場合コードで書き込み可能、Falseの場合エディタ</param>
    ''' <remarks></remarks>
    Private Sub pExchangeCondCell(ByVal v_iClm As Integer, ByVal v_bToLabel As Boolean)
        With CType(DataInfo, Models.Logics.Exp.CActionMultiCondProcBase).CondTblBase
            ' Panel to label: each panel's generated code becomes the label text, and the panel
            ' waits in m_lstGabagePanelList until Term. Label to panel: the text is imported into
            ' the condition table cell, the label's handlers are removed, and a fresh panel is
            ' built from that cell.
            If v_bToLabel Then
                'エディタからラベルへ交換

                For iRow As Integer = 0 To Me.pnlCtlTbl.RowCnt - 1
                    'エディタ取得
                    Dim oPanel As TActionBase = Me.pGetPanel(iRow, v_iClm)

                    'ラベル作成 
                    Me.pCreateCondLabel(iRow, v_iClm, oPanel.GetCode())
                    'パネルをゴミリストに入れる
                    Me.m_lstGabagePanelList.Add(oPanel)
                Next
            Else
                'ラベルからエディタへ交換

                'ラベルのテキストを取得
                For iRow As Integer = 0 To Me.pnlCtlTbl.RowCnt - 1
                    Dim sText As String = Me.pValLabelOfMdl(iRow, v_iClm).Val

                    .ImportCode(sText, iRow, v_iClm)

                    'ラベル廃止
                    Me.pLabelTerm(Me.pValLabelOfMdl(iRow, v_iClm))

                    Me.pnlCtlTbl(iRow, v_iClm) = Me.pCreatePanel(.Cell(iRow, v_iClm))

                Next

            End If
        End With

    End Sub

    '値の変更
    Protected Sub pViewLabelEditPanel(ByVal v_lblTarget As TLblMdlInfo)

        '範囲全選択項目値の表示
        With Me.m_oText
            ' The single text box moves into the target label, is filled with the stored Val
            ' rather than the displayed Text, and is tagged with the label's CellPos, which
            ' m_oText_Leave uses to commit.
            .Text = v_lblTarget.Val

            '挿入位置をセットする
            .Tag = v_lblTarget.CellPos
            .Dock = DockStyle.Fill
            .Visible = True
            v_lblTarget.Controls.Add(m_oText)
            Me.m_oText.BringToFront()
            Me.m_oText.Focus()
        End With
    End Sub

    Protected Sub pViewAndHighlightLabel(ByVal v_lblTarget As TLblMdlInfo)
        Me.pViewLabelEditPanel(v_lblTarget)
        With Me.m_oText
            ' ChkValid uses this to open the editor on an invalid label and highlight its text.
            .HighlightAndFocus()
        End With
    End Sub

    Private Sub pCorrectLabelPosFull()
        ' Covers every column except the action panel, that is, 0 through ClmCnt - 2.
        For iClm As Integer = 0 To Me.pnlCtlTbl.ClmCnt - 1 - 1
            Me.pCorrectLabelPosV(iClm)
        Next
    End Sub


    Private Sub pCorrectLabelPosH(ByVal v_iRow As Integer)
        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
        With Me.pnlCtlTbl
            Dim iCondCnt As Integer = recExp.CondTblBase.TargetCnt

            For iRow As Integer = 0 To .RowCnt - 1
                For iClm As Integer = 0 To iCondCnt - 1
                    If Me.pCondCellIsLabel(iClm) Then
                        pCorrectLabelPos(iRow, iClm)
                    End If
                Next
                For iClm As Integer = iCondCnt To .ClmCnt - 2
                    pCorrectLabelPos(iRow, iClm)
                Next

            Next
        End With

    End Sub

    Private Sub pCorrectLabelPosV(ByVal v_iClm As Integer)
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            With Me.pnlCtlTbl

                ' Condition columns renumber only the parts that are labels there; setting columns
                ' renumber the header (row -1) and every row.
                If Me.pIsCondCell(v_iClm) Then
                    '条件セル
                    'ヘッダー
                    If Me.pCondHeaderIsLabel(v_iClm) Then
                        pCorrectLabelPos(-1, v_iClm)
                    End If

                    '行
                    If Me.pCondCellIsLabel(v_iClm) Then
                        For iRow As Integer = 0 To .RowCnt - 1
                            pCorrectLabelPos(iRow, v_iClm)
                        Next
                    End If
                Else
                    For iRow As Integer = -1 To .RowCnt - 1
                        pCorrectLabelPos(iRow, v_iClm)
                    Next

                End If
            End With

        End With
    End Sub

    Private Sub pCorrectLabelPos(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        ' Labels keep the slot recorded at creation, so after rows or columns move, the stored
        ' position is set to the slot the label now occupies; the menus reach this through
        ' pCorrectLabelPosFull.
        Dim oCellPos As CCellPos = Me.pValLabel(v_iRow, v_iClm).CellPos
        oCellPos.Row = v_iRow
        oCellPos.Clm = v_iClm
    End Sub

    '行メニュー操作
    Private Sub m_oRowMenu_MenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As CComMnu.EMenu) _
            Handles m_oRowMenu.MenuClick2
        Dim recExp As Models.Logics.Exp.CActionMultiCondProcBase = CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)

        Dim iRow As Integer = CInt(v_mnuSender.LinkData)

        With Me.pnlCtlTbl
            .SuspendLayout()

            ' Grid and pattern list change together, so grid row i always matches pattern i, which
            ' GetInfo relies on.
            Select Case v_eMenuKey
                Case CComMnu.EMenu.ADD
                    '行を追加
                    recExp.AddPtrn()
                    .AddRow()
                    ' The model pattern is added first, and the new row is built from the last
                    ' pattern, index PtrnCnt - 1.
                    pInitRow(recExp.PtrnCnt - 1)

                Case CComMnu.EMenu.DELETE
                    '行を削除
                    Me.pnlCtlTbl.RemoveRow(iRow)
                    recExp.RemovePtrn(iRow)

                Case CComMnu.EMenu.UP
                    '行を上に
                    If iRow <> 0 Then
                        .MoveRowUp(iRow)
                        recExp.SwapPtrn(iRow, iRow - 1)
                    End If

                Case CComMnu.EMenu.DOWN
                    '行を下に
                    If iRow < .RowCnt - 1 Then
                        .MoveRowDown(iRow)
                        recExp.SwapPtrn(iRow, iRow + 1)
                    End If

                Case CComMnu.EMenu.UP_TO_TOP
                    '行を一番上に
                    If iRow <> 0 Then
                        .MoveRowUpToTop(iRow)
                        ' Moves the pattern to the top by adjacent swaps, matching MoveRowUpToTop:
                        ' row 3 swaps (3,2), (2,1), (1,0), ending at 0, and the others shift down
                        ' by one.
                        For iPtrn As Integer = iRow To 1 Step -1
                            recExp.SwapPtrn(iPtrn, iPtrn - 1)
                        Next
                    End If

                Case CComMnu.EMenu.DOWN_TO_BOTTOM
                    '行を一番下に
                    If iRow < .RowCnt - 1 Then
                        .MoveRowDownToBottom(iRow)
                        ' Mirror case: row 1 of 4 swaps (1,2) and then (2,3), ending at the last
                        ' index.
                        For iPtrn As Integer = iRow To .RowCnt - 2
                            recExp.SwapPtrn(iPtrn, iPtrn + 1)
                        Next
                    End If

            End Select


            ' Rows have shifted, so every label's stored slot is rewritten before layout resumes.
            Me.pCorrectLabelPosFull()

            .ResumeLayout()


        End With

    End Sub
    '列ヘッダー操作
    Private Sub m_oClmMenu_MenuClick(ByVal v_sMenuItem As String, ByVal v_oTag As Object) _
        Handles m_oClmMenu.MenuClick

        ' A non-null tag means an added entry carrying a model element was chosen; its name
        ' becomes the header target, with cell exchange for condition columns. Otherwise the key
        ' is an EClmMenu value.
        Dim iClm As Integer = CInt(Me.m_oClmMenu.LinkData)
        If v_oTag IsNot Nothing Then
            Dim oValElm As Mdl.CBaseElm = CType(v_oTag, Mdl.CBaseElm)

            If Me.pIsCondCell(iClm) Then
                'ヘッダーラベル設定
                Me.pSetCondTarget(iClm, oValElm.Nm, True)
            Else
                Me.pSetSettingTarget(iClm, oValElm.Nm)
            End If
            Return
        End If
        Dim eClmMenuKey As EClmMenu = CType(v_sMenuItem, EClmMenu)
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            Select Case eClmMenuKey
                Case EClmMenu.ADD_COND
                    '列追加
                    iClm = .CondTblBase.TargetCnt
                    .AddCond()

                    '列追加
                    Me.pnlCtlTbl.InsertClm(iClm, .TblSize.CellWidthAry(iClm))
                    pInitClmCond(iClm, iClm)

                Case EClmMenu.REMOVE_COND
                    '列削除
                    .RemoveCond(iClm)
                    Me.pnlCtlTbl.RemoveClm(iClm)

                Case EClmMenu.ADD_SETTING
                    '列追加
                    iClm = Me.pnlCtlTbl.ClmCnt - 1
                    .AddSetting()

                    '列追加
                    Me.pnlCtlTbl.InsertClm(iClm, .TblSize.CellWidthAry(iClm))
                    pInitClmSetting(iClm, .SettingTbl.TargetCnt - 1)

                ' The setting index in the model is the column minus the condition count, so
                ' column 3 with 2 conditions removes setting 1.
                Case EClmMenu.REMOVE_SETTING
                    '列削除
                    .RemoveSetting(iClm - .CondTblBase.TargetCnt)

                    '列削除
                    Me.pnlCtlTbl.RemoveClm(iClm)

                Case EClmMenu.TARGET_SETTING

                Case EClmMenu.TARGET_SETTING_STD_ELM

                Case EClmMenu.VIEW_DEF

            End Select

        End With
        'リペイント処理
        Me.pCorrectLabelPosFull()

    End Sub

    '比較対象解除メニュー
    Private Sub m_oTargetSelectMenu_MenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_eMenuKey As CComMnu.EMenu) _
            Handles m_oTargetSelectMenu.MenuClick2
        Dim oCellPos As CCellPos = CType(v_mnuSender.LinkData, CCellPos)

        Select Case v_eMenuKey
            ' Edit opens the shared editor on the clicked cell.
            Case CComMnu.EMenu.EDIT
                '編集パネル表示
                Me.pViewLabelEditPanel(Me.pValLabelOfMdl(oCellPos.Row, oCellPos.Clm))
        End Select
    End Sub

    Private Sub m_oTargetSelectMenu_AddedMenuClick2(ByVal v_mnuSender As CComMnu, ByVal v_sMenuKey As String, ByVal v_oTag As Object) _
            Handles m_oTargetSelectMenu.AddedMenuClick2
        ' The chosen element is bound to the cell, which takes its header's kind and is
        ' redisplayed; pValLabelUpdate then rewrites Val from the element.
        Dim eSelectionMenue As ESelectionMenu = CType(v_sMenuKey, ESelectionMenu)
        Dim oCellPos As CCellPos = CType(v_mnuSender.LinkData, CCellPos)

        With Me.pValLabelOfMdl(oCellPos.Row, oCellPos.Clm)
            Select Case eSelectionMenue
                Case ESelectionMenu.SELECTION
                    .MdlElm = CType(v_oTag, Mdl.CBaseElm)
                    .TargetKind = Me.pTargetLabel(oCellPos.Clm).TargetKind
                    Me.pValLabelUpdate(oCellPos.Row, oCellPos.Clm)
                ' Opens the bound element's definition form.
                Case ESelectionMenu.VIEW_DEF
                    '定義を参照する
                    .MdlElm.ViewEditForm()
            End Select
        End With

    End Sub

    Protected Overridable Sub pLabelDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Double-clicking any header or cell label opens the shared editor on it.
        Me.pViewLabelEditPanel(CType(sender, TLblMdlInfo))
    End Sub

    Protected Function pIsCondCell(ByVal v_iClm As Integer) As Boolean
        With CType(Me.DataInfo, Models.Logics.Exp.CActionMultiCondProcBase)
            ' Condition columns are the first CondTblBase.TargetCnt columns.
            If v_iClm < .CondTblBase.TargetCnt Then
                Return True
            End If
        End With

        Return False
    End Function


    Protected Function pIsSettingCell(ByVal v_iClm As Integer) As Boolean

        ' Setting columns lie between the conditions and the final action column.
        If v_iClm = Me.pnlCtlTbl.ClmCnt - 1 Then
            '最終列の場合、処理項目はCondには入らない
            Return False
        End If

        '処理項目ではないか？
        If Me.pIsCondCell(v_iClm) Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub m_oText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oText.Leave
        With CType(sender, TComTxtMlt)
            ' The Tag set in pViewLabelEditPanel tells where to commit: a row below zero is a
            ' header, and condition headers may then swap their cells' form; otherwise the text is
            ' resolved again as a cell value.
            Dim oCellPos As CCellPos = CType(.Tag, CCellPos)

            '行が存在するか否かをテスト
            If oCellPos.Row < 0 Then
                '範囲外の場合、ヘッダー
                If Me.pIsCondCell(oCellPos.Clm) Then
                    Me.pSetCondTarget(oCellPos.Clm, .Text, True)
                Else
                    Me.pSetSettingTarget(oCellPos.Clm, .Text)
                End If
            Else
                Me.pSetValLabelByVal(oCellPos.Row, oCellPos.Clm, .Text)
            End If

            ' The box is hidden and undocked but stays inside the last edited label until the next
            ' edit moves it.
            .Dock = DockStyle.None
            .Visible = False

        End With
    End Sub

    Private Sub TLogicExpGeneralElmBranch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.pnlCtlTbl
            ' The table fills the rest of the client area from its own left and top offset.
            .Size = New System.Drawing.Size( _
                Me.ClientSize.Width - .Left, _
                Me.ClientSize.Height - .Top)
        End With

    End Sub

    Private Sub m_pnlProcElm_ElmClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        ' Events of the nested action panels are raised again as this control's own, so outside
        ' listeners see them without subscribing to each row.
        Me.RaiseElmSelected(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        Me.RaiseElmDblClick(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_FlowClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        Me.RaiseFlowSelected(v_recFlow)
    End Sub

    Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        Me.RaiseFlowDblClick(v_recFlow)
    End Sub


End Class
