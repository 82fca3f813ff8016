' Edits a list of macro records (name, value, comment, inner-macro flag) in a fully editable grid.
' The grid keeps a trailing entry row, so loops stop before RowCnt - 1 and new data goes just
' above it. AddData loads records into rows and can mark them fixed. ApplyMod clears the target
' list and rebuilds it from the named rows that are not fixed. Copy and paste go through the
' shared copy buffer under the key macro_list, and the context menu enables actions depending on
' whether the clicked row is the entry row.
Imports Util
Imports Models.Mdl

Partial Public Class TComReplacerList
    Inherits TComCtrlDef


#Region "メンバー"
    Private WithEvents m_mnuEdit As New CComMnu        ' リスト操作用メニュー

#End Region

#Region "コントロールイベント"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Init()
    End Sub

    Public Overrides Sub Init()
        MyBase.Init()

        Dim resWord As CWordRes = CWordRes.Inst

        With grdList
            .GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE

            .AddTextClm("Nm", resWord.NM(), 140, False)
            ' SetClmTextKind takes no column index and is called right after each AddTextClm,
            ' giving name and value the CODE_VAL kind and the comment the NOTE kind.
            .SetClmTextKind(TComTxtSngl.ETextKind.CODE_VAL)

            .AddTextClm("Val", CComWordRes.Inst.VAL(), 140, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.CODE_VAL)
            .AddTextClm("Dscn", resWord.COMMENT(), 150, False)
            .SetClmTextKind(TComTxtSngl.ETextKind.NOTE)
            .AddChkClm("Inr", resWord.REP_INSIDE_MACRO(), 200)

            .RowHeaderSelect = True
            .MultiSelect = True
        End With

        ' Edit is turned off on the menu once here; the remaining items are set for each row on
        ' every right click.
        m_mnuEdit.HasEdit = False

    End Sub

    Public Sub ClearData()
        grdList.Clear()
    End Sub

    Public Sub AddData(ByVal v_acsMacroList As Mdl.CSubMacroAcs, ByVal v_bIsFixed As Boolean)
        With v_acsMacroList
            For Ix As Integer = 0 To .Count - 1
                Dim recData As CSubMacroInf = CType(.GetElm(Ix), CSubMacroInf)
                With grdList
                    ' After AddRow the new row sits at RowCnt - 2, just above the entry row; for
                    ' example, with only the entry row present, RowCnt goes from 1 to 2 and the
                    ' record is written to row 0.
                    .AddRow()
                    SetData(recData, .RowCnt - 2)
                    ' ApplyMod skips fixed rows, so records loaded with v_bIsFixed True are never
                    ' written back.
                    .IsFixData(.RowCnt - 2) = v_bIsFixed
                End With
            Next
        End With
    End Sub

    Public Sub SetData(ByVal v_recMacro As CSubMacroInf, ByVal v_iRow As Integer)
        ' Values go in column order Nm, Val, Dscn, InnerMacro, matching the four columns added in
        ' Init.
        Dim lstData As New CList()
        With v_recMacro
            lstData.Add(.Nm)
            lstData.Add(.Val)
            lstData.Add(.Dscn)
            lstData.Add(.InnerMacro)
        End With

        grdList.SetData(v_iRow, lstData)
    End Sub

    Public Function GetRowIdx(ByVal v_recMacro As CSubMacroInf) As Integer
        With grdList
            ' Compares only the name column and stops at the first match, so with duplicate names
            ' the upper row wins; -1 means no row holds that name.
            For Idx As Integer = 0 To .RowCnt - 1 - 1
                If .CellStr(Idx, 0) = v_recMacro.Nm Then
                    Return Idx
                End If
            Next
        End With
        Return -1
    End Function

    Public Sub SetFix()
        grdList.SetFixToRecords()
    End Sub

    Public Sub ApplyMod(ByVal v_acsMacroList As Mdl.CSubMacroAcs)
        With grdList
            ' The list is emptied first and then fully rebuilt, so rows deleted in the grid
            ' disappear from it.
            v_acsMacroList.DeleteRec()

            For Ix As Integer = 0 To .RowCnt - 1 - 1
                ' Rows whose name is blank or only spaces are dropped, while the name itself is
                ' stored untrimmed.
                If .IsFixData(Ix) = False AndAlso .CellStr(Ix, 0).Trim().Length > 0 Then
                    Dim recMacro As CSubMacroInf = CType(v_acsMacroList.GetNewRecAndInit(), CSubMacroInf)
                    recMacro.Nm = .CellStr(Ix, 0)
                    recMacro.Val = .CellStr(Ix, 1)
                    recMacro.Dscn = .CellStr(Ix, 2)
                    recMacro.InnerMacro = .CellChecked(Ix, 3)

                    v_acsMacroList.AddRec(recMacro)
                End If
            Next
        End With
    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        grdList.HighlightText(v_sTarget)
    End Sub

    Private Sub TComGrdMacroList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        grdList.Size = Me.ClientSize

        With grdList
            ' 列数０だ。。。
            If .ClmCnt <> 0 Then
                ' The width left after a 20 margin, the 70-wide last column and the width at index
                ' -1 is shared by the other columns; for example, width 600, index -1 width 40 and
                ' four columns give (600 - 20 - 70 - 40) / 3 = 156.67, rounded to 157.
                Dim iAvgWidth As Integer = (.Width - 20 - 70 - .ClmWidth(-1)) / (.ClmCnt - 1)

                ' 最終列は70、他は均等に
                For Ix As Integer = 0 To .ClmCnt - 1 - 1
                    .ClmWidth(Ix) = iAvgWidth
                Next
                .ClmWidth(.ClmCnt - 1) = 70
            End If
        End With
    End Sub

    Private Sub grdList_KeyCtrlC(ByVal v_grdList As Models.TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer) Handles grdList.KeyCtrlC
        pCopyMacro()
    End Sub

    Private Sub grdList_KeyCtrlV(ByVal v_grdList As Models.TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer) Handles grdList.KeyCtrlV
        pPasteMacro()
    End Sub

    Private Sub grdList_RightClick(ByVal v_oSender As Models.TComGrdDef, ByVal v_iRowIdx As Integer, ByVal v_iClmIdx As Integer, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdList.RightClick
        If v_iRowIdx >= 0 Then
            With m_mnuEdit
                ' The last row is the entry row, so it cannot be deleted or moved; only insert and
                ' copy/paste apply to it.
                If v_iRowIdx = grdList.RowCnt - 1 Then
                    ' 一番下の行なら挿入のみ
                    .HasDelete = False
                    .HasInsert = True
                    .HasCopyPaste = True
                    .HasUpDown = False
                Else
                    .HasDelete = True
                    .HasInsert = True
                    .HasCopyPaste = True
                    .HasUpDown = True
                End If
            End With

            ' メニュー表示
            m_mnuEdit.ShowMenu(v_oSender, e.X, e.Y)
        End If
    End Sub

    Private Sub m_mnuEdit_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuEdit.MenuClick
        With grdList
            ' Every action works on SelectedIdx as read when the item is clicked.
            Dim iSelectedIdx As Integer = .SelectedIdx
            Select Case v_eMenuKey
                Case CComMnu.EMenu.DELETE
                    .RemoveRow(iSelectedIdx)
                Case CComMnu.EMenu.INSERT
                    .InsertRow(iSelectedIdx)

                Case CComMnu.EMenu.COPY
                    pCopyMacro()
                Case CComMnu.EMenu.PASTE
                    pPasteMacro()

                Case CComMnu.EMenu.UP
                    .SelectedRowUp()
                Case CComMnu.EMenu.UP_TO_TOP
                    .SelectedRowUp(True)
                Case CComMnu.EMenu.DOWN
                    .SelectedRowDn()
                Case CComMnu.EMenu.DOWN_TO_BOTTOM
                    .SelectedRowDn(True)
            End Select
        End With
    End Sub

    Private Sub pCopyMacro()
        Dim lstCopy As New CList()
        With grdList
            ' 複数行コピー
            For iCnt As Integer = 0 To .SelectedIdxs.Count - 1
                Dim iSelectedIdx As Integer = .SelectedIdxs.Item(iCnt)
                Dim sData(3) As String

                sData(0) = .CellStr(iSelectedIdx, 0)
                sData(1) = .CellStr(iSelectedIdx, 1)
                sData(2) = .CellStr(iSelectedIdx, 2)
                ' The checkbox state is stored in the string array as its Boolean text, and
                ' pasting passes the array back to SetData unchanged.
                sData(3) = .CellChecked(iSelectedIdx, 3)
                lstCopy.Add(sData)
            Next
        End With
        ' コピー
        CCommon.Copy.SetRef("macro_list", lstCopy)
    End Sub

    Private Sub pPasteMacro()

        ' コピーバッファは空 O R 別のコピーかも。。。
        If CCommon.Copy.HasRef("macro_list") Then
            With grdList
                Dim iSelectedIdx As Integer = .SelectedIdx
                ' 選択行の下にコピー
                If iSelectedIdx < .RowCnt - 1 Then
                    iSelectedIdx += 1
                End If

                Dim colCopyBuff As CList = CType(CCommon.Copy.GetRef(), CList)
                For iCnt As Integer = 0 To colCopyBuff.Count - 1
                    Dim Data() As String = CType(colCopyBuff.Item(iCnt), String())
                    ' Each copied row is inserted at the next index, keeping copy order; for
                    ' example, selection 2 with five rows starts at 3, so two copied rows land at
                    ' 3 and 4.
                    .InsertRow(iSelectedIdx + iCnt)
                    .SetData(iSelectedIdx + iCnt, 0, Data)
                Next
            End With
        End If

    End Sub
#End Region

End Class
