' Wraps System.IO file, directory and text-stream operations, usually reached through the shared
' instance from Inst. The create, move, delete and write helpers catch exceptions and report
' False; the read, listing and path helpers let exceptions through. Text is read and written in
' the code page held in EncodingId, 0 by default, which Encoding.GetEncoding maps to the platform
' default. On writing, a cached UTF encoding object replaces the one for a matching code page.
Imports System.IO
Imports System.Text

Public Class CFileIo

    Public Sub New()
        m_iEncodeId = 0

    End Sub

    ''' <summary>
    ''' There is one shared instance, so an EncodingId set through Inst applies to every caller that
    ''' uses Inst.
    ''' </summary>
    Private Shared ms_oInfo As New CFileIo
    ''' <summary>
    ''' Filled once by InitEncList and shared by all instances.
    ''' </summary>
    Private Shared ms_lstUTFEncList As New CList

    Public Shared Function Inst() As CFileIo
        Return ms_oInfo
    End Function

    Private m_iEncodeId As Integer    ''エンコードID
    Public Property EncodingId() As Integer
        Get
            Return m_iEncodeId
        End Get
        Set(ByVal value As Integer)
            m_iEncodeId = value
        End Set
    End Property

    'エンコーディング取得。
    Public Function GetCurEncoding() As Encoding
        Return Encoding.GetEncoding(m_iEncodeId)
    End Function
    'バイト配列変換。文字コード成分を除く。
    Public Function ByteToString(ByVal v_bytaBuff As Byte()) As String
        Return Encoding.GetEncoding(EncodingId).GetString(v_bytaBuff)
    End Function

    Public Function MakeDir(ByVal v_sPath As String) As Boolean
        Try
            ' CreateDirectory also creates missing parents and succeeds when the folder already
            ' exists.
            IO.Directory.CreateDirectory(v_sPath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function MakeDirIfNotExists(ByVal v_sPath As String) As Boolean
        If Not DirExists(v_sPath) Then
            Return MakeDir(v_sPath)
        Else
            Return True
        End If
    End Function

    Public Function Rename(ByVal v_sPathOld As String, ByVal v_sPathNew As String) As Boolean
        Try
            ' Directory.Move moves a file or a folder, so this renames files too. It fails when
            ' the target already exists.
            IO.Directory.Move(v_sPathOld, v_sPathNew)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    '親ディレクトリ等を調べる。
    Public Function ParentDir(ByVal v_sPath As String) As String
        ' GetParent resolves a relative path against the current directory. For a root path it
        ' returns Nothing, and the FullName access throws.
        Return IO.Directory.GetParent(v_sPath).FullName
    End Function
    Public Function IsAbsPath(ByVal v_sPath As String) As Boolean
        Return System.IO.Path.IsPathRooted(v_sPath)
    End Function


    'パス、ファイル名分離。
    Public Function GetFileNm(ByVal v_sPath As String) As String
        Return System.IO.Path.GetFileName(v_sPath)
    End Function
    Public Function GetFileNmWithoutExt(ByVal v_sPath As String) As String
        Return System.IO.Path.GetFileNameWithoutExtension(v_sPath)
    End Function

    Public Function GetParentDirPath(ByVal v_sPath As String) As String
        ' A pure string operation, unlike ParentDir, so nothing is resolved against the disk or
        ' the current directory; a root path gives Nothing.
        Return System.IO.Path.GetDirectoryName(v_sPath)
    End Function

    'v_sPathディレクトリ
    Public Function GetFilesInDir(ByVal v_sPath As String) As String()
        Return System.IO.Directory.GetFiles(v_sPath)
    End Function

    'v_sPathディレクトリ
    Public Function GetDirsInDir(ByVal v_sPath As String) As String()
        Return System.IO.Directory.GetDirectories(v_sPath)
    End Function

    '拡張子除去/取得
    Public Function CutOffExt(ByVal v_sPath As String) As String
        ' Also drops the directory part, so it matches GetFileNmWithoutExt, e.g. dir\b.txt gives
        ' b.
        Return System.IO.Path.GetFileNameWithoutExtension(v_sPath)
    End Function
    Public Function GetExt(ByVal v_sPath As String) As String
        Return System.IO.Path.GetExtension(v_sPath)
    End Function

    'ファイル存在チェック
    Public Function FileExists(ByVal v_sPath As String) As Boolean
        Return IO.File.Exists(v_sPath)
    End Function
    Public Function FileExists(ByVal v_sDir As String, ByVal v_sFileNm As String) As Boolean
        ' The file name is a search pattern, so a wildcard such as *.txt matches any file with
        ' that extension. A missing folder throws.
        Dim iFileArry As String() = _
            System.IO.Directory.GetFiles _
            (v_sDir, v_sFileNm, IO.SearchOption.TopDirectoryOnly)
        If iFileArry.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    'ディレクトリ存在チェック
    Public Function DirExists(ByVal v_sPath As String) As Boolean
        Return IO.Directory.Exists(v_sPath)
    End Function

    'ファイル削除
    Public Function DelFile(ByVal v_sPath As String) As Boolean
        Try
            IO.File.Delete(v_sPath)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function DelFileWithChk(ByVal v_sPath As String) As Boolean
        ' Returns False both when the file is absent and when the delete fails.
        If FileExists(v_sPath) Then
            Return DelFile(v_sPath)
        End If
        Return False
    End Function
    'ディレクトリ削除
    Public Function DelDir(ByVal v_sPath As String) As Boolean
        Try
            Dim di As DirectoryInfo = New DirectoryInfo(v_sPath)
            di.Delete(True)     'すべてのサブディレクトリとファイルを削除
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Returns True even when single deletes fail, and an empty path returns at once. The folder
    ''' itself is removed once no subfolder is left in it.
    ''' </summary>
    Public Function DelDirRecursive(ByVal v_sPath As String) As Boolean
        If v_sPath.Length = 0 Then Return True
        ' Subfolders are handled before this folder's files, depth first.
        Dim sSubDirArry As String() = GetDirsInDir(v_sPath)
        For Each sSubDir As String In sSubDirArry
            DelDirRecursive(sSubDir)
        Next
        Dim sFileArry As String() = GetFilesInDir(v_sPath)
        For Each sFile As String In sFileArry
            DelFile(sFile)
        Next
        If GetDirsInDir(v_sPath).Length = 0 Then
            DelDir(v_sPath)
        End If
        Return True
    End Function

    Public Sub SetCurrentDirectory(ByVal v_sDirPath As String)
        ' Changes the process-wide current directory, against which every relative path passed to
        ' these methods is then resolved.
        System.IO.Directory.SetCurrentDirectory(v_sDirPath)
    End Sub

    '・バッファに読み込み
    Public Function ReadFileConts(ByVal v_sPath As String) As String
        Dim oStreamReader As StreamReader = CreateReadStream(v_sPath)
        ' StreamReader still honours a byte order mark, which takes precedence over EncodingId.
        Dim sConts As String = oStreamReader.ReadToEnd()
        oStreamReader.Close()
        Return sConts
    End Function

    Public Function WriteFileConts(ByVal v_sPath As String, ByVal v_sConts As String, ByVal v_bAppend As Boolean) As Boolean
        Dim oStreamWriter As StreamWriter = Nothing
        Try
            oStreamWriter = CreateWriteStream(v_sPath, v_bAppend)
            oStreamWriter.Write(v_sConts)
            If Not v_bAppend Then
                oStreamWriter.Flush()
            End If
            oStreamWriter.Close()
            Return True
        Catch ex As Exception
            ' A writer opened before the failure is closed, so the file is not left locked.
            If Not IsNothing(oStreamWriter) Then
                oStreamWriter.Close()
            End If
            Return False
        End Try

    End Function

    Public Function ChkWriteDone(ByVal v_sPath As String) As Boolean
        Try
            ' FileMode.Append creates a missing file and fails when another handle keeps the file
            ' from being opened for writing. True therefore means the path can be written right
            ' now.
            IO.File.Open(v_sPath, IO.FileMode.Append).Close()
        Catch ex As Exception
            GoTo err
        End Try

        Return True
err:
        Return False
    End Function

    Public Function GetStringConts(ByVal v_sCode As String) As CList
        ' ReadLine splits on CR, LF or CRLF, and a final line break adds no empty entry, e.g. a
        ' CRLF b LF gives two lines.
        Dim oSr As StringReader = New StringReader(v_sCode)
        Dim oRtn As New CList
        Dim sLine As String = oSr.ReadLine()
        While Not sLine Is Nothing
            oRtn.Add(sLine)
            sLine = oSr.ReadLine()
        End While
        oSr.Close()

        Return oRtn
    End Function

    '・バッファに読み込み(StreamReader)
    Public Function CreateReadStream(ByVal v_sPath As String) As StreamReader
        Return New StreamReader(v_sPath, GetCurEncoding())
    End Function

    '・バッファに書き込み(StreamWriter/BOMがつけられないのが難点)
    Public Function CreateWriteStream(ByVal v_sPath As String, ByVal v_bAppend As Boolean) As StreamWriter
        Dim oEncoding As Encoding = GetCurEncoding()
        ' The cached UTF objects use default constructors. A UTF-8 code page is therefore written
        ' without a byte order mark, while UTF-16 and UTF-32 keep one.
        InitEncList()
        With ms_lstUTFEncList
            For iIdx As Integer = 0 To .Count - 1
                Dim oUTFEnc As Encoding = DirectCast(ms_lstUTFEncList(iIdx), Encoding)
                If oEncoding.CodePage = oUTFEnc.CodePage Then
                    oEncoding = oUTFEnc
                    Exit For
                End If
            Next
        End With

        Dim oStreamWriter As StreamWriter = New StreamWriter(v_sPath, v_bAppend, oEncoding)
        Return oStreamWriter
    End Function
    Private Shared Sub InitEncList()
        With ms_lstUTFEncList
            ' The Count check turns later calls into no-ops, so the four encoding objects are
            ' created only once.
            If .Count > 0 Then Exit Sub
            .Add(New UTF7Encoding)
            .Add(New UTF8Encoding)
            .Add(New UnicodeEncoding)
            .Add(New UTF32Encoding)
        End With
    End Sub

End Class
