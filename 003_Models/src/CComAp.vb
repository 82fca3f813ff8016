' Shared helper routines for the models layer: they build indentation blanks, show open, save and
' folder dialogs, append text to log files, load images and icons, normalise include strings, map
' numeric value ranges to data type names and compare those names, and turn numbers into padded
' binary strings. The specialised file dialog helpers build a title and filter, then pass them to
' GetPathByDlg, which returns an empty string when the user cancels. Range decisions rely on the
' signed and unsigned bound constants declared at the top. Drag-and-drop support keeps a shared
' list of model types, filled on the first ChkDragMdl call and scanned in insertion order.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

Imports CodeStruct
Imports Util
Imports Models.Mdl
Imports Models.Logics


Public Class CComAp

    '========================================================
    '
    '   定数定義
    '
    '========================================================
    Public Const SC_MIN  As Short = -127
    ''' <summary>
    ''' Signed bounds checked in order from narrowest to widest by JudgeDataType and JudgeDataType2
    ''' when the minimum is negative; the first pair that contains both ends of the range decides
    ''' the type.
    ''' </summary>
    Public Const SC_MAX  As Short =  127
    Public Const S2_MIN  As Short = -32768
    Public Const S2_MAX  As Short =  32767
    Public Const S4_MIN  As Integer = -2147483648
    Public Const S4_MAX  As Integer =  2147483647
    Public Const S8_MIN  As Long = -9223372036854775807L - 1L
    Public Const S8_MAX  As Long =  9223372036854775807L

    ''' <summary>
    ''' Unsigned maxima are compared against the maximum after it is converted with CULng, so only
    ''' the upper end of a non-negative range chooses the unsigned type.
    ''' </summary>
    Public Const UC_MAX  As UShort = 255
    Public Const U2_MAX  As UInt16 = 65535
    Public Const U4_MAX  As UInt32 = 4294967295
    Public Const U8_MAX  As UInt64 = 18446744073709551615UL

    '========================================================
    '
    '   変数定義
    '
    '========================================================
    '========================================================
    '　<機能>     モデル種類リスト
    '--------------------------------------------------------
    Private Shared ms_lstMdlTypeList As CList = New CList

    '========================================================
    '　<機能>     タブ幅定義（0の時に1つの空白にする）
    '--------------------------------------------------------
    Private Shared ms_iTabCnt As Integer = 4
    ''' <summary>
    ''' Shared by every caller; GetTabBlank and MakeTabBlanc read it on each call, so a change
    ''' affects all indentation produced afterwards.
    ''' </summary>
    Public Shared Property TAB_CNT() As Integer
        Get
            Return ms_iTabCnt
        End Get
        Set( _
          ByVal value As Integer _
          )
            ms_iTabCnt = value
        End Set
    End Property

    '========================================================
    '　機能：タブ１つ分の空白を作る
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetTabBlank() As String
        ' A tab count of zero yields a real tab character instead of spaces.
        If TAB_CNT = 0 Then
            Return vbTab
        End If

        Dim sBlank As String=""
        Dim i As Integer
        ' Builds TAB_CNT spaces, for example four spaces at the default value; a negative count
        ' skips the loop and returns an empty string.
        For i = 0 To TAB_CNT - 1
            sBlank += " "
        Next
        Return sBlank
    End Function

    '========================================================
    '　機能：指定タブで指定回数分の空白を作る
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function MakeTabBlanc( _
      ByVal v_iClmCnt As Integer _
    ) As String
        ' Passes the current TAB_CNT along with the column count, so the result follows the shared
        ' tab width.
        Return CCommon.MakeTabBlanc( _
          v_iClmCnt, _
          TAB_CNT _
        )
    End Function


    '========================================================
    '　機能：PRJファイルパスを取得するための例外ダイアログ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function InputPrjPath( _
          ByVal v_bIsOpen As Boolean, _
          ByVal v_sTitle As String, _
          ByVal v_sFileNm As String _
        ) As String
        '--------------------------------------------------
        'PRJファイル拡張子を取得する
        '--------------------------------------------------
        Dim sPrjExt As String = CPrjInfo.PRJ_FILE_EXT

        ' The project extension appears both in the visible label and in the pattern after the
        ' bar, as the file dialog filter format requires.
        Dim sExtFilter As String = "project files (*." + sPrjExt + ")|*." + sPrjExt

        ' The title is passed through unchanged and no default directory is given, so the dialog
        ' opens where the system chooses.
        Return GetPathByDlg( _
          v_bIsOpen, _
          v_sTitle, _
          v_sFileNm, _
          "", _
          sExtFilter _
        )
    End Function

    '========================================================
    '　機能：モデルのXMLインポート用ファイル選択ダイアログ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetImpExpMdlFileByDlg( _
          ByVal v_bIsOpenFile As Boolean, _
          ByVal v_sTitle As String, _
          ByVal v_sFileNm As String _
        ) As String
        Dim sTitle As String = v_sTitle
        ' Forward slashes are converted to backslashes so the proposed file name is in Windows
        ' path form before it is shown in the dialog.
        Dim sFileNm As String = v_sFileNm.Replace("/", "\")

        ' The caller's title is inserted into an open or save message template, depending on the
        ' dialog mode.
        If v_bIsOpenFile Then
            sTitle = CMsgMgr.MakeMsg( _
              CComMsgRes.SELECT_FILE, _
              sTitle, _
              "", _
              "" _
            )
        Else
            sTitle = CMsgMgr.MakeMsg( _
              CComMsgRes.SELECT_SAVE_FILE, _
              sTitle, _
              "", _
              "" _
            )
        End If

        Dim sExt As String = "xml"
        Dim sExtFilter As String = "model data files (*." + sExt + ")|*." + sExt

        Return GetPathByDlg( _
          v_bIsOpenFile, _
          sTitle, _
          sFileNm, _
          "", _
          sExtFilter _
        )
    End Function

    '========================================================
    '　機能：Excelファイル選択ダイアログ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetExcelFileByDlg( _
          ByVal v_bIsOpen As Boolean, _
          ByVal v_sTitle As String, _
          ByVal v_sDefPath As String _
        ) As String
        ' Only the default directory is supplied, with no file name; the filter is fixed to the
        ' .xls pattern.
        Return GetPathByDlg( _
          v_bIsOpen, _
          v_sTitle, _
          "", _
          v_sDefPath, _
          "Microsoft Office Excel Book (*.xls)|*.xls" _
        )
    End Function

    '========================================================
    '　機能：ファイル選択ダイアログ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetFileByDlg( _
          ByVal v_bIsOpenFile As Boolean, _
          ByVal v_sTitle As String, _
          ByVal v_sFileNm As String, _
          ByVal v_sExt As String _
        ) As String
        Dim sTitle As String = v_sTitle

        If v_bIsOpenFile Then
            sTitle = CMsgMgr.MakeMsg( _
              CComMsgRes.SELECT_FILE, _
              sTitle, _
              "", _
              "" _
            )
        Else
            sTitle = CMsgMgr.MakeMsg( _
              CComMsgRes.SELECT_SAVE_FILE, _
              sTitle, _
              "", _
              "" _
            )
        End If

        ' The extension is used as given, without a leading dot, for example "csv" gives "files
        ' (*.csv)|*.csv".
        Dim sExtFilter As String = "files (*." + v_sExt + ")|*." + v_sExt

        Return GetPathByDlg( _
          v_bIsOpenFile, _
          sTitle, _
          v_sFileNm, _
          "", _
          sExtFilter _
        )
    End Function

    '========================================================
    '　機能：ファイルパス選択ダイアログ
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetPathByDlg( _
          ByVal v_bIsOpen As Boolean, _
          ByVal v_sTitle As String, _
          ByVal v_sFileNm As String, _
          ByVal v_sDefPath As String, _
          ByVal v_sFilter As String _
        ) As String

        ' FileDialog is the common base, so one code path sets up both the open and the save
        ' variant.
        Dim oScDlg As FileDialog
        If v_bIsOpen Then
            oScDlg = New OpenFileDialog
        Else
            oScDlg = New SaveFileDialog
        End If

        oScDlg.InitialDirectory = v_sDefPath

        ' An "All files" entry is added only when a filter was supplied; with an empty filter the
        ' dialog shows no filter list at all.
        If v_sFilter.Length > 0 Then
            oScDlg.Filter = v_sFilter + _
             "|All files (*.*)|*.*"
        End If

        ' RestoreDirectory makes the dialog put the process's current directory back after it
        ' closes, so later relative paths are not affected by the folder the user browsed to.
        oScDlg.RestoreDirectory = True
        oScDlg.Title = v_sTitle
        oScDlg.FileName = v_sFileNm
        ' Anything other than OK, such as Cancel, returns an empty string, which callers use to
        ' detect that nothing was chosen; the dialog is disposed on both exit paths.
        If oScDlg.ShowDialog() <> DialogResult.OK Then
            oScDlg.Dispose()
            Return ""
        End If

        ' The file name is read before Dispose because the dialog object should not be used once
        ' disposed.
        Dim sSelPath As String = oScDlg.FileName
        oScDlg.Dispose()

        Return sSelPath
    End Function

    '========================================================
    '　機能：ディレクトリ選択ダイアログ表示
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function GetDirPathByDlg( _
          ByVal v_sTitle As String, _
          ByVal v_sDefPath As String _
        ) As String

        ' Works like GetPathByDlg but for folders, returning the chosen path or an empty string
        ' when the user cancels.
        Dim oScDlg As New FolderBrowserDialog


        oScDlg.SelectedPath = v_sDefPath
        ' The browser is rooted at My Computer, so the user can reach any drive, while
        ' SelectedPath preselects the default folder.
        oScDlg.RootFolder = Environment.SpecialFolder.MyComputer
        oScDlg.Description = v_sTitle
        oScDlg.ShowNewFolderButton = True
        If oScDlg.ShowDialog() <> DialogResult.OK Then
            oScDlg.Dispose()
            Return ""
        End If

        Dim sSelPath As String = oScDlg.SelectedPath
        oScDlg.Dispose()

        Return sSelPath
    End Function


    '========================================================
    '　Dump message
    '========================================================
    Public Shared Sub DmpMsg( _
          ByVal v_sFilePath As String, _
          ByVal v_sMsg As String _
        )
        Dim sw As StreamWriter = Nothing
        Try
            ' The True argument opens the file in append mode, so each call adds to the end of the
            ' file and creates it if needed.
            sw = New StreamWriter(v_sFilePath, True)
            sw.Write(v_sMsg)
            sw.Close()

        Catch ex As Exception
            ' Any exception from opening or writing is ignored; the writer is only closed when it
            ' was actually created.
            If Not IsNothing(sw) Then
                sw.Close()
            End If
        End Try
    End Sub

    '========================================================
    '
    '========================================================
    Public Shared Sub DmpErrLog( _
          ByVal v_sMsg As String _
        )
        ' The log file name is joined to AppPath by plain concatenation with no separator added,
        ' and every message ends with a CRLF so entries stay one per line.
        DmpMsg( _
          CMainCtrl.AppPath + "err.log", _
          v_sMsg + vbCrLf _
        )
    End Sub


    '========================================================
    '　機能：画像の読み込み
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function LoadImage(ByVal v_sImgPath As String) As Image

        ' The path is resolved against the application path before the emptiness check, but the
        ' check itself looks at the argument as given.
        Dim sPath As String = CMainCtrl.GetWithAppPath(v_sImgPath)

        ' An empty argument or a file that does not exist both yield Nothing, so callers must
        ' handle a missing image.
        If v_sImgPath.Length > 0 Then
            If New CFileIo().FileExists(sPath) Then
                Return New Bitmap(sPath)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    '========================================================
    '　機能：アイコンの読み込み
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function LoadIcon(ByVal v_sImgPath As String) As Icon
        ' Follows the same rules as LoadImage, returning Nothing for an empty path or a missing
        ' file.
        Dim sPath As String = CMainCtrl.GetWithAppPath(v_sImgPath)

        If v_sImgPath.Length > 0 Then
            If New CFileIo().FileExists(sPath) Then
                Return New Icon(sPath)
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function


    '========================================================
    '　機能：Kick String
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function FmtIncludeStr(ByVal v_sIncTxt As String) As String

        Dim sIncTxt As String = v_sIncTxt

        ' With evaluates sIncTxt once, so every .Chars and .Length below reads the original string
        ' even after sIncTxt has been reassigned.
        With sIncTxt
            If .Length = 0 Then
                Return ""
            End If

            ' Adds an opening quote unless the text already starts with a quote or an angle
            ' bracket.
            If Not .Chars(0) = """" And Not .Chars(0) = "<" Then
                sIncTxt = """" + sIncTxt
            End If
            ' The closing character matches the opening one: "stdio.h" becomes "\"stdio.h\"",
            ' while "<stdio.h" becomes "<stdio.h>", because .Chars(0) still sees the original
            ' first character.
            If Not .Chars(.Length() - 1) = """" And _
                   Not .Chars(.Length() - 1) = ">" Then
                If .Chars(0) = "<" Then
                    sIncTxt = sIncTxt + ">"
                Else
                    sIncTxt = sIncTxt + """"
                End If
            End If
        End With
        Return sIncTxt
    End Function

    '========================================================
    '　値範囲からデータ型を判定して文言を取得する（JAVAの場合）
    '========================================================
    Public Shared Function JudgeDataType(ByVal v_iMin As Integer, ByVal v_iMax As Integer) As String
        Dim sType As String = ""

        Dim oEnm As CComEnumValue.EnumVal

        ' A negative minimum selects a signed type; otherwise only the maximum is used to select
        ' an unsigned type.
        If v_iMin < 0 Then
            If v_iMin >= SC_MIN And v_iMax <= SC_MAX Then
                sType = CStr(CInt(CComEnumValue.DataType.SC))
            ElseIf v_iMin >= S2_MIN And v_iMax <= S2_MAX Then
                sType = CStr(CInt(CComEnumValue.DataType.S2))
            ElseIf v_iMin >= S4_MIN And v_iMax <= S4_MAX Then
                sType = CStr(CInt(CComEnumValue.DataType.S4))
            Else
                sType = CStr(CInt(CComEnumValue.DataType.S8))
            End If

        Else
            ' For example, a range of 0 to 300 exceeds 255 but fits within 65535, so U2 is
            ' selected.
            Select Case CULng(v_iMax)
                Case Is <= UC_MAX
                    sType = CStr(CInt(CComEnumValue.DataType.UC))
                Case Is <= U2_MAX
                    sType = CStr(CInt(CComEnumValue.DataType.U2))
                Case Is <= U4_MAX
                    sType = CStr(CInt(CComEnumValue.DataType.U4))
                Case Else
                    sType = CStr(CInt(CComEnumValue.DataType.U8))
            End Select
        End If
        ' The enum code is turned into a string key for the DATA_TYPE selection table, and the
        ' entry's Title is returned; a missing entry gives an empty string.
        oEnm = CMainCtrl.GetEnumCtrl().GetSelectionDt(CComEnumValue.EEnumKind.DATA_TYPE).Item(sType)
        If Not IsNothing(oEnm) Then
            Return oEnm.Title
        Else
            Return ""
        End If
    End Function

    '========================================================
    '　値範囲からデータ型を判定して文言を取得する
    '========================================================
    Public Shared Function JudgeDataType2(ByVal v_iMin As Integer, ByVal v_iMax As Integer,ByVal v_bIsJava As Boolean) As String

        Dim sType As String=""

        ' The Java flag forces the signed ladder even for non-negative ranges.
        If v_bIsJava Or v_iMin < 0 Then
            If v_iMin >= SC_MIN And v_iMax <= SC_MAX Then
                ' The smallest signed range maps to "int" for Java and to "char" otherwise; for
                ' example -5 to 100 gives "char" and, with the Java flag, "int".
                If v_bIsJava Then
                    sType = "int"
                Else
                    sType = "char"
                End If
            ElseIf v_iMin >= S2_MIN And v_iMax <= S2_MAX Then
                sType = "int"
            ElseIf v_iMin >= S4_MIN And v_iMax <= S4_MAX Then
                sType = "long"
            Else
                sType = "long long"
            End If

        Else
            ' Without the Java flag, a range of 0 to 100 gives "unsigned char" and 0 to 70000
            ' gives "unsigned long".
            Select Case CULng(v_iMax)
            Case Is <= UC_MAX
                sType = "unsigned char"
            Case Is <= U2_MAX
                sType = "unsigned int"
            Case Is <= U4_MAX
                sType = "unsigned long"
            Case Else
                sType = "unsigned long long"
            End Select
        End If
        Return sType
    End Function

    '========================================================
    '　データ型の表示値を比較する
    '========================================================
    Public Shared Function CompDataType(ByVal v_sType1 As String, ByVal v_sType2 As String) As Integer
        ' Types are ranked by substrings of their display names, and the result is 1, -1 or 0; for
        ' Java-like projects "long" ranks above "int", which ranks above everything else.
        If CMainCtrl.CurPrj.IsJavaLike Then
            ' For example, "int" against "long" returns -1 here, because only the second name
            ' contains "long".
            If v_sType1.IndexOf("long") >= 0 Then
                If v_sType2.IndexOf("long") >= 0 Then
                    Return 0
                Else
                    '1がlongなので大きい
                    Return 1
                End If
            Else
                If v_sType2.IndexOf("long") >= 0 Then
                    Return -1
                End If
            End If
            If v_sType1.IndexOf("int") >= 0 Then
                If v_sType2.IndexOf("int") >= 0 Then
                    Return 0
                Else
                    '1がintなので大きい
                    Return 1
                End If
            Else
                If v_sType2.IndexOf("int") >= 0 Then
                    Return -1
                End If
            End If
        Else
            ' For other projects the ranking uses the size digits in the names: 8 above 4 above 2
            ' above names with none of these digits.
            If v_sType1.IndexOf("8") >= 0 Then
                If v_sType2.IndexOf("8") >= 0 Then
                    Return 0
                Else
                    '1が8なので大きい
                    Return 1
                End If
            Else
                If v_sType2.IndexOf("8") >= 0 Then
                    Return -1
                End If
            End If
            If v_sType1.IndexOf("4") >= 0 Then
                If v_sType2.IndexOf("4") >= 0 Then
                    Return 0
                Else
                    '1が4なので大きい
                    Return 1
                End If
            Else
                If v_sType2.IndexOf("4") >= 0 Then
                    Return -1
                End If
                ' The "2" comparison is reached only when neither name contains "4" or "8".
                If v_sType1.IndexOf("2") >= 0 Then
                    If v_sType2.IndexOf("2") >= 0 Then
                        Return 0
                    Else
                        '1が2なので大きい
                        Return 1
                    End If
                Else
                    If v_sType2.IndexOf("2") >= 0 Then
                        Return -1
                    End If
                End If
            End If
        End If
        ' Names that match none of the markers compare as equal.
        Return 0
    End Function

    '========================================================
    '　時間単位値からその単位を示す文字を生成する
    '========================================================
    Public Shared Function MakeUnitVal(ByVal v_eUnit As CComEnumValue.TimeUnit, ByVal v_bShortFmt As Boolean) As String
        Dim sUnit As String = ""

        ' A negative unit value produces an empty string.
        If v_eUnit >= 0 Then
            Dim sTimeUnit As String = CMainCtrl.GetEnumDscn( _
              CComEnumValue.EEnumKind.TIME_UNIT, CInt(v_eUnit))
            If v_bShortFmt Then
                ' The short format keeps the first two characters of the unit description;
                ' Substring needs the description to be at least two characters long.
                sTimeUnit = sTimeUnit.Substring(0, 2)
            End If

            sUnit += sTimeUnit
        End If

        Return sUnit
    End Function

    '========================================================
    '　機能：10進数値から指定桁数の2進数文字列を生成する
    '　引数：v_iIntVal = 変換元の値
    '       v_iBitCnt = 変換したい桁数
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function DecToBin( _
          ByVal v_iIntVal As Integer, _
          ByVal v_iBitCnt As Integer _
        ) As String

        Dim iIntVal As Integer = v_iIntVal
        Dim iAmari  As Integer = 0
        Dim sBinVal As String = ""
        ' Repeated division by two adds each remainder to the front; for example 5 gives 1, then
        ' 0, then 1, so "101".
        Do
            iAmari = iIntVal \ 2
            sBinVal = CStr(iIntVal Mod 2) + sBinVal
            If iAmari = 0 Then
                Exit Do
            End If
            iIntVal = iAmari
        Loop

        Dim i As Integer
        ' Left-pads with zeros up to the bit count, so 5 with 8 bits becomes "00000101"; when the
        ' bit count is smaller, the loop does not run and the string is not cut.
        For i = 0 To v_iBitCnt - sBinVal.Length - 1
            sBinVal = "0" + sBinVal
        Next

        Return sBinVal
    End Function

    '========================================================
    '　機能：指定された型が自身or自身を基底とする型かを調べる
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function ChkTypeExists( _
          ByVal v_oTargetType As Type, _
          ByVal v_oChkType As Type _
        ) As Boolean

        ' Walks up the BaseType chain recursively until it reaches the top, where BaseType is
        ' Nothing; for example String against Object returns True, and Object against String
        ' returns False.
        If IsNothing(v_oTargetType) Then
            Return False
        End If

        If v_oTargetType.Equals(v_oChkType) Then
            Return True
        Else
            Return ChkTypeExists(v_oTargetType.BaseType, v_oChkType)
        End If
    End Function


    '========================================================
    '　機能：Drag時の各種モデルデータチェックを行う
    '　引数：
    '　戻値：
    '　備考：
    '========================================================
    Public Shared Function ChkDragMdl( _
          ByVal v_eDragArg As DragEventArgs _
        ) As CBaseElm

        ' The type list is built on first use; after that the shared list is reused.
        If ms_lstMdlTypeList.Count = 0 Then
            MakeMdlTypeList()
        End If

        Dim sTypeList As CList = ms_lstMdlTypeList

        Dim iCnt As Integer
        ' Types are tried in list order and the first one present in the drag data wins, so the
        ' order in MakeMdlTypeList sets the priority.
        For iCnt = 0 To sTypeList.Count - 1

            Dim oType As Type = sTypeList.Item(iCnt)

            If v_eDragArg.Data.GetDataPresent(oType) Then
                Return v_eDragArg.Data.GetData(oType)
            End If
        Next iCnt

        ' Nothing means the dragged data holds none of the registered model types.
        Return Nothing
    End Function

    '================================================================
    '　機能：ドラッグで取得するモデル種類リストを作成
    '================================================================
    Private Shared Sub MakeMdlTypeList()
        ' The order of these additions is the order in which ChkDragMdl checks the drag data.
        With ms_lstMdlTypeList
            .Add(GetType(Mdl.Worker.Dt.CEnum))

            .Add(GetType(Mdl.Worker.CField))
            .Add(GetType(Mdl.Worker.CWorker))

            .Add(GetType(Logics.Exp.CLogicState))
            .Add(GetType(Logics.Exp.CLogicTruth))
            .Add(GetType(Logics.Exp.CLogicElement))
            .Add(GetType(Logics.Exp.CActionCode))

            .Add(GetType(Mdl.Tmg.Tsk.CWorkerGroup))
            .Add(GetType(Mdl.Tmg.Tsk.CGroupOfWorkerGroup))
            .Add(GetType(Mdl.Tmg.Tsk.CGroupOfWorkerGroup))

        End With
    End Sub
End Class
