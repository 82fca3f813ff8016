Imports Models.Mdl


''' <summary>
''' Debug dump helpers for model data. DBG_MODE always returns False, so every guarded method here
''' does nothing.
''' </summary>
Public Class CComDbg

    ''' <summary>
    ''' Dump file name, joined directly onto CMainCtrl.AppPath with no separator added, so it lands
    ''' in the folder only if AppPath already ends with one.
    ''' </summary>
    Const DMP_FILE As String = "mdl_dump.txt"

    ''' <summary>
    ''' A fixed switch: every public dump method except DumpDt checks it before doing anything.
    ''' </summary>
    Public Shared ReadOnly Property DBG_MODE() As Boolean
        Get
            Return False
        End Get
    End Property

    '========================================================
    '　機能：
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DumpMdlDataInit()

        If DBG_MODE Then
            Dim oFile As New Util.CFileIo

            ' Passes an empty body with the last flag False, while DumpDt passes True for each
            ' entry, so this is the call that starts a dump session's file.
            oFile.WriteFileConts( _
              CMainCtrl.AppPath + DMP_FILE, _
              "", _
              False _
            )
        End If
    End Sub

    '========================================================
    '　機能：モデルデータの内容をダンプする
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DmpMdl( _
          ByVal v_sTitle As String, _
          ByVal v_mdlData As CBaseElm _
        )
        If DBG_MODE Then
            ' The element formats itself through DbgGetDumpData, and DumpDt puts the title above
            ' that text.
            DumpDt(v_sTitle, v_mdlData.DbgGetDumpData)
        End If
    End Sub

    '========================================================
    '　機能：複数モデルデータの内容をダンプする
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DmpMdlList( _
          ByVal v_sTitle As String, _
          ByVal v_acsMdl As CBaseList _
        )
        If DBG_MODE Then
            ' Same path as DmpMdl, but the list builds the dump text for all its models at once.
            DumpDt(v_sTitle, v_acsMdl.DbgGetDumpData)
        End If
    End Sub

    '========================================================
    '　機能：処理データの内容をダンプする
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DumpPrcDt( _
          ByVal v_sTitle As String _
        )
        If DBG_MODE Then
            ' Only shows a message box, so nothing is written to the dump file.
            MsgBox("CComDbg.DumpPrcDt is in no use.")
        End If
    End Sub

    '========================================================
    '　機能：タスクデータの内容をダンプする
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DumpTaskAndTaskDt( _
          ByVal v_sTitle As String _
        )
        If DBG_MODE Then
            ' Throws instead of dumping, so switching DBG_MODE on makes every caller of this
            ' method fail.
            Throw New Exception("未対応")
        End If
    End Sub

    '========================================================
    '　機能：タスク状態遷移図データの内容をダンプする
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DumpTaskDfd(ByVal v_sTitle As String)
        If DBG_MODE Then
            ' Throws like DumpTaskAndTaskDt, so callers fail once DBG_MODE is on.
            Throw New Exception("未対応")
        End If
    End Sub

    '========================================================
    '　機能：データダンプ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Sub DumpDt( _
          ByVal v_sTitle As String, _
          ByVal v_sConts As String _
        )
        ' Each entry is a line break, the title, another line break, then the content, so title
        ' "A" with content "x" adds CRLF A CRLF x.
        Dim sCutConts As String = vbCrLf + v_sTitle + vbCrLf + v_sConts
        Dim oFile As New Util.CFileIo
        ' This write does not check DBG_MODE, so calling DumpDt directly writes to the file even
        ' when the switch is off.
        oFile.WriteFileConts(CMainCtrl.AppPath + DMP_FILE, sCutConts, True)
    End Sub

End Class
