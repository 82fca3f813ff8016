' Provides shared text helpers for scanning C-style source held in strings. They cover whole-word
' search and replacement, matching of parentheses, locating and erasing function calls, and adding
' or removing indentation. Most searches build a regular expression from a character set or a word
' and return an index, with -1 meaning not found; ranges are passed as inclusive start and end
' indices. Replacement walks forward through SearchWordOnCCode, which splits dotted names and
' hands single words to SearchWordOnCCodeSub, and then splices the text with ReplaceByIdx. Call
' handling chains SearchWordOnCCode, SearchNotChar and SearchFramEnd, and FuncInfo keeps the name,
' bounds and trimmed arguments found by one such search.
Imports System
Imports System.IO
Imports System.Text.RegularExpressions

Public Class CSrchRep
    Enum ESearchFrom
        SEARCH_BEF_WORD     ' 指定インデックスから前の単語を取得する
        SEARCH_AFT_WORD     ' 指定インデックスから後の単語を取得する
        SEARCH_ON_WORD      ' 指定インデックスの単語を取得する
    End Enum

    ''' <summary>
    ''' Character class of the characters that may form a word; REG_NOT_C_WORD is its complement and
    ''' serves as the boundary on each side of a searched word.
    ''' </summary>
    Private Const REG_C_WORD As String = "[0-9a-zA-Z_]"
    Private Const REG_NOT_C_WORD As String = "[^0-9a-zA-Z_]"
    Private Const REG_NOT_C_WORD2 As String = "[^0-9a-zA-Z_\.]"
    ''' <summary>
    ''' Separator set that SearchChar and its relatives place inside a regex character class, where
    ''' \t and \n become tab and line feed. The word helpers append '.' to it unless dots count as
    ''' part of a word.
    ''' </summary>
    Private Const SEARCH_NOT_C_WORD As String = " \t\n=;,()!<>"

    '-------------------------------------------------------------------------------
    ' v_sCodeの行コレクションを取得します

    Public Shared Function GetStringConts(ByVal v_sCode As String) As CList

        ' ReadLine strips each line terminator, and a final line break adds no empty entry, so
        ' "a\nb\n" gives two lines; an empty string gives an empty list.
        Dim srTest As New StringReader(v_sCode)
        Dim lstCode As New CList()
        Dim sLine As String = srTest.ReadLine()

        While sLine IsNot Nothing
            lstCode.Add(sLine, Nothing)
            sLine = srTest.ReadLine()
        End While

        srTest.Close()
        Return lstCode
    End Function

    '-------------------------------------------------------------------------------
    ' v_sStrの指定文字以降をカットする

    Public Shared Function CutOutBef(ByVal v_sStr As String, _
                                     ByVal v_sChar As String) As String
        Dim sNewStr As String = v_sStr

        ' Because the test is > 0, a string that lacks v_sChar or starts with it comes back
        ' unchanged. Example: ("abc;d", ";") gives "abc", but (";d", ";") gives ";d".
        Dim iIndex As Integer = sNewStr.IndexOf(v_sChar)
        If (iIndex > 0) Then
            sNewStr = sNewStr.Substring(0, iIndex)
        End If
        Return sNewStr
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの指定範囲の文字列を取得します

    Public Shared Function SubStr(ByVal v_sCode As String, _
                                  ByVal v_iIdxFrom As Integer, _
                                  ByVal v_iIdxTo As Integer) As String

        ' Both indices are inclusive, so SubStr("abcdef", 1, 3) is "bcd". When v_iIdxTo is below
        ' v_iIdxFrom, for example after a -1 search result, the result is an empty string.
        If v_iIdxTo > v_iIdxFrom Then
            Return v_sCode.Substring(v_iIdxFrom, v_iIdxTo - v_iIdxFrom + 1)
        ElseIf v_iIdxTo = v_iIdxFrom Then
            Return v_sCode.Substring(v_iIdxFrom, 1)
        Else
            Return ""
        End If
    End Function

    '-------------------------------------------------------------------------------
    ' v_cBracketFrに対応するv_cBracketToの位置を取得します

    Public Shared Function SearchPairBracket(ByVal v_sCode As String, _
                                             ByVal v_cBracketFr As Char, _
                                             ByVal v_cBracketTo As Char, _
                                             ByVal v_iIdxFr As Integer) As Integer
        Dim iIdxBrTo As Integer = -1
        Dim iBrIdx As Integer = 0
        Dim cCheck As Char

        Dim iLength As Integer = v_sCode.Length
        Dim iLoopCnt As Integer
        ' The scan includes v_iIdxFr, so callers pass the index after the opening bracket. Each
        ' opening bracket met raises the depth, and a closing bracket at depth 0 ends the search.
        ' Example: "(a(b)c)" from 1 skips the pair at 2..4 and returns 6; the result is -1 when
        ' the brackets are unbalanced.
        For iLoopCnt = v_iIdxFr To iLength - 1
            cCheck = v_sCode.Chars(iLoopCnt)
            If cCheck = v_cBracketTo Then
                If iBrIdx > 0 Then
                    iBrIdx -= 1
                Else
                    iIdxBrTo = iLoopCnt
                    Exit For
                End If
            ElseIf cCheck = v_cBracketFr Then
                iBrIdx += 1
            End If
        Next

        Return iIdxBrTo
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCode中の文字列をIndexを元に置き換えます
    ' <ARGS>
    '   v_sCode     : 置き換えを行う対象文字列
    '   v_iIndexS   : 置き換える文字列の開始位置
    '   v_iIndexE   : 置き換える文字列の終端位置
    '   v_sNew      : 置き換え後文字列
    '  Return       : 置き換え後の文字列

    Public Shared Function ReplaceByIdx(ByVal v_sCode As String, _
                                        ByVal v_iIndexS As Integer, _
                                        ByVal v_iIndexE As Integer, _
                                        ByVal v_sNew As String) As String
        ' v_iIndexE is inclusive, so characters v_iIndexS..v_iIndexE are replaced: ("abcdef", 2,
        ' 3, "XY") gives "abXYef". An end past the last character replaces everything from
        ' v_iIndexS onward.
        If v_iIndexE > v_sCode.Length - 1 Then
            Return v_sCode.Substring(0, v_iIndexS) & v_sNew
        End If

        Return v_sCode.Substring(0, v_iIndexS) & _
               v_sNew & _
               v_sCode.Substring(v_iIndexE + 1)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCode中の単語をすべて置き換えます
    ' <ARGS>
    '   v_sCode     : 置き換えを行う対象文字列
    '   v_sBefNm    : 置き換え元名称
    '   v_sAftNm    : 置き換え後名称
    '  Return       : 置き換え後の文字列

    Public Shared Function ReplaceWord(ByVal v_sCode As String, _
                                       ByVal v_sBefNm As String, _
                                       ByVal v_sAftNm As String) As String
        ' A plain substring test rejects texts that cannot contain the word before any regex is
        ' built.
        If v_sCode.IndexOf(v_sBefNm) < 0 Then
            Return v_sCode
        End If

        ' 全てのv_sBefNmに対して v_sAftNmに置き換えを行います
        Dim sRepStr As String = v_sCode
        Dim iIndexFr As Integer = 0
        Dim iIndexTo As Integer = 0
        Dim iNextPos As Integer = 0

        While (iNextPos < sRepStr.Length)
            iIndexFr = SearchWordOnCCode(sRepStr, v_sBefNm, iNextPos, False)
            If (iIndexFr = -1) Then
                Exit While
            End If

            ' Turns the match start into the inclusive end index that ReplaceByIdx expects.
            iNextPos = iIndexFr + v_sBefNm.Length - 1
            sRepStr = ReplaceByIdx(sRepStr, iIndexFr, iNextPos, v_sAftNm)
            ' Resumes one character past the inserted text, so the replacement is never searched
            ' again even when it contains v_sBefNm. Example: replacing "a" with "aa" in "a=a;"
            ' finds 0, resumes at 3, finds 3 and yields "aa=aa;".
            iNextPos = iIndexFr + v_sAftNm.Length + 1
        End While

        Return sRepStr
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCode中の単語をすべて置き換えます
    ' 置き換え時には改行を考慮します。
    ' <ARGS>
    '   v_sCode     : 置き換えを行う対象文字列
    '   v_sBefNm    : 置き換え元名称
    '   v_sAftNm    : 置き換え後名称
    '  Return       : 置き換え後の文字列

    Public Shared Function ReplaceWordWithIndent(ByVal v_sCode As String, _
                                                 ByVal v_sBefNm As String, _
                                                 ByVal v_sAftNm As String) As String
        If v_sCode.IndexOf(v_sBefNm) < 0 Then
            Return v_sCode
        End If

        ' 全てのv_sBefNmに対して v_sAftNmに置き換えを行います
        Dim sRepStr As String = v_sCode
        Dim iIndexFr As Integer = 0
        Dim iIndexTo As Integer = 0
        Dim iNextPos As Integer = 0

        While (iNextPos < sRepStr.Length)
            iIndexFr = SearchWordOnCCode(sRepStr, v_sBefNm, iNextPos, False)
            If (iIndexFr = -1) Then
                Exit While
            End If

            Dim bNextLineFlg As Boolean = False
            Dim sAftNm As String = v_sAftNm

            ' 置き換え文字列に改行文字が入っている場合
            If (sAftNm.IndexOf(vbLf) >= 0) Then
                ' Finds where the line holding the match begins: the character after the nearest
                ' preceding line feed, or 0 on the first line.
                Dim iLineSpBeg As Integer = SearchCharRev(sRepStr, iIndexFr, vbLf)
                If iLineSpBeg < 0 Then
                    iLineSpBeg = 0
                Else
                    iLineSpBeg += 1
                End If

                ' 行頭から置き換え単語開始位置の文字列を取得
                Dim sLineFr As String = sRepStr.Substring(iLineSpBeg, iIndexFr - iLineSpBeg)

                ' 置き換え前までの文字列が全てブランク文字だった場合
                If (SearchNotChar(sLineFr, 0, " ") < 0) Then
                    ' Lines after the first get as many spaces as the prefix; the first line gets
                    ' none because it already follows that prefix. Only spaces pass the test
                    ' above, and an empty prefix passes too. Example: "    foo;" with foo replaced
                    ' by "a;\nb" becomes "    a;\n    b;".
                    sAftNm = AddBlankIndent(sAftNm, sLineFr.Length, True)
                End If
            End If

            iNextPos = iIndexFr + v_sBefNm.Length - 1
            sRepStr = ReplaceByIdx(sRepStr, iIndexFr, iNextPos, sAftNm)
            ' The search resumes just after the inserted text.
            iNextPos = iIndexFr + sAftNm.Length
        End While

        Return sRepStr
    End Function

    '-------------------------------------------------------------------------------
    ' 指定関数のFuncInfoを生成します

    Public Shared Function MakeFuncInfo(ByVal v_sCode As String, _
                                        ByVal v_sFuncNm As String, _
                                        ByVal v_iStartIdx As Integer) As FuncInfo
        ' The FuncInfo is returned even when nothing is found, so callers check StartIdx or EndIdx
        ' for -1.
        Dim objFuncInfo As New FuncInfo()
        objFuncInfo.MakeFuncInfo(v_sCode, v_sFuncNm, v_iStartIdx)
        Return objFuncInfo
    End Function

    '-------------------------------------------------------------------------------
    ' v_iIndex位置から前方検索したv_iIndexに一番近い関数名称を取得します
    ' <ARGS>
    '   v_sCode      : 置き換えを行う対象コード
    '   v_iIndex     : 開始位置
    '  Return        : 関数名称

    Public Shared Function SearchFncnmRev(ByVal v_sCode As String, _
                                          ByVal v_iIndex As Integer) As String

        ' Returns the name of the call whose "(" most closely encloses v_iIndex, or "" when there
        ' is none. Example: in "foo(a, b)" with v_iIndex 7, the "(" at 3 is found and "foo" is
        ' returned.
        Dim iFncNmIdxFr As Integer = -1
        Dim iFncNmIdxTo As Integer = -1
        If Not pSearchFncnmIdxRev(v_sCode, v_iIndex, iFncNmIdxFr, iFncNmIdxTo) Then
            Return ""
        End If

        Return SubStr(v_sCode, iFncNmIdxFr, iFncNmIdxTo)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeから前方検索したv_iIndexに一番近い関数名称の開始位置を
    ' 取得します
    ' <ARGS>
    '   v_sCode      : 置き換えを行う対象コード
    '   v_iIndex     : 開始位置
    '  Return        : 関数名称置き換え前開始位置

    Public Shared Function SearchFncnmStartIdxRev(ByVal v_sCode As String, _
                                                  ByVal v_iIndex As Integer) As Integer

        Dim iFncNmIdxFr As Integer = -1
        Dim iFncNmIdxTo As Integer = -1
        If Not pSearchFncnmIdxRev(v_sCode, v_iIndex, iFncNmIdxFr, iFncNmIdxTo) Then
            Return -1
        End If

        ' Same search as SearchFncnmRev, except that only the start of the name is returned, or -1
        ' on failure.
        Return iFncNmIdxFr
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeから前方検索したv_iIndexに一番近い関数名称を取得します
    ' <ARGS>
    '   v_sCode      : 置き換えを行う対象コード
    '   v_iIndex     : 開始位置
    '  Return        : 置き換え前開始位置、置き換え前終了位置

    Private Shared Function pSearchFncnmIdxRev(ByVal v_sCode As String, _
                                               ByVal v_iIndex As Integer, _
                                               ByRef r_iFrom As Integer, _
                                               ByRef r_iTo As Integer) As Boolean

        ' 関数名検索(v_iIndexから検索して一番近い関数名のインデックスを取得する)
        Dim iFncEndStartPos As Integer = SearchFramStartRev(v_sCode, v_iIndex)
        ' A "(" at index 0 has no room for a name before it, so 0 fails just as -1 does.
        If (iFncEndStartPos <= 0) Then
            Return False
        End If

        ' Steps back over separators, including other parentheses and blanks, to the last
        ' character before the "(" that could end a name; dots count as word characters here.
        Dim iFncNmEndPos As Integer = SearchWordEndIdx(v_sCode, iFncEndStartPos - 1, True, True)
        Dim oReg As New Regex(REG_C_WORD)
        Dim iFncNmStartPos As Integer

        ' If that character is not a word character, the "(" is a grouping bracket, so the search
        ' moves out to the next enclosing "(" and tries again. Example: "f(a+(b))" with v_iIndex 5
        ' first lands on '+' at 3, then uses the "(" at 1 and ends on "f" at 0.
        While (True)
            If iFncNmEndPos < 0 Then
                Return (False)
            End If

            Dim sChkChar As String = v_sCode.Substring(iFncNmEndPos, 1)
            Dim oSucess As Match = oReg.Match(sChkChar, 0)
            If oSucess.Success Then
                Exit While
            End If

            iFncEndStartPos = SearchFramStartRev(v_sCode, iFncNmEndPos - 1)
            If (iFncEndStartPos <= 0) Then
                Return (False)
            End If
            iFncNmEndPos = SearchWordEndIdx(v_sCode, iFncEndStartPos - 1, True, True)
        End While

        ' The name starts just after the nearest separator before its last character, or at 0.
        iFncNmStartPos = SearchWordStartIdx(v_sCode, iFncNmEndPos, True, True)
        If iFncNmStartPos < 0 Then
            Return (False)
        End If

        r_iFrom = iFncNmStartPos
        r_iTo = iFncNmEndPos

        Return (True)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で指定単語のインデックスを取得します
    ' <ARGS>
    '   v_sCode     : 対象文字列
    '   v_sWord     : 検索文字列
    '   v_iIndex    : 検索開始インデックス
    '   v_bRev      : 逆検索
    '  Return       : 検索して取得されたインデックス(検索できない場合は-1)

    Public Shared Function SearchWordOnCCode(ByVal v_sCode As String, _
                                             ByVal v_sWord As String, _
                                             ByVal v_iIndex As Integer, _
                                             ByVal v_bRev As Boolean) As Integer
        ' A quick plain substring test runs before any regex work.
        If v_sCode.IndexOf(v_sWord) < 0 Then
            Return -1
        End If

        ' .を含む時
        If (v_sWord.IndexOf(".") >= 0) Then
            ' Dotted names are matched in pieces. The first segment must be a whole word, and each
            ' later segment must follow a literal '.' directly. The end of the last segment is not
            ' checked against word characters.
            Dim sWordArr As String() = v_sWord.Split("."c)
            Dim iRetVal As Integer = 0
            Dim iStartPos As Integer = v_iIndex

            ' On a mismatch the search restarts where the comparison failed. Example: "q.x" in
            ' "p.x = q.x" first finds "q" at 6, then sees ".x" and returns 6.
            While iStartPos < v_sCode.Length
                iRetVal = SearchWordOnCCodeSub(v_sCode, sWordArr(0), iStartPos, v_bRev)
                If (iRetVal = -1) Then
                    Exit While
                End If

                Dim iKsPos As Integer = iRetVal + sWordArr(0).Length
                Dim bSucsess As Boolean = True
                Dim iLoopCnt As Integer

                For iLoopCnt = 1 To sWordArr.Length - 1
                    If v_sCode(iKsPos) <> "." Then
                        iStartPos = iKsPos
                        bSucsess = False
                        Exit For
                    End If

                    iKsPos += 1

                    ' An empty segment, such as the one after a trailing dot, needs only the '.'
                    ' itself.
                    If sWordArr(iLoopCnt).Length > 0 Then
                        If Not v_sCode.Substring(iKsPos).StartsWith(sWordArr(iLoopCnt)) Then
                            iStartPos = iKsPos
                            bSucsess = False
                            Exit For
                        End If
                    End If

                    iKsPos += sWordArr(iLoopCnt).Length
                Next

                If bSucsess Then
                    Return iRetVal
                End If
            End While

            Return iRetVal
        End If

        ' Names without dots go straight to the single-word search.
        Return SearchWordOnCCodeSub(v_sCode, v_sWord, v_iIndex, v_bRev)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で指定単語を検索します
    ' <ARGS>
    '   v_sCode     : 検索対象コード
    '   v_sWord     : 検索文字列
    '   v_iIndex    : 検索開始インデックス
    '   v_bRev      : 逆検索
    '  Return       : 検索して取得されたインデックス(検索できない場合は-1)

    Public Shared Function SearchWordOnCCodeSub(ByVal v_sCode As String, _
                                                ByVal v_sWord As String, _
                                                ByVal v_iIndex As Integer, _
                                                ByVal v_bRev As Boolean) As Integer
        ' The search regex is the word plus a required non-word character on each side. A side is
        ' left open when the word sits at that edge of the searched text, except that a forward
        ' search then accepts only the end of the text after the word. When the leading
        ' character is part of the match, the result is the match index + 1. Example: "ab" in
        ' "x=ab;" from 0 matches "=ab;" at 1 and returns 2.
        If v_sCode.Length = 0 Then
            Return -1
        End If

        ' 正規表現の構築
        ' 検索文字以外の文字列
        Dim sNotChar As String = REG_NOT_C_WORD
        If v_sWord.IndexOf(".") >= 0 Then
            ' Dots are escaped so that they match only a literal '.'. No other character of the
            ' word is escaped, so any other regex metacharacter in it would act as one.
            v_sWord = v_sWord.Replace(".", "\.")
        End If
        Dim iMinusLen As Integer = 0

        ' 検索文字列
        Dim sRegStr As String = v_sWord
        Dim bFirstNotChar As Boolean = False

        If Not v_bRev Then
            ' (検索開始位置を含めて)先頭にない場合は先頭も検索にする
            If Not v_sCode.Substring(v_iIndex).StartsWith(v_sWord) Then
                sRegStr = sNotChar & sRegStr
                bFirstNotChar = True
            End If
        Else
            If Not v_sCode.StartsWith(v_sWord) Then
                sRegStr = sNotChar & sRegStr
                bFirstNotChar = True
            End If
        End If

        If Not v_bRev Then
            ' 終端にない場合は正規表現の最後に追加する
            If Not v_sCode.EndsWith(v_sWord) Then
                sRegStr += sNotChar
            Else
                sRegStr += "(?:" & sNotChar & "|\z)"
            End If
        Else
            ' (検索開始位置を)後半にない場合は正規表現の最後に追加する
            If Not v_sCode.Substring(0, v_iIndex).EndsWith(v_sWord) Then
                sRegStr = sRegStr & sNotChar
            End If
        End If

        ' 検索を実行する
        Dim iRetIndex As Integer         ' 検索結果位置
        Dim oMatch As Match         ' 検索状態を取得します
        Dim oGroup As Group         ' 検索状態を取得します

        If v_bRev Then
            ' A right-to-left match started at v_iIndex + 1 only looks at text before that
            ' position, and the match closest to it is taken.
            Dim oReg As New Regex(sRegStr, RegexOptions.RightToLeft)
            oMatch = oReg.Match(v_sCode, v_iIndex + 1)
        Else
            Dim oReg As New Regex(sRegStr)
            oMatch = oReg.Match(v_sCode, v_iIndex)
        End If

        ' 見つかった場合
        If oMatch.Success Then
            If v_bRev Then
                ' The pattern has no capturing groups, so the last group is the whole match and
                ' its index equals the match index.
                oGroup = oMatch.Groups(oMatch.Groups.Count - 1)
                If bFirstNotChar Then
                    iRetIndex = oGroup.Index + 1
                Else
                    iRetIndex = oGroup.Index
                End If
            Else
                If bFirstNotChar Then
                    iRetIndex = oMatch.Index + 1
                Else
                    iRetIndex = oMatch.Index
                End If
            End If
        Else
            iRetIndex = -1
        End If

        Return iRetIndex
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeにインデントを付加します

    Public Shared Function AddBlankIndent(ByVal v_sCode As String, ByVal v_iBlankCnt As Integer) As String
        Return AddBlankIndent(v_sCode, v_iBlankCnt, False)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeにインデントを付加します
    ' <ARGS>
    '   v_sCode         : 対象文字列
    '   v_iBlankCnt     : ブランク数
    '   v_bNoTopIndent  : 先頭行インデントを付加しない
    '  Return           : インデント付加後の文字列

    Public Shared Function AddBlankIndent(ByVal v_sCode As String, ByVal v_iBlankCnt As Integer, ByVal v_bNoTopIndent As Boolean) As String

        ' Builds a run of v_iBlankCnt spaces; a zero or negative count gives an empty indent,
        ' which leaves v_sCode unchanged.
        Dim sIndent As String = ""
        Dim iCnt As Integer

        For iCnt = 0 To v_iBlankCnt - 1
            sIndent &= " "
        Next

        Return AddIndent(v_sCode, sIndent, v_bNoTopIndent)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeにインデントを付加します

    Public Shared Function AddIndent(ByVal v_sCode As String, ByVal v_sIndent As String) As String
        Return AddIndent(v_sCode, v_sIndent, False)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeにインデントを付加します
    ' <ARGS>
    '   v_sCode         : 対象文字列
    '   v_sIndent       : インデント文字列
    '   v_bNoTopIndent  : 先頭行インデントを付加しない
    '  Return           : インデント付加後の文字列

    Public Shared Function AddIndent(ByVal v_sCode As String, ByVal v_sIndent As String, ByVal v_bNoTopIndent As Boolean) As String

        ' In Multiline mode "^" matches at the start of the text and after every line feed, so
        ' Replace inserts the indent there without removing anything.
        Dim oReg As Regex = New Regex("^", RegexOptions.Multiline)
        Dim sSrcStr As String = ""
        Dim sLastStr As String = ""

        ' A final LF or CRLF is set aside and appended again after indenting, so no indent follows
        ' the last line break. Example: "a\r\nb\r\n" with "  " gives "  a\r\n  b\r\n".
        If v_sCode.Length > 1 Then
            If v_sCode.Chars(v_sCode.Length - 1) = vbLf Then
                If v_sCode.Chars(v_sCode.Length - 2) = vbCr Then
                    sSrcStr = v_sCode.Substring(0, v_sCode.Length - 2)
                    sLastStr = v_sCode.Substring(v_sCode.Length - 2)
                Else
                    sSrcStr = v_sCode.Substring(0, v_sCode.Length - 1)
                    sLastStr = v_sCode.Substring(v_sCode.Length - 1)
                End If
            Else
                sSrcStr = v_sCode
            End If
        Else
            sSrcStr = v_sCode
        End If

        Dim sRetStr As String = oReg.Replace(sSrcStr, v_sIndent)

        ' 先頭にインデントを挿入する場合はその分を削除
        If v_bNoTopIndent Then
            ' The indent inserted at position 0 makes up the first v_sIndent.Length characters, so
            ' cutting them leaves the first line as it was.
            sRetStr = sRetStr.Substring(v_sIndent.Length)
        End If

        sRetStr = sRetStr & sLastStr

        Return sRetStr
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeに付加されているインデントを除去します
    ' <ARGS>
    '   v_sCode         : 除去対称文字列
    '   v_iBlankCnt     : インデント空白数
    '  Return           : インデント除去後の文字列

    Public Shared Function RemoveIndent(ByVal v_sCode As String, ByVal v_iBlankCnt As Integer, ByVal v_sCrLf As String) As String

        ' Empty input returns early, which also keeps the final-character check below within
        ' range.
        If v_sCode.Length = 0 Then
            Return v_sCode
        End If

        Dim srReader As StringReader = CCommon.GetStringReader(v_sCode)
        Dim sbBuff As New CStrBuff()
        Dim sLine As String = srReader.ReadLine()
        Dim iCnt As Integer
        Dim bFirst As Boolean = True

        While Not IsNothing(sLine)
            ' v_sCrLf is placed between lines, whatever terminators the input used.
            If Not bFirst Then
                sbBuff.Append(v_sCrLf)
            Else
                bFirst = False
            End If

            ' Each line loses one leading tab, or else up to v_iBlankCnt leading spaces, never
            ' both. Example with 4: "      x" becomes "  x", and "\t    y" becomes "    y".
            If sLine.StartsWith(vbTab) Then
                sLine = sLine.Substring(1)
            ElseIf sLine.StartsWith(" ") Then
                For iCnt = 0 To v_iBlankCnt - 1
                    If sLine.StartsWith(" ") Then
                        sLine = sLine.Substring(1)
                    End If
                Next
            End If

            sbBuff.Append(sLine)
            sLine = srReader.ReadLine()
        End While
        Dim sRetStr As String = sbBuff.ToString()

        ' A final line feed in the input is kept as one trailing v_sCrLf, since ReadLine drops it.
        If v_sCode.Chars(v_sCode.Length - 1) = vbLf Then
            sRetStr &= v_sCrLf
        End If

        Return sRetStr
    End Function

    '-------------------------------------------------------------------------------
    ' コード文字列から関数を削除します

    Public Shared Function EraseFuncFrame(ByVal v_sCode As String, _
                                           ByVal v_sFncNm As String, _
                                           ByVal v_bWithoutArg As Boolean) As String

        Dim sRetCode As String = v_sCode
        Dim iStartIdx As Integer = 0
        Dim iIdxArgFr As Integer = -1
        Dim iIdxTo As Integer = -1

        While (True)
            ' コード中の関数を取得します
            If Not GetFuncFramePos(sRetCode, v_sFncNm, iStartIdx, iStartIdx, iIdxArgFr, iIdxTo) Then
                Exit While
            End If

            ' 関数を削除します
            If v_bWithoutArg Then
                ' Keeps the text strictly between the parentheses. Example: "x = f(a + 1);" with
                ' "f" gives "x = a + 1;", and with v_bWithoutArg False it gives "x = ;".
                Dim sArg As String = sRetCode.Substring(iIdxArgFr + 1, iIdxTo - iIdxArgFr - 1)
                sRetCode = ReplaceByIdx(sRetCode, iStartIdx, iIdxTo, sArg)
            Else
                sRetCode = ReplaceByIdx(sRetCode, iStartIdx, iIdxTo, "")
            End If

            ' Resumes one character after where the removed call began.
            iStartIdx += 1
        End While

        Return sRetCode
    End Function

    '-------------------------------------------------------------------------------
    ' コード文字列から関数を抽出します

    Public Shared Function GetFuncFramePos(ByVal v_sCode As String, _
                                           ByVal v_sFncNm As String, _
                                           ByVal v_iStartIdx As Integer, _
                                           ByRef r_iIdxFr As Integer, _
                                           ByRef r_iIdxArgFr As Integer, _
                                           ByRef r_iIdxTo As Integer) As Boolean

        Dim srWork As String = v_sCode

        ' 関数名称が含まれない場合はEXIT
        If srWork.IndexOf(v_sFncNm, v_iStartIdx) < 0 Then
            Return (False)
        End If

        ' 関数検索へ
        ' 関数名称位置を取得
        r_iIdxFr = SearchWordOnCCode(srWork, v_sFncNm, v_iStartIdx, False)
        If r_iIdxFr < 0 Then
            Return (False)
        End If

        ' 関数の()を取得
        r_iIdxArgFr = srWork.IndexOf("(", r_iIdxFr + 1)

        ' 関数の()がない場合はEXIT
        If (r_iIdxArgFr < 0) Then
            Return (False)
        End If

        ' Only blanks may stand between the name and its "("; otherwise the next occurrence is tried.
        If SearchNotChar(srWork, r_iIdxFr + v_sFncNm.Length, " \t\r\n") <> r_iIdxArgFr Then
            Return GetFuncFramePos(srWork, v_sFncNm, r_iIdxFr + 1, r_iIdxFr, r_iIdxArgFr, r_iIdxTo)
        End If

        ' 関数の()の対応する)を取得
        r_iIdxTo = SearchFramEnd(srWork, r_iIdxArgFr + 1)
        ' ()がなかった場合はEXIT
        If r_iIdxTo < 0 Then
            Return (False)
        End If

        Return (True)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeから非単語文字を削除します

    Public Shared Function EraseNotCCodeNm(ByVal v_sCode As String) As String

        ' Keeps only characters in [0-9a-zA-Z_], so "a.b(c)" becomes "abc".
        Dim oReg As New Regex(REG_NOT_C_WORD)
        Return oReg.Replace(v_sCode, "")
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で")"に対応する"("を検索します
    ' (")"は検索開始位置の前の文字とします)
    ' <ARGS>
    '   v_sCode     : 検索対象文字列
    '   v_iIdx      : 検索開始位置(")"を含まない)
    '  Return       : "("の位置を返します
    '                 (対応する丸括弧がない場合は-1を返す)

    Public Shared Function SearchFramStartRev(ByVal v_sCode As String, ByVal v_iIdx As Integer) As Integer

        Dim iCnt As Integer
        Dim iBrIdx As Integer = 0
        Dim cCheck As Char

        ' The scan includes v_iIdx itself, and each ")" met going left must be closed by a "("
        ' before one is returned. Example: in "f(a(b)c" from 6, the pair at 3..5 is skipped and 1
        ' is returned. An index past the end makes Chars throw.
        For iCnt = v_iIdx To 0 Step -1
            cCheck = v_sCode.Chars(iCnt)

            If cCheck = ")" Then
                iBrIdx += 1
            ElseIf cCheck = "(" Then
                If iBrIdx > 0 Then
                    iBrIdx -= 1
                Else
                    Return iCnt
                End If
            End If
        Next

        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で"("に対応する")"を検索します
    ' ("("は検索開始位置の前の文字とします)
    ' <ARGS>
    '   v_sCode     : 検索対象文字列
    '   v_iIdx      : 検索開始位置("("を含まない)
    '  Return       : ")"の位置を返します
    '                 (対応する丸括弧がない場合は-1を返す)

    Public Shared Function SearchFramEnd(ByVal v_sCode As String, ByVal v_iIdx As Integer) As Integer

        Dim iCnt As Integer = 0
        Dim iBrIdx As Integer = 0
        Dim cCheck As Char

        ' Mirrors SearchFramStartRev but scans to the right. Example: in "g(x(y))z" from 2, the
        ' ")" at 5 closes the inner "(" and 6 is returned.
        For iCnt = v_iIdx To v_sCode.Length - 1
            cCheck = v_sCode.Chars(iCnt)

            If cCheck = "(" Then
                iBrIdx += 1
            ElseIf cCheck = ")" Then
                If iBrIdx > 0 Then
                    iBrIdx -= 1
                Else
                    Return iCnt
                End If
            End If
        Next

        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で単語を検索します

    Public Shared Function SearchAnyWord(ByVal v_sCode As String, ByVal v_iIndex As Integer, ByVal v_bSearchFrom As ESearchFrom, ByVal v_bDotIsWord As Boolean) As String

        Dim iStartPos As Integer = 0
        ' Runs the same search as the overload below, but the start position it reports is
        ' discarded.
        Return SearchAnyWord(v_sCode, v_iIndex, v_bSearchFrom, v_bDotIsWord, iStartPos)

    End Function

    Public Shared Function SearchAnyWord(ByVal v_sCode As String, ByVal v_iIndex As Integer, ByVal v_bSearchFrom As ESearchFrom, ByVal v_bDotIsWord As Boolean, ByRef r_iStartPos As Integer) As String

        Dim iStartPos As Integer = -1
        Dim iEndPos As Integer = -1

        r_iStartPos = -1

        ' 検索対象の単語を検索します
        Select Case v_bSearchFrom
            ' 指定インデックスから前の単語を取得した場合
        Case ESearchFrom.SEARCH_BEF_WORD
            ' Moves forward from v_iIndex to the first non-separator and takes the word that
            ' begins there.
            iStartPos = SearchWordStartIdx(v_sCode, v_iIndex, False, v_bDotIsWord)
            iEndPos = SearchWordEndIdx(v_sCode, iStartPos, False, v_bDotIsWord)
            Exit Select

            ' 指定インデックスから後の単語を取得した場合
        Case ESearchFrom.SEARCH_AFT_WORD
            ' Moves back from v_iIndex to the last non-separator and takes the word that ends
            ' there.
            iEndPos = SearchWordEndIdx(v_sCode, v_iIndex, True, v_bDotIsWord)
            iStartPos = SearchWordStartIdx(v_sCode, iEndPos, True, v_bDotIsWord)
            Exit Select

            ' 指定インデックスの単語を取得した場合
        Case ESearchFrom.SEARCH_ON_WORD
            ' Takes the word that contains v_iIndex; in "int x = y;" index 4 gives "x". When
            ' v_iIndex sits on a separator, the start lands after the end and "" is returned.
            iStartPos = SearchWordStartIdx(v_sCode, v_iIndex, True, v_bDotIsWord)
            iEndPos = SearchWordEndIdx(v_sCode, v_iIndex, False, v_bDotIsWord)
            Exit Select
        End Select

        ' r_iStartPos receives the computed start even when the returned string is empty.
        r_iStartPos = iStartPos
        Return SubStr(v_sCode, iStartPos, iEndPos)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で単語位置を検索します

    Public Shared Function SearchWordStartIdx(ByVal v_sCode As String, _
                                              ByVal v_iIndex As Integer, _
                                              ByVal v_bRev As Boolean, _
                                              ByVal v_bDotIsWord As Boolean) As Integer

        ' Separators are SEARCH_NOT_C_WORD plus '.', unless dots belong to words.
        Dim sScChars As String = SEARCH_NOT_C_WORD
        If Not v_bDotIsWord Then
            sScChars &= "."
        End If

        ' 前方検索
        If v_bRev Then
            ' Reverse mode returns the index after the nearest separator at or before v_iIndex.
            ' That is 0 when no separator precedes it, so this branch never returns -1.
            Return SearchCharRev(v_sCode, v_iIndex, sScChars) + 1
        End If

        ' Forward mode returns the first non-separator at or after v_iIndex, or -1.
        Return SearchNotChar(v_sCode, v_iIndex, sScChars)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で単語位置を検索します

    Public Shared Function SearchWordEndIdx(ByVal v_sStr As String, _
                                            ByVal v_iIndex As Integer, _
                                            ByVal v_bRev As Boolean, _
                                            ByVal v_bDotIsWord As Boolean) As Integer

        Dim sSrchChars As String = SEARCH_NOT_C_WORD
        If Not v_bDotIsWord Then
            sSrchChars &= "."
        End If

        ' 前方検索
        If v_bRev Then
            ' Reverse mode returns the last non-separator at or before v_iIndex, or -1.
            Return SearchNotCharRev(v_sStr, v_iIndex, sSrchChars)
        End If

        ' Forward mode returns the character before the next separator; when no separator is left,
        ' it returns the last character of the text.
        Dim iRet As Integer = SearchChar(v_sStr, v_iIndex, sSrchChars)
        If iRet < 0 Then
            iRet = v_sStr.Length
        End If

        Return iRet - 1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sCodeの中で次の単語を検索します

    Public Shared Function SearchNextWordIdx(ByVal v_sCode As String, _
                                             ByVal v_iIndex As Integer, _
                                             ByVal v_bDotIsWord As Boolean) As Integer

        ' Example: in "a = b" from 0 the word ends at 0, and the next non-separator after it is
        ' "b" at 4.
        Dim iWordEndPos As Integer = SearchWordEndIdx(v_sCode, v_iIndex, False, v_bDotIsWord)
        Return SearchWordStartIdx(v_sCode, iWordEndPos + 1, False, v_bDotIsWord)
    End Function

    '-------------------------------------------------------------------------------
    ' v_sStrの中から、v_sChkCharに指定された文字を検索します

    Public Shared Function SearchChar(ByVal v_sStr As String, _
                                      ByVal v_iIndex As Integer, _
                                      ByVal v_sChkChar As String) As Integer
        ' v_sChkChar is a set of characters placed inside a regex character class, so regex
        ' escapes in it are interpreted and the order of its characters does not matter.
        Dim oReg As New Regex("[" & v_sChkChar & "]")
        Dim oMatch As Match = oReg.Match(v_sStr, v_iIndex)

        If (oMatch.Success) Then
            Return oMatch.Index
        End If

        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sStrの中から、v_sChkCharに指定された文字を前方検索します

    Public Shared Function SearchCharRev(ByVal v_sStr As String, _
                                         ByVal v_iIndex As Integer, _
                                         ByVal v_sChkChar As String) As Integer
        ' Returns -1 when v_iIndex is past the last character.
        If v_sStr.Length < v_iIndex + 1 Then
            Return -1
        End If

        Dim oReg As New Regex("[" & v_sChkChar & "]", RegexOptions.RightToLeft)
        ' Starting a right-to-left match at v_iIndex + 1 includes the character at v_iIndex itself
        ' in the search.
        Dim oMatch As Match = oReg.Match(v_sStr, v_iIndex + 1)

        If (oMatch.Success) Then
            Return oMatch.Groups.Item(oMatch.Groups.Count - 1).Index
        End If

        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sStrの中から、v_sChkCharに指定された文字以外の文字を検索します

    Public Shared Function SearchNotChar(ByVal v_sStr As String, _
                                         ByVal v_iIndex As Integer, _
                                         ByVal v_sChkChar As String) As Integer
        ' Complement of SearchChar: finds the first character at or after v_iIndex that is not in
        ' the set.
        Dim oReg As New Regex("[^" & v_sChkChar & "]")
        Dim oMatch As Match = oReg.Match(v_sStr, v_iIndex)

        If (oMatch.Success) Then
            Return oMatch.Index
        End If

        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' v_sStrの中から、v_sChkCharに指定された文字以外の文字を前方検索します

    Public Shared Function SearchNotCharRev(ByVal v_sStr As String, _
                                            ByVal v_iIndex As Integer, _
                                            ByVal v_sChkChar As String) As Integer
        Dim oReg As New Regex("[^" & v_sChkChar & "]", RegexOptions.RightToLeft)
        ' Uses the same right-to-left start as SearchCharRev, so v_iIndex itself is tested first.
        Dim oMatch As Match = oReg.Match(v_sStr, v_iIndex + 1)

        If (oMatch.Success) Then
            Return oMatch.Index
        End If

        Return -1
    End Function

    ''' <summary>
    ''' Holds the result of one MakeFuncInfo call: the name searched for, where it was found, the
    ''' index of the closing ")" and the trimmed argument text.
    ''' </summary>
    Public Class FuncInfo
        ' メンバー変数宣言
        Private m_sFuncNm As String = ""
        Private m_iStartIdx As Integer = -1
        Private m_iEndIdx As Integer = -1
        Private m_sArgStr As String = ""

        ' Function Name
        Public ReadOnly Property FuncNm() As String
            Get
                Return m_sFuncNm
            End Get
        End Property

        ' Function Start Idx
        Public ReadOnly Property StartIdx() As Integer
            Get
                Return m_iStartIdx
            End Get
        End Property

        ' Function End Idx
        Public ReadOnly Property EndIdx() As Integer
            Get
                Return m_iEndIdx
            End Get
        End Property

        ' Function Argument
        Public ReadOnly Property ArgStr() As String
            Get
                Return m_sArgStr
            End Get
        End Property

        '-------------------------------------------------------------------------------
        ' 指定関数のFuncInfoを生成します

        Public Function MakeFuncInfo(ByVal v_sCode As String, _
                                     ByVal v_sFuncNm As String, _
                                     ByVal v_iStartIdx As Integer) As Integer
            ' All fields are reset first, so a failed search leaves EndIdx at -1 and ArgStr empty.
            ' StartIdx keeps the name position when only the closing ")" is missing.
            m_iStartIdx = -1
            m_iEndIdx = -1
            m_sFuncNm = v_sFuncNm
            m_sArgStr = ""

            ' 関数名称の検索
            m_iStartIdx = SearchWordOnCCode(v_sCode, v_sFuncNm, v_iStartIdx, False)
            If m_iStartIdx < 0 Then
                Return -1
            End If
            ' Only blanks may stand between the name and its "("; otherwise the next occurrence is tried.
            If SearchNotChar(v_sCode, m_iStartIdx + v_sFuncNm.Length, " \t\r\n") <> v_sCode.IndexOf("(", m_iStartIdx) Then
                Return MakeFuncInfo(v_sCode, v_sFuncNm, m_iStartIdx + 1)
            End If

            ' 関数の終端を検索
            m_iEndIdx = v_sCode.IndexOf("(", m_iStartIdx) + 1
            m_iEndIdx = SearchFramEnd(v_sCode, m_iEndIdx)
            If m_iEndIdx < 0 Then
                Return -1
            End If

            ' 関数引数の検索
            Dim iArgStartIdx As Integer = SearchChar(v_sCode, m_iStartIdx, "(") + 1
            m_sArgStr = SubStr(v_sCode, iArgStartIdx, m_iEndIdx - 1)
            m_sArgStr = m_sArgStr.Trim()

            Return m_iEndIdx
        End Function

    End Class

End Class
