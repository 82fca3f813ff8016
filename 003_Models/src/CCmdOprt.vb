' Runs a list of external commands one after another in a given working directory, stopping at the
' first one that fails. It keeps the non-blank lines those commands print to standard output and
' standard error as BuildErrInfo entries. ExecCmd drives the loop, and ExecPrc starts each process
' from one shared ProcessStartInfo that pGetPrcStartInfo prepares. When no window is shown,
' pGetStdOut drains the redirected streams. The two output lists and their line counters only
' grow, so entries from earlier commands and earlier calls remain and their indexes keep counting
' up. A BuildErrInfo pulls a file path out of its message line and opens that file, looking back
' through earlier lines of the same command when its own line names none.
Option Strict On

Imports Util
Imports CodeStruct

''' <summary>
''' Commandの実行機能を管理する
''' </summary>
Public Class CCmdOprt

    ''' <summary>
    ''' コマンド実行中の標準出力のリスト
    ''' </summary>
    Private m_lstStdOutList As New CComMdlViewInfoList

    ''' <summary>
    ''' コマンド実行中の標準エラー出力のリスト
    ''' </summary>
    Private m_lstStdErrList As New CComMdlViewInfoList

    ''' <summary>
    ''' 作業ディレクトリ
    ''' </summary>
    Private m_sWorkingDir As String = ""

    ''' <summary>
    ''' Processの開始情報
    ''' </summary>
    Private m_oPrcStartInfo As ProcessStartInfo = Nothing

    Private m_oPrc As System.Diagnostics.Process = Nothing

    ''' <summary>
    ''' Holds either the text of the command that failed or the missing-directory message resource;
    ''' ExecCmd clears it at the start of every run, so it is empty after a fully successful run.
    ''' </summary>
    Private m_sFailedCmd As String = ""

    ''' <summary>
    ''' Number of lines kept so far in each list
    ''' </summary>
    Private m_lStdErrCnt As Integer = 0

    ''' <summary>
    ''' Next Idx to hand to a kept standard output line; pSearchFileFromIdx reads entries back with
    ''' GetInfo(Idx), so each counter must stay in step with the number of entries added to its
    ''' list.
    ''' </summary>
    Private m_lStdOutCnt As Integer = 0

#Region "プロパティなど"

    ''' <summary>
    ''' 実行中の標準エラー出力のリスト
    ''' </summary>
    Public ReadOnly Property StdErrList() As CComMdlViewInfoList
        Get
            Return m_lstStdErrList
        End Get
    End Property

    ''' <summary>
    ''' 実行中の標準出力のリスト
    ''' </summary>
    Public ReadOnly Property StdOutList() As CComMdlViewInfoList
        Get
            Return m_lstStdOutList
        End Get
    End Property

    ''' <summary>
    ''' 失敗したコマンド
    ''' </summary>
    Public ReadOnly Property FailedCmd() As String
        Get
            Return m_sFailedCmd
        End Get
    End Property

    ''' <summary>
    ''' 作業ディレクトリ
    ''' </summary>
    Friend ReadOnly Property WorkingDir() As String
        Get
            Return m_sWorkingDir
        End Get
    End Property

#End Region

    ''' <summary>
    ''' コマンド実行
    ''' </summary>
    ''' <param name="v_lstCmdList">実行するコマンドリスト</param>
    ''' <param name="v_sWorkingDir">作業ディレクトリ</param>
    ''' <param name="v_bHasWin">ウィンドウがある場合True</param>
    ''' <returns>エラーが発生した場合にFalse</returns>
    Public Function ExecCmd( _
        ByVal v_lstCmdList As CList, _
        ByVal v_sWorkingDir As String, _
        ByVal v_bHasWin As Boolean) As Boolean

        m_sFailedCmd = ""

        ' Stored before the directory check, so pGetPrcStartInfo and ViewTarget always use the
        ' directory given to the latest call, even when that directory turned out not to exist.
        m_sWorkingDir = v_sWorkingDir

        With CFileIo.Inst

            If Not (.DirExists(v_sWorkingDir)) Then
                m_sFailedCmd = CMainMsgRes.WORK_DIR_NOT_EXIST
                Return False
            End If

            ' The current directory is switched here as well as being set as WorkingDirectory on
            ' each process start info.
            .SetCurrentDirectory(v_sWorkingDir)
        End With

        With v_lstCmdList
            For lIdx As Integer = 0 To .Count - 1

                Dim sCmd As String = DirectCast(.Item(lIdx), String)
                Dim sCmdMain As String = sCmd.Trim
                Dim sOptions As String = ""

                ' Splits at the first space, so "make -j4 all" runs program "make" with options
                ' "-j4 all"; a command with no space, or one starting with a space (found at
                ' position 0), runs as the whole trimmed string with empty options.
                Dim lPos As Integer = sCmd.IndexOf(" ")

                If (lPos > 0) Then
                    sCmdMain = sCmd.Substring(0, lPos)
                    sOptions = sCmd.Substring(lPos).Trim()
                End If

                Dim bResult As Boolean = False

                CMainCtrl.SetStatusMsg(CMsgMgr.MakeMsg(CMainMsgRes.EXEC_CMD, sCmd, "", ""))

                Dim oPrc As Process = ExecPrc(sCmdMain, sOptions, v_bHasWin)

                ' ExecPrc returns Nothing when the process could not be started; bResult then
                ' stays False and the command is reported as failed below.
                If Not (IsNothing(oPrc)) Then

                    ' The streams are redirected only in the windowless case, and pGetStdOut reads
                    ' both of them to their end, so it returns only once the process has closed
                    ' its output.
                    If Not (v_bHasWin) Then
                        'ウィンドウが無い場合は実行結果を取得
                        pGetStdOut(oPrc)
                    End If

                    ' Output is drained before waiting; waiting first could stall if the child
                    ' filled a redirected pipe that nobody was reading.
                    oPrc.WaitForExit()

                    ' Exit code 0, -1 and any value below -100000 count as success; any other
                    ' code, for example 1 or -5, fails the command.
                    If (oPrc.ExitCode = 0) Then
                        bResult = True
                    End If

                    If (oPrc.ExitCode < -100000) Then
                        bResult = True
                    End If

                    If (oPrc.ExitCode = -1) Then
                        bResult = True
                    End If

                    ' Releases the process handle; the status message is cleared only for commands
                    ' that actually started.
                    oPrc.Close()

                    CMainCtrl.SetStatusMsg("")

                End If

                ' The loop stops at the first failure, so later commands never run, while output
                ' already collected stays in the lists.
                If Not (bResult) Then
                    m_sFailedCmd = sCmd
                    Return False
                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' プロセス実行
    ''' </summary>
    ''' <param name="v_sFilePath">ファイルのパス</param>
    ''' <param name="v_sArg">引数</param>
    ''' <param name="v_bHasWin">ウィンドウがある場合True</param>
    ''' <returns>実行したプロセス</returns>
    Friend Function ExecPrc( _
        ByVal v_sFilePath As String, _
        ByVal v_sArg As String, _
        ByVal v_bHasWin As Boolean) As Process

        ' One start info instance is reused across calls, so every setting that can differ between
        ' calls is rewritten before the program path and arguments are filled in.
        pGetPrcStartInfo(v_bHasWin)

        With m_oPrcStartInfo

            .FileName = v_sFilePath
            .Arguments = v_sArg

            ' Any failure to start, such as a program that cannot be found, comes back as a
            ' Nothing return instead of an exception.
            Try
                Dim oPrc As Process = Process.Start(m_oPrcStartInfo)
                Return oPrc

            Catch oExcept As System.Exception
                Return Nothing
            End Try
        End With

    End Function

    ''' <summary>
    ''' Processの開始情報を取得
    ''' </summary>
    Private Sub pGetPrcStartInfo(ByVal v_bHasWin As Boolean)

        ' Created on first use and then reused by every later call on this CCmdOprt.
        If (IsNothing(m_oPrcStartInfo)) Then
            m_oPrcStartInfo = New System.Diagnostics.ProcessStartInfo()
        End If

        With m_oPrcStartInfo
            .WorkingDirectory = m_sWorkingDir
            ' UseShellExecute has to be False for standard output and error redirection to be
            ' allowed.
            .UseShellExecute = False
            .RedirectStandardInput = False

            ' With a window nothing is redirected and the output stays in that window; without one
            ' both output streams are captured and no window is created.
            If (v_bHasWin) Then
                .RedirectStandardOutput = False
                .RedirectStandardError = False
                .CreateNoWindow = False
            Else
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .CreateNoWindow = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Processから標準出力を取得
    ''' </summary>
    Private Sub pGetStdOut(ByVal oPrc As Process)
        '標準エラー、標準出力から実行結果を取り出して一時保存。

        Dim lIdx As Integer = 0
        ' Standard output is collected in the background while standard error is read to its end.
        Dim tStdOut As System.Threading.Tasks.Task(Of String) = oPrc.StandardOutput.ReadToEndAsync()
        ' Reading standard error line by line while standard output is read on its own task keeps
        ' either pipe from filling up and blocking the child while the other one is read.
        Dim sLine As String = oPrc.StandardError.ReadLine()

        ' Example: with m_lStdErrCnt at 5 and error lines "a", "  ", "b", the entries get Idx 5
        ' and 6, both record first index 5, and the counter ends at 7.
        lIdx = m_lStdErrCnt
        Dim lFirstIdx As Integer = lIdx

        While Not (IsNothing(sLine))
            ' Blank or whitespace-only lines are dropped and take no index, so Idx counts only
            ' kept lines of one stream, continuing across commands and calls.
            If (sLine.Trim.Length > 0) Then
                Dim oInfo As New BuildErrInfo(Me)
                oInfo.Msg = sLine
                oInfo.IsStdErr = True
                oInfo.Idx = lIdx
                oInfo.m_iFirstIdx = lFirstIdx
                lIdx += 1
                m_lstStdErrList.AddInfo(oInfo)
            End If
            sLine = oPrc.StandardError.ReadLine()
        End While

        m_lStdErrCnt = lIdx

        ' Result blocks until the standard output task has read everything; the same
        ' blank-skipping and numbering then run using the standard output counter.
        Dim oOutReader As New System.IO.StringReader(tStdOut.Result)
        Dim sStdOut As String = oOutReader.ReadLine()

        lIdx = m_lStdOutCnt
        lFirstIdx = lIdx

        While Not (IsNothing(sStdOut))
            If (sStdOut.Trim.Length > 0) Then
                Dim oInfo As New BuildErrInfo(Me)
                oInfo.Msg = sStdOut
                oInfo.IsStdErr = False
                oInfo.Idx = lIdx
                oInfo.m_iFirstIdx = lFirstIdx
                lIdx += 1
                m_lstStdOutList.AddInfo(oInfo)
            End If
            sStdOut = oOutReader.ReadLine()
        End While

        m_lStdOutCnt = lIdx

    End Sub

    ''' <summary>
    ''' ビルドエラー情報
    ''' </summary>
    Public Class BuildErrInfo
        Implements IComViewListInfo

        Private m_sNm As String = ""

        Public Property Msg() As String Implements IComViewListInfo.Msg
            Get
                Return m_sMsg
            End Get
            Set(ByVal value As String)
                m_sMsg = value
            End Set
        End Property

        Private m_sMsg As String = ""

        Public Property Nm() As String Implements IComViewListInfo.Nm
            Get
                Return m_sNm
            End Get
            Set(ByVal value As String)
                m_sNm = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns an empty string and ignores any value assigned to it.
        ''' </summary>
        Public Property Kind() As String Implements IComViewListInfo.Kind
            Get
                Return ""
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Stays -1 unless pGetStdOut assigns a position.
        ''' </summary>
        Private m_iIdx As Integer = -1

        Public Property Idx() As Integer
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Integer)
                m_iIdx = value
            End Set
        End Property

        Private m_bIsStdErr As Boolean = False

        ''' <summary>
        ''' Idx of the first kept line of the same command and stream
        ''' </summary>
        Friend m_iFirstIdx As Integer = 0

        Public Property IsStdErr() As Boolean
            Get
                Return m_bIsStdErr
            End Get
            Set(ByVal value As Boolean)
                m_bIsStdErr = value
            End Set
        End Property

        ''' <summary>
        ''' 対象を参照
        ''' </summary>
        Public Sub ViewTarget() Implements IComViewListInfo.ViewTarget
            'ファイルパスを得る
            Dim sFilePath As String = pGetFilePath()

            ' When the line names no file itself, the nearest earlier line of the same command and
            ' stream that does is used; if there is none, nothing is opened.
            If (sFilePath.Length = 0) Then
                sFilePath = pSearchFileFromIdx(Idx)
                If (sFilePath.Length = 0) Then
                    Exit Sub
                End If
            End If

            With CFileIo.Inst
                ' A path not found as given is treated as relative to the owner's working
                ' directory and joined to it with a backslash.
                If Not (.FileExists(sFilePath)) Then
                    sFilePath = m_oCtrl.m_sWorkingDir & "\" & sFilePath
                End If
            End With

            'ファイルを開く
            Try
                ' Opens the file with its associated program (CCommon.OpenDoc, which also serves
                ' Mono off Windows). Any failure to open is ignored.
                CCommon.OpenDoc(sFilePath)
            Catch excp As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Idx位置から一番近いファイルパスを検索
        ''' </summary>
        Private Function pSearchFileFromIdx(ByVal v_iIdx As Integer) As String

            ' Idx 0 has no earlier line; for the first kept line of a command, Idx minus 1 is
            ' below m_iFirstIdx, so the loop does not run and the result is also empty, e.g. Idx 5
            ' with first index 5.
            If (v_iIdx = 0) Then
                Return ""

            Else

                If (m_bIsStdErr) Then
                    With m_oCtrl.m_lstStdErrList
                        ' Walks backwards from the line just before down to the first line
                        ' of the same command.
                        For lIdx As Integer = v_iIdx - 1 To m_iFirstIdx Step -1
                            ' Entries are fetched by list position, which relies on the position
                            ' matching the Idx stored in each entry.
                            Dim sFilePath As String = _
                                DirectCast(.GetInfo(lIdx), BuildErrInfo).pGetFilePath()
                            If (sFilePath.Length > 0) Then
                                Return sFilePath
                            End If
                        Next
                    End With
                Else
                    With m_oCtrl.m_lstStdOutList
                        For lIdx As Integer = v_iIdx - 1 To m_iFirstIdx Step -1
                            Dim sFilePath As String = _
                                DirectCast(.GetInfo(lIdx), BuildErrInfo).pGetFilePath()
                            If (sFilePath.Length > 0) Then
                                Return sFilePath
                            End If
                        Next
                    End With
                End If

                Return ""
            End If

        End Function

        ''' <summary>
        ''' メッセージ行からファイルパスを得る
        ''' </summary>
        Private Function pGetFilePath() As String

            ' A message needs both a colon and a dot before it is treated as holding a path;
            ' otherwise the result is empty.
            If (m_sMsg.IndexOf(":") < 0) Then
                Return ""
            End If

            If (m_sMsg.IndexOf(".") < 0) Then
                Return ""
            End If

            Dim sFilePath As String = m_sMsg

            ' Cutting at the second colon keeps a drive letter intact: "C:\src\a.c:12: error"
            ' gives "C:\src\a.c"; with only one colon the whole message is kept.
            Dim lPosDrive As Integer = sFilePath.IndexOf(":")
            Dim lPosNextDrive As Integer = sFilePath.IndexOf(":", lPosDrive + 1)

            If (lPosNextDrive > lPosDrive) Then
                sFilePath = sFilePath.Substring(0, lPosNextDrive)
            End If

            With CFileIo.Inst
                ' If that text is not an existing file, the part before the first colon is used,
                ' e.g. "src/a.c:12: error" gives "src/a.c"; the path is returned whether it exists
                ' or not, and ViewTarget then tries it under the working directory.
                If Not (.FileExists(sFilePath)) Then

                    'ビルドエラーの行を分解する
                    Dim asData() As String = m_sMsg.Split(":"c)

                    'ファイルパス(例：/home/user/a.cpp)
                    sFilePath = asData(0)

                    If (asData.Length > 2 AndAlso _
                        CCommon.IsNum(asData(1)) AndAlso _
                        asData.Length > 3) Then

                        Dim sKind As String = asData(2)

                        sKind.IndexOf("Warning")
                    End If

                    Dim sMsg As String = asData(asData.Length - 1).Trim

                    If (sMsg.Length > 0) Then

                    End If

                End If
            End With

            Return sFilePath

        End Function

        ''' <summary>
        ''' Owning CCmdOprt, used for its working directory and to search its output lists.
        ''' </summary>
        Private m_oCtrl As CCmdOprt = Nothing

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal v_oCtrl As CCmdOprt)
            m_oCtrl = v_oCtrl
        End Sub

    End Class

End Class
