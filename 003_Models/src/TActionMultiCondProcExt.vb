' Extends the base validity check of a multi-condition element with checks on its condition table.
' Header labels are tested for semicolons first, then every row is checked cell by cell, each
' column being either a label or a condition panel. The first failure highlights or focuses the
' cell and returns False.
Option Strict On
Option Explicit On

''' <summary>
'''   条件複数の制御実行の機能の構成要素(条件部と処理部を実態として持つ構成要素)
''' </summary>
Public Class TActionMultiCondProcExt
    Inherits TActionMultiCondProcBase

    ''' <summary>
    '''   全てのターゲットが有効かを取得する
    ''' </summary>
    ''' <returns>True:有効 / False:無効</returns>
    ''' <remarks></remarks>
    Public Overrides Function ChkValid() As Boolean
        If Not MyBase.ChkValid Then
            Return False
        End If

        With DirectCast(DataInfo, Logics.Exp.CActionMultiCondProcBase)
            '全てのセルが有効かをチェック

            'セミコロンチェック
            For i As Integer = 0 To .CondTblBase.TargetCnt - 1
                ' ラベル
                If pTargetLabel(i).Val.IndexOf(";") >= 0 Then
                    ' Shows and highlights the bad header label before the warning, so the user
                    ' sees which cell failed.
                    pViewAndHighlightLabel(pTargetLabel(i))
                    Util.CMsgMgr.ViewWarn(CMsgResLogics.NO_SEMICOLON)
                    Return False
                End If
            Next

            'セルのチェック
            For i As Integer = 0 To .ProcList.Count - 1
                ' Rows come from ProcList and columns from TargetCnt; whether a cell is a label
                ' depends only on its column.
                For j As Integer = 0 To .CondTblBase.TargetCnt - 1
                    ' ラベル
                    If pCondCellIsLabel(j) Then
                        If Me.pValLabel(i, j).Val.IndexOf(";") >= 0 Then
                            pViewAndHighlightLabel(DirectCast(Me.pValLabel(i, j), TActionMultiCondProcBase.TLblMdlInfo))
                            Util.CMsgMgr.ViewWarn(CMsgResLogics.NO_SEMICOLON)
                            Return False
                        End If
                    Else    ' 条件
                        ' A condition panel runs its own check, and only focus is moved here with
                        ' no extra message.
                        If Not pGetPanel(i, j).ChkValid Then
                            pGetPanel(i, j).Focus()
                            Return False
                        End If
                    End If
                Next
            Next
        End With

        Return True
    End Function
End Class
