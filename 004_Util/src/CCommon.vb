' Shared helpers for clipboard access, hex colour parsing, fonts, tab-to-space expansion,
' timestamps, opening documents, numeric-string checks, array copy, compare, split and join,
' reflective construction and C-style comment removal. The methods stand alone except that
' ExchangeTabToBlanc builds on GetStringReader and MakeTabBlanc. Shared state is limited to the
' tab width behind TAB_CNT and one lazily created CopyInfo that holds a key and an object for all
' callers.
Imports System.Drawing.Text
Imports System.IO
Imports System.Threading
Imports System.Text

Public Class CCommon

#Region "変数"
#Region "定数"
    '------------------------------------------------------------
    ' TABの個数
    '------------------------------------------------------------
    Private Shared ms_iTabCnt As Integer = 4
#End Region

#Region "部品用データ"
    Private Shared ms_oCopyInfo As CopyInfo
#End Region
#End Region

#Region "プロパティ"
    '-------------------------------------------
    ' ＴＡＢの個数
    '-------------------------------------------
    Public Shared Property TAB_CNT() As Integer
        Get
            Return ms_iTabCnt
        End Get
        Set(ByVal value As Integer)
            ms_iTabCnt = value
        End Set
    End Property

    '-------------------------------------------
    ' 部品用データ
    '-------------------------------------------
    Public Shared ReadOnly Property Copy() As CopyInfo
        Get
            ' Created on first read, so every later read returns the same instance and its
            ' key/object pair is shared program-wide.
            If IsNothing(ms_oCopyInfo) Then ms_oCopyInfo = New CopyInfo()
            Return ms_oCopyInfo
        End Get
    End Property
#End Region

#Region "フォルダー名取得"
    '------------------------------------------------------------
    '	機能：ログインユーザのアプリケーションデータフォルダーパスを取得する
    '	引数：なし
    '	戀り：アプリケーションデータフォルダーパス
    '------------------------------------------------------------
    Public Shared Function GetUserApDataPath() As String
        ' This is the per-user local (non-roaming) application data folder of the account running
        ' the process.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    End Function
#End Region

#Region "クリップボードとの入出力"
    '-------------------------------------------
    '	機能：クリップボードにデータを設定する
    '	引数：String    設定する文字列
    '	戀り：なし
    '-------------------------------------------
    Public Shared Sub CopyToClipBoard(ByVal v_sStr As String)
        ' Nothing clears the clipboard rather than storing an empty value. Like other Clipboard
        ' calls, this needs an STA thread and otherwise throws ThreadStateException.
        If Not (IsNothing(v_sStr)) Then
            Clipboard.SetDataObject(v_sStr)
        Else
            Clipboard.Clear()
        End If
    End Sub

    '-------------------------------------------
    '	機能：クリップボードにデータを設定する
    '	引数：Object    設定するオブジェクト
    '	戀り：なし
    '-------------------------------------------
    Public Shared Sub CopyToClipBoard(ByVal v_oObj As Object)
        ' Same rule for any object: Nothing clears the clipboard. A String argument binds to the
        ' String overload instead, with the same effect.
        If Not (IsNothing(v_oObj)) Then
            Clipboard.SetDataObject(v_oObj)
        Else
            Clipboard.Clear()
        End If
    End Sub

    '-------------------------------------------
    '	機能：クリップボードからオブジェクトデータを取得する
    '	引数：なし
    '	戀り：Object    データオブジェクト
    '-------------------------------------------
    Public Shared Function GetFromClipBoard() As Object
        Return Clipboard.GetDataObject()
    End Function

    '-------------------------------------------
    '	機能：クリップボードから文字列を取得する
    '	引数：なし
    '	戀り：String    文字列
    '-------------------------------------------
    Public Shared Function GetTextFromClipBoard() As String

        Dim l_oIData As IDataObject = Clipboard.GetDataObject()

        ' An empty string stands both for no clipboard data and for data without a text format, so
        ' callers cannot tell these apart from genuinely empty text.
        If IsNothing(l_oIData) Then
            Return ""
        ElseIf Not l_oIData.GetDataPresent(DataFormats.Text) Then
            Return ""
        End If

        Return l_oIData.GetData(DataFormats.Text)
    End Function
#End Region

#Region "スレッド用"
    '------------------------------------------------------------
    'アクティブなスレッドを指定された時間スリープ状態にする。
    ' Param      : 
    '             v_iMSec ( Integer ) : スリープ時間
    ' Return    :   なし
    '------------------------------------------------------------
    Public Shared Sub Wait(ByVal v_iMSec As Integer)
        Thread.Sleep(v_iMSec)
    End Sub
#End Region

#Region "色用"
    '------------------------------------------------------------
    '   機能：RGB文字列を色オブジェクトに変換する
    '   戀り：色オブジェクト
    '------------------------------------------------------------
    Public Shared Function GetColor(ByVal v_sRgb As String) As Drawing.Color
        ' Accepts exactly six hex digits with no leading '#'; any other length, or a non-hex digit
        ' caught below, yields black. For example, "FF8000" gives 255, 128 and 0.
        If v_sRgb.Length <> 6 Then Return Color.Black

        Try

            'RGBの文字列を分割する   
            Dim r As Short = Convert.ToInt16(v_sRgb.Substring(0, 2), 16)
            ' Two hex digits cannot exceed 255, the top of FromArgb's 0 to 255 range, so no range
            ' check is needed.
            Dim g As Integer = Convert.ToInt16(v_sRgb.Substring(2, 2), 16)
            Dim b As Integer = Convert.ToInt16(v_sRgb.Substring(4, 2), 16)

            'Colorオブジェクトを作成する
            Return Color.FromArgb(r, g, b)

        Catch ex As Exception

            'エラーの場合黒を返す
            Return Color.Black

        End Try

    End Function

    '------------------------------------------------------------
    '   機能：RGB文字列と透過項目から色オブジェクトを作成する
    '   引数：v_sRgb    RBG文字列
    '        v_iA      透過項目
    '------------------------------------------------------------
    Public Shared Function GetColor(ByVal v_sRgb As String, ByVal v_iA As Integer) As Drawing.Color
        ' An unparsable string gives black that carries the requested alpha.
        Return GetColorWithTP(GetColor(v_sRgb), v_iA)
    End Function

    Public Shared Function GetColorWithTP(ByVal v_oClr As System.Drawing.Color, ByVal v_iA As Integer) As Drawing.Color
        ' Keeps the red, green and blue of v_oClr and replaces only its alpha. A v_iA outside 0 to
        ' 255 makes FromArgb throw ArgumentException.
        Return Color.FromArgb(v_iA, v_oClr)
    End Function
#End Region

#Region "フォント関連"
    '------------------------------------------------------------
    '   機能：インストールされているフォントリストを取得する
    '------------------------------------------------------------
    Public Shared Function GetFontFamilies() As FontFamily()
        Dim l_oFontMngr As New InstalledFontCollection()
        Return l_oFontMngr.Families
    End Function

    '------------------------------------------------------------
    '   機能：指定されたフォント、サイズのフォントオブジェクトを返す
    '	引数：v_sFontNm フォント名
    '        v_fSize サイズ
    '	戀り：フォントオブジェクト
    '------------------------------------------------------------
    Public Shared Function GetFont(ByVal v_sFontNm As String, ByVal v_fSize As Single) As Font
        ' The size is in points, the Font constructor's default unit. A size of zero or less
        ' throws ArgumentException.
        Return New Font(v_sFontNm, v_fSize)
    End Function

    '------------------------------------------------------------
    '   機能：一般にてよく使われるフォントサイズを返す
    '------------------------------------------------------------
    Public Shared Function GetFontSizeDif() As String()
        Return New String() {"6", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36"}
    End Function

    '------------------------------------------------------------
    '   機能：2つのフォントの内容が異なるかチェックする。
    '------------------------------------------------------------
    Public Shared Function FontDiff(ByVal v_oFont1 As Font, ByVal v_oFont2 As Font) As Boolean
        ' Null cases are settled first, so Name and Size are read only when both fonts exist. Only
        ' name and size count: the same family at 10 points, bold versus regular, is reported as
        ' not different.
        If IsNothing(v_oFont1) And Not IsNothing(v_oFont2) Then
            Return True
        ElseIf Not IsNothing(v_oFont1) And IsNothing(v_oFont2) Then
            Return True
        ElseIf IsNothing(v_oFont1) And IsNothing(v_oFont2) Then
            Return False
        ElseIf v_oFont1.Name <> v_oFont2.Name Then
            Return True
        ElseIf v_oFont1.Size <> v_oFont2.Size Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "テキスト関連"
    '------------------------------------------------------------
    '   機能：指定されたカラム位置、TAB数に合わせたTABに対する空白を作成する
    '   引数：v_iClmCnt 何文字目か
    '        v_iTabCnt TABの個数
    '	戀り：TABに対する空白
    '------------------------------------------------------------
    Public Shared Function MakeTabBlanc(ByVal v_iClmCnt As Integer, ByVal v_iTabCnt As Integer) As String
        ' Returns the spaces from zero-based column v_iClmCnt up to the next multiple of
        ' v_iTabCnt, never fewer than one. Column 5 with width 4 gives 4 - 1 = 3 spaces, and
        ' column 8 gives a full 4. A width of 0 returns a real tab instead, which also keeps Mod
        ' from dividing by zero.
        Dim l_sBlanc As String = ""
        If v_iTabCnt = 0 Then
            l_sBlanc = ControlChars.Tab & ""
        Else
            For l_iDif As Integer = 0 To v_iTabCnt - (v_iClmCnt Mod v_iTabCnt) - 1
                l_sBlanc &= " "
            Next
        End If
        Return l_sBlanc
    End Function

    '------------------------------------------------------------
    '    機能:テキスト内のタブを指定されたTABの大きさごとにスペースに変換する
    '    引数：v_sText テキスト
    '        v_iTabCnt TABの大きさ
    '　　　　　 v_sCrLf   改行コード
    '------------------------------------------------------------
    Public Shared Function ExchangeTabToBlanc(ByVal v_sText As String, ByVal v_iTabCnt As Integer, ByVal v_sCrLf As String) As String
        ' Text without tabs comes back untouched, line endings included. This also covers the
        ' empty string, which the last-character check below could not handle.
        If v_sText.IndexOf(vbTab) < 0 Then
            Return v_sText
        End If

        ' ReadLine accepts CR, LF and CR LF alike, and the lines are rejoined with v_sCrLf, so
        ' every line break in the result becomes v_sCrLf.
        Dim l_oStrReader As StringReader = GetStringReader(v_sText)
        Dim l_oStrBuff As New CStrBuff()

        Dim l_sLine As String = l_oStrReader.ReadLine()
        Dim l_bIsFirstLine As Boolean = True

        While Not IsNothing(l_sLine)

            If Not l_bIsFirstLine Then
                l_oStrBuff.Append(v_sCrLf)
            Else
                l_bIsFirstLine = False
            End If

            Dim l_iTabIdx As Integer = l_sLine.IndexOf(vbTab)
            While l_iTabIdx >= 0
                ' Tab stops follow v_iTabCnt. Example: "a", tab, "b" with 4 becomes "a", three
                ' spaces, "b".
                Dim l_sBlanc As String = MakeTabBlanc(l_iTabIdx, v_iTabCnt)
                l_sLine = CSrchRep.ReplaceByIdx(l_sLine, l_iTabIdx, l_iTabIdx, l_sBlanc)
                ' The search restarts on the already expanded line, so each tab's column counts
                ' the spaces inserted before it, and the loop ends only once each replacement has
                ' removed its tab. For example, "a", tab, "bc", tab, "d" with width 4 gives "a"
                ' plus 3 spaces, "bc" plus 2 spaces, then "d".
                l_iTabIdx = l_sLine.IndexOf(vbTab)
            End While

            l_oStrBuff.Append(l_sLine)

            l_sLine = l_oStrReader.ReadLine()
        End While

        Dim l_sRes As String = l_oStrBuff.ToString()
        ' ReadLine drops the text's final line break, so one v_sCrLf is added back when the input
        ' ended in LF, which includes CR LF.
        If v_sText.Chars(v_sText.Length - 1) = vbLf Then
            l_sRes &= v_sCrLf
        End If
        Return l_sRes
    End Function

#End Region

#Region "日付関連"

    Public Shared Function GetDateTime() As String
        ' Built as yyyyMMddHHmmss from local time, with the hour on the 24-hour clock and every
        ' part after the year padded to two digits, so the strings sort in time order.
        Dim l_oDT As System.DateTime = DateTime.Now
        Dim l_iMonth As String = l_oDT.Month
        If l_oDT.Month < 10 Then l_iMonth = "0" & l_iMonth
        Dim l_iDay As String = l_oDT.Day
        If l_oDT.Day < 10 Then l_iDay = "0" & l_iDay
        Dim l_iHour As String = l_oDT.Hour
        If l_oDT.Hour < 10 Then l_iHour = "0" & l_iHour
        Dim l_iMinute As String = l_oDT.Minute
        If l_oDT.Minute < 10 Then l_iMinute = "0" & l_iMinute
        Dim l_iSecond As String = l_oDT.Second
        If l_oDT.Second < 10 Then l_iSecond = "0" & l_iSecond
        Return l_oDT.Year & l_iMonth & l_iDay & l_iHour & l_iMinute & l_iSecond
    End Function

#End Region

#Region "ドキュメント起動関連"
    '------------------------------------------------------------
    '    機能：ファイルパスからドキュメントを別プロセスで起動する
    '    引数：v_sDocPath ドキュメントのパス
    ' 戀り：True    起動成功
    '      False   起動失敗
    '------------------------------------------------------------
    Public Shared Function OpenDoc(ByVal v_sDocPath As String) As Boolean
        Try
            ' A path passed to Start goes through the shell, so a document opens with its
            ' associated program. True only means Start did not throw. Mono's shell start off
            ' Windows runs no associated program, so there the desktop's opener (xdg-open) gets
            ' the path, with the system's separator.
            If IO.Path.DirectorySeparatorChar = "\"c Then
                System.Diagnostics.Process.Start(v_sDocPath)
            Else
                System.Diagnostics.Process.Start("xdg-open", """" & v_sDocPath.Replace("\"c, "/"c) & """")
            End If
        Catch ex As Exception
            ' Every exception from Start, whatever its cause, is reduced to False.
            Return False
        End Try

        Return True
    End Function
#End Region

#Region "string型数値用関数"
    '------------------------------------------------------------
    '    機能：文字列が数字になっているかチェックする
    '    引数：v_sStr チェックする文字列
    ' 戀り：True    数字
    '      False   以外
    '------------------------------------------------------------
    Public Shared Function IsNum(ByVal v_sStr As String) As Boolean
        ' Digits, '-' and '.' may appear anywhere and any number of times, so "1-2..3", "-" and
        ' "." all pass, while empty fails. Char.IsNumber also admits non-ASCII numerals such as
        ' full-width digits.
        If v_sStr.Length = 0 Then Return False

        For idx As Integer = 0 To v_sStr.Length - 1
            Dim c As Char = v_sStr.Chars(idx)

            '-,.,数字以外の場合失敗
            If Char.IsNumber(c) = False AndAlso (c <> "-" And c <> ".") Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Shared Function IsIntNum(ByVal v_sStr As String) As Boolean
        ' Only digits are allowed, so "-5" is False while "007" passes. Length is not limited, so
        ' True does not mean the value fits an Integer.
        If v_sStr.Length = 0 Then Return False

        For idx As Integer = 0 To v_sStr.Length - 1
            If Char.IsNumber(v_sStr.Chars(idx)) = False Then Return False
        Next

        Return True
    End Function
#End Region

#Region "string配列用関数"
#Region "分割結合の関数"
    Public Shared Function SplitByStr(ByVal v_sStr As String, ByVal v_sDlmt As String) As String()
        ' Declared with bound -1, this is an empty array, which an empty input returns in place of
        ' the single empty element String.Split would give.
        Dim l_saRes(-1) As String

        If v_sStr.Length > 0 Then
            ' A delimiter of two or more characters uses the string-array overload so it is
            ' matched as a whole. StringSplitOptions.None keeps empty elements, so "a::::b" split
            ' by "::" gives "a", "", "b".
            If v_sDlmt.Length > 1 Then
                Dim l_saDlmt(1) As String
                l_saDlmt(0) = v_sDlmt
                l_saRes = v_sStr.Split(l_saDlmt, StringSplitOptions.None)
            Else
                l_saRes = v_sStr.Split(v_sDlmt)
            End If
        End If

        Return l_saRes
    End Function

    Public Shared Function BindDlmtStr(ByVal v_saStrAry() As String, ByVal v_iCnt As Integer, ByVal v_sDlmt As String) As String
        Dim l_sRes As String = ""

        ' Joins the first v_iCnt elements with the delimiter only between them: {"a","b","c"} with
        ' 2 and "," gives "a,b". A count of 0 returns "", and a Nothing element adds nothing
        ' because & treats it as empty.
        For idx As Integer = 0 To v_iCnt - 1
            If idx > 0 Then
                l_sRes &= v_sDlmt
            End If
            l_sRes &= v_saStrAry(idx)
        Next

        Return l_sRes
    End Function

    Public Shared Function BindDlmtStr(ByVal v_saStrAry() As String, ByVal v_sDlmt As String) As String
        Return BindDlmtStr(v_saStrAry, v_saStrAry.Length, v_sDlmt)
    End Function
#End Region

#Region "指定された文字列配列のコピー"
    Public Shared Sub CopyStrAry(ByVal v_saFr() As String, ByVal v_saTo() As String)

        ' Copies as many elements as both arrays hold. Target elements past the source's length
        ' keep their values.
        For idx As Integer = 0 To v_saFr.Length - 1
            If idx > v_saTo.Length - 1 Then
                Exit For
            End If
            v_saTo(idx) = v_saFr(idx)
        Next
    End Sub

    Public Shared Function CopyStrAry(ByVal v_saFr() As String) As String()
        Dim l_saRes(-1) As String

        ReDim l_saRes(v_saFr.Length - 1)

        CopyStrAry(v_saFr, l_saRes)

        Return l_saRes
    End Function

    Public Shared Function CopyIntAry(ByVal v_iaFr() As Integer) As Integer()
        Dim l_iaRes(v_iaFr.Length - 1) As Integer

        For idx As Integer = 0 To v_iaFr.Length - 1
            l_iaRes(idx) = v_iaFr(idx)
        Next

        Return l_iaRes
    End Function

    Public Shared Sub CopyIntAry(ByVal v_iaFr() As Integer, ByVal v_iaTo() As Integer)

        For idx As Integer = 0 To v_iaTo.Length - 1
            If idx >= v_iaFr.Length Then Exit For
            v_iaTo(idx) = v_iaFr(idx)
        Next
    End Sub

    Public Shared Function StrAryToIntAry(ByVal v_saFr() As String) As Integer()
        Dim l_iaRes(v_saFr.Length - 1) As Integer

        For idx As Integer = 0 To v_saFr.Length - 1
            ' Uses implicit String-to-Integer conversion. A fractional string rounds to the
            ' nearest even integer ("2.5" gives 2), and a non-numeric one throws
            ' InvalidCastException, ending the whole conversion.
            l_iaRes(idx) = v_saFr(idx)
        Next

        Return l_iaRes
    End Function

    Public Shared Function IntAryToStrAry(ByVal v_iaFr() As Integer) As String()
        Dim l_saRes(v_iaFr.Length - 1) As String

        For idx As Integer = 0 To v_iaFr.Length - 1
            l_saRes(idx) = v_iaFr(idx)
        Next

        Return l_saRes
    End Function

#End Region

#Region "指定された文字列配列が同じかチェックする"
    Public Shared Function ChkStrAryEqual(ByVal v_saFr() As String, ByVal v_saTo() As String) As Boolean

        ' Length is compared first, so the index loop never runs past the shorter array. VB string
        ' comparison treats Nothing and "" as equal, and case handling follows the file's Option
        ' Compare setting.
        If v_saFr.Length <> v_saTo.Length Then Return False

        For idx As Integer = 0 To v_saFr.Length - 1
            If v_saTo(idx) <> v_saFr(idx) Then Return False
        Next

        Return True
    End Function

    Public Shared Function ChkIntAryEqual(ByVal v_iaFr() As Integer, ByVal v_iaTo() As Integer) As Boolean

        If v_iaFr.Length <> v_iaTo.Length Then Return False

        For idx As Integer = 0 To v_iaFr.Length - 1
            If v_iaFr(idx) <> v_iaTo(idx) Then Return False
        Next

        Return True
    End Function

#End Region

#Region "指定文字を除く文字列が同じかチェックする"
    ''' <summary>
    ''' Ignores one position: {"a","x","c"} and {"a","y","c"} with index 1 are equal. Lengths must
    ''' still match, and an index outside the arrays skips nothing.
    ''' </summary>
    Public Shared Function ChkStrAryEqual(ByVal v_saFr() As String, ByVal v_saTo() As String, ByVal v_iExceptIdx As Integer) As Boolean
        If v_saFr.Length <> v_saTo.Length Then Return False

        For idx As Integer = 0 To v_saFr.Length - 1
            If idx <> v_iExceptIdx Then
                If v_saTo(idx) <> v_saFr(idx) Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function
#End Region
#End Region

#Region "初期インスタンスを取得することにより作成する"
    '------------------------------------------------------------
    '    機能：指定された型のインスタンスを作成する
    '    引数：v_oType 作成したい型
    ' 戀り：None    作成失敗
    '      Obj    作成インスタンス
    '------------------------------------------------------------
    Public Shared Function CreateNewObj(ByVal v_oType As Type) As Object
        Dim l_saConsType(-1) As Type
        ' GetConstructor with an empty type array finds a public parameterless instance
        ' constructor, or Nothing if there is none.
        Dim l_oConInfo As System.Reflection.ConstructorInfo = v_oType.GetConstructor(l_saConsType)

        Try
            ' A missing constructor, which makes Invoke run on Nothing, and an exception thrown by
            ' the constructor both end in the Catch, so either failure returns Nothing.
            Return l_oConInfo.Invoke(Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "C言語コメントの除去"
    '------------------------------------------------------------
    '    機能：ソースコードよりＣ狽ﾌコメント部分を取り出す
    '    引数：v_sCode ソースコード
    ' 戀り：ソースコード
    '------------------------------------------------------------
    Public Shared Function CutOffCComment(ByVal v_sCode As String) As String
        Dim l_oReader As New StringReader(v_sCode)

        Dim l_oSBuf As New System.Text.StringBuilder()

        Dim l_sLine As String = l_oReader.ReadLine()
        Dim l_bIsComment As Boolean = False

        While Not IsNothing(l_sLine)

            If l_bIsComment Then
                If l_sLine.IndexOf("*/") >= 0 Then
                    l_bIsComment = False
                    If l_sLine.Trim.Length > 2 Then
                        l_sLine = l_sLine.Substring(l_sLine.IndexOf("*/") + 2)
                    Else
                        l_sLine = ""
                    End If
                    If l_sLine.Trim.Length > 0 Then
                        ' Peek returns -1 once the reader is exhausted, so the last line is
                        ' appended without a trailing break.
                        If l_oReader.Peek() > 0 Then
                            l_oSBuf.AppendLine(l_sLine.Trim)
                        Else
                            l_oSBuf.Append(l_sLine.Trim)
                        End If
                    End If
                End If
            Else
                If l_sLine.IndexOf("/*") >= 0 Then
                    Dim l_sRem As String = l_sLine.Substring(l_sLine.IndexOf("/*"))
                    l_sLine = l_sLine.Substring(0, l_sLine.IndexOf("/*"))
                    If l_sRem.IndexOf("*/") >= 0 Then
                        l_sLine &= l_sRem.Substring(l_sRem.IndexOf("*/") + 2)
                    Else
                        l_bIsComment = True
                    End If
                End If

                If l_sLine.IndexOf("//") >= 0 Then
                    l_sLine = l_sLine.Substring(0, l_sLine.IndexOf("//"))
                    If l_bIsComment Then l_bIsComment = False
                End If

                If l_sLine.Trim.Length > 0 Then
                    If l_oReader.Peek() > 0 Then
                        l_oSBuf.AppendLine(l_sLine.Trim)
                    Else
                        l_oSBuf.Append(l_sLine.Trim)
                    End If
                End If
            End If

            l_sLine = l_oReader.ReadLine()
        End While

        Return l_oSBuf.ToString()
    End Function
#End Region

#Region "ユーティリティ関数"
    '------------------------------------------------------------
    '    機能：文字列からＳｔｒｉｎｇＲｅａｄｅｒを取得する
    '    引数：v_sStr Ｓｔｒｉｎｇを取得したい文字列
    '   戀り：StringReader
    '------------------------------------------------------------
    Public Shared Function GetStringReader(ByVal v_sStr As String) As StringReader
        ' ExchangeTabToBlanc uses this to read text line by line.
        Return New StringReader(v_sStr)
    End Function
#End Region


#Region "データ型"
    ''' <summary>
    ''' A single key and object slot reached through CCommon.Copy. SetRef replaces both together,
    ''' and the key alone decides what HasRef reports.
    ''' </summary>
    Public Class CopyInfo

#Region "変数"
        Private m_sCopyKey As String
        Private m_oCopyObj As Object
#End Region

#Region "更新"
        Public Sub SetRef(ByVal v_sKey As String, ByVal v_oData As Object)
            Me.m_sCopyKey = v_sKey
            Me.m_oCopyObj = v_oData
        End Sub
#End Region

#Region "取得"
        Public Function GetRef() As Object
            Return m_oCopyObj
        End Function

        Public Function GetRefKey() As String
            Return m_sCopyKey
        End Function
#End Region

#Region "チェック"
        Public Function HasRef() As Boolean
            ' True only for a non-empty key, so the "" set by the constructor means nothing is
            ' held.
            If m_sCopyKey.Length > 0 Then
                Return True
            End If
            Return False
        End Function

        Public Function HasRef(ByVal v_sKey As String) As Boolean
            ' VB's = treats Nothing as "", so HasRef(Nothing) is True while the key is still
            ' empty.
            If v_sKey = m_sCopyKey Then
                Return True
            End If
            Return False
        End Function
#End Region

#Region "コンストラクタ/デストラクタ"
        ''' <summary>
        ''' Friend keeps outside assemblies from creating one, so they reach it through
        ''' CCommon.Copy. The key starts as "", so HasRef() is False until SetRef runs.
        ''' </summary>
        Friend Sub New()
            m_sCopyKey = ""
            m_oCopyObj = ""
        End Sub
#End Region
    End Class
#End Region

End Class
