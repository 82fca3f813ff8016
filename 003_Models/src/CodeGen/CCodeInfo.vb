Imports Util

Namespace CodeGen

''' <summary>
''' code info
''' For 1 file
''' </summary>
Public Class CCodeInfo

    '------------------------------------------------------------
    'public property
    '------------------------------------------------------------
    Private m_oPub As New ListBlock
    ''' <summary>
    ''' Pri holds the code for the file itself, while the Pub field above holds what other files may
    ''' reference.
    ''' </summary>
    Private m_oPri As New ListBlock
    ''' <summary>
    ''' When set, MakeCodeBlock puts a comment banner at the head of each non-empty section.
    ''' </summary>
    Private m_bWithTitle As Boolean = False
    ''' <summary>
    ''' Kinds must be set here because a bare ListBlock starts as NONE, and RegVar and RegFuncDclr
    ''' choose between extern, static or no prefix from the kind.
    ''' </summary>
    Public Sub New()

        m_oPub.Kind = EInfoKind.PUB_INFO
        m_oPri.Kind = EInfoKind.PRI_INFO

    End Sub

    Public Property WithTitle() As Boolean
        Get
            Return m_bWithTitle
        End Get
        Set(ByVal Value As Boolean)
            m_bWithTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared by all instances and read directly by ListBlock, TextBlock and the CCnst formatting,
    ''' so one assignment switches every later registration and every generated file between C
    ''' output and Java-like output.
    ''' </summary>
    Private Shared m_bIsJavaLike As Boolean = False
    Public Shared Property IsJavaLike() As Boolean
        Get
            Return m_bIsJavaLike
        End Get
        Set(ByVal Value As Boolean)
            m_bIsJavaLike = Value
        End Set
    End Property

    Private Shared m_bPragmaToTop As Boolean = False
    Public Shared Property PragmaToTop() As Boolean
        Get
            Return m_bPragmaToTop
        End Get
        Set(ByVal Value As Boolean)
            m_bPragmaToTop = Value
        End Set
    End Property

    '----------------------------------------------------
    'public method
    '----------------------------------------------------
    ''' <summary>
    '''  make text of code from CCodeInfo object
    ''' </summary>
    ''' <param name="v_sClassDefinitionCode">
    ''' variables and functions defined in class are appended specified code
    ''' </param>
    Public Function MakeCode(ByVal v_sClassDefinitionCode As String) As String

        Dim oTextBlock As TextBlock
        Dim sFileDependCode As String
        Dim sClassDependCode As String
        Dim sOutCode As String

        ' Builds the merged block, then splits it into the part written before a class body and
        ' the part written inside it; which sections go where depends on IsJavaLike.
        oTextBlock = MakeCodeBlock()

        sFileDependCode = oTextBlock.GetFileDependCode
        sClassDependCode = oTextBlock.GetClassDependCode

        ' append class definition code
        If (v_sClassDefinitionCode.Length > 0) Then

            ' modify indent
            sClassDependCode = CSrchRep.AddIndent(sClassDependCode, vbTab)

            ' append 
            sClassDependCode = v_sClassDefinitionCode & vbCrLf & _
                              "{" & vbCrLf & _
                               sClassDependCode & vbCrLf & _
                              "}"
        End If

        ' With an empty class definition the class part simply follows the file part. For example,
        ' given "class A", the class part comes after the file part as "class A", a line break,
        ' "{", the class part indented by one tab, and "}".
        sOutCode = sFileDependCode & vbCrLf & _
                   sClassDependCode

        Return sOutCode

    End Function

    Public ReadOnly Property Pub() As ListBlock
        Get
            Return m_oPub
        End Get
    End Property

    Public ReadOnly Property Pri() As ListBlock
        Get
            Return m_oPri
        End Get
    End Property

    ''' <summary>
    ''' Splits one function module between the scopes. Its GetDef text becomes a declaration in Pub,
    ''' which gets the extern prefix from the Pub kind, and its GetCode text becomes a body in Pri.
    ''' </summary>
    Public Sub RegFunc(ByVal v_oFuncBlock As CCom.MakeBlock.FuncModule)

        With v_oFuncBlock

            Pub.RegFuncDclr(.GetDef)
            Pri.RegFunc(.GetCode)

        End With

    End Sub

    ''' <summary>
    ''' initialize
    ''' </summary>
    Public Sub Init()

        ' Clears every section of both buckets but leaves their kinds, so the same instance can be
        ' reused for the next file.
        m_oPub.Init()
        m_oPri.Init()

    End Sub



    ''' <summary>
    ''' Copies the chosen bucket into a fresh ListBlock, so inserting titles changes only the copy
    ''' and never Pub or Pri, then converts it into a TextBlock. A kind of NONE matches no case in
    ''' AddInfo and yields an empty block.
    ''' </summary>
    Public Function MakeCodeBlock(ByVal v_eKind As EInfoKind) As TextBlock

        Dim sCodeBlock As New ListBlock
        With sCodeBlock
            .Init()
            .AddInfo(Me, v_eKind)

            If m_bWithTitle Then .SetTitle(pMakeCodeBlockTitle)

            Return .GetCodeBlock
        End With

    End Function

    ''' <summary>
    ''' Instance view of the shared IsJavaLike flag.
    ''' </summary>
    Public ReadOnly Property IsJavaLike2() As Boolean
        Get
            Return m_bIsJavaLike
        End Get
    End Property


    Public Function MakeCodeBlock() As TextBlock

        Dim sdkCodeBlck As TextBlock
        Dim srcCodeBlock As TextBlock
        sdkCodeBlck = MakeCodeBlock(EInfoKind.PUB_INFO)
        srcCodeBlock = MakeCodeBlock(EInfoKind.PRI_INFO)

        With srcCodeBlock
            .Pragma.Append(sdkCodeBlck.Pragma.ToString)
            .Cnst.Append(sdkCodeBlck.Cnst.ToString)
            .Macro.Append(sdkCodeBlck.Macro.ToString)
            .Var.Append(sdkCodeBlck.Var.ToString)

            ' delete funtion declaration
            .FuncDclr.Clear()
        End With

        sdkCodeBlck = Nothing

        Return srcCodeBlock

    End Function

    '----------------------------------------------------
    'private method
    '----------------------------------------------------
    ''' <summary>
    ''' make title of each code block
    ''' </summary>
    Private Function pMakeCodeBlockTitle() As TextBlock

        ' Builds one banner per section from the word resource; CodeText gets no banner text here.
        Dim oWordRes As CComWordRes = CComWordRes.Inst
        Dim oTitle As New TextBlock

        oTitle.Inc.Append(pMakeTitleSub(oWordRes.INCUDE()))
        oTitle.Pragma.Append(pMakeTitleSub(oWordRes.PRAGMA()))
        oTitle.Typ.Append(pMakeTitleSub(oWordRes.DT_TYPE()))
        oTitle.Cnst.Append(pMakeTitleSub(oWordRes.CNST()))
        oTitle.Map.Append(pMakeTitleSub(oWordRes.MAPPING()))
        oTitle.Macro.Append(pMakeTitleSub(oWordRes.MACRO_FUNC()))
        oTitle.Var.Append(pMakeTitleSub(oWordRes.DT_DCLR()))
        oTitle.FuncDclr.Append(pMakeTitleSub(oWordRes.FUNC_DCLR()))
        oTitle.Func.Append(pMakeTitleSub(oWordRes.FUNC()))

        Return oTitle

    End Function

    ''' <summary>
    ''' Returns a C block comment made of a dash rule, a line with the indented name, and a closing
    ''' dash rule, with a line break before and after it.
    ''' </summary>
    Private Function pMakeTitleSub(ByVal v_sTitle As String) As String

        Return vbCrLf & "/* ----------------------------------------------------------- *" & vbCrLf & _
               "                      " & v_sTitle & vbCrLf & _
               " * ----------------------------------------------------------- */" & vbCrLf

    End Function

    ''' <summary>
    ''' information for code generating
    ''' </summary>
    ''' <remarks>
    ''' Has scale to describe as below
    ''' 1. what scope Public or private
    ''' 2. kind of code block(include , typedef , struct , function define etc)
    ''' </remarks>
    Public Class ListBlock

        '------------------------------------------------------
        ' member variables
        '------------------------------------------------------
        Private m_lstInc As New Util.CList
        ''' <summary>
        ''' Each CList holds one entry per registered item for its section; output order is decided
        ''' by GetCode and GetCodeBlock, not by the order of these fields.
        ''' </summary>
        Private m_lstPragma As New Util.CList
        Private m_lstType As New Util.CList
        Private m_lstConst As New Util.CList
        Private m_lstMap As New Util.CList
        Private m_lstMacro As New Util.CList
        Private m_lstVar As New Util.CList
        Private m_lstFuncDclr As New Util.CList
        Private m_lstCodeText As New Util.CList
        Private m_lstFunc As New Util.CList
        ''' <summary>
        ''' Stays NONE until set; RegVar and RegFuncDclr read it to choose how a declaration is
        ''' written.
        ''' </summary>
        Private m_eKind As EInfoKind = EInfoKind.NONE

        '------------------------------------------------------
        ' public methods
        '------------------------------------------------------
        Public Sub Init()

            m_lstInc.Clear()
            m_lstPragma.Clear()
            m_lstType.Clear()
            m_lstConst.Clear()
            m_lstMap.Clear()
            m_lstMacro.Clear()
            m_lstVar.Clear()
            m_lstFuncDclr.Clear()
            m_lstCodeText.Clear()
            m_lstFunc.Clear()

        End Sub

        Public Property Kind() As EInfoKind
            Get
                Return m_eKind
            End Get
            Set(ByVal Value As EInfoKind)
                m_eKind = Value
            End Set
        End Property

        ''' <summary>
        ''' Appends each section of the given block after this block's entries, section by section;
        ''' the source block is only read. Private fields of another instance are reachable because
        ''' both are the same class.
        ''' </summary>
        Public Sub AddInfo(ByVal v_oInfo As ListBlock)

            With v_oInfo

                m_lstInc.AddList(.m_lstInc)
                m_lstPragma.AddList(.m_lstPragma)
                m_lstType.AddList(.m_lstType)
                m_lstConst.AddList(.m_lstConst)
                m_lstMap.AddList(.m_lstMap)
                m_lstMacro.AddList(.m_lstMacro)
                m_lstVar.AddList(.m_lstVar)
                m_lstFuncDclr.AddList(.m_lstFuncDclr)
                m_lstCodeText.AddList(.m_lstCodeText)
                m_lstFunc.AddList(.m_lstFunc)
            End With

        End Sub

        ''' <summary>
        ''' Puts each banner at the front of its own list. pSetTitleToList skips empty banners and
        ''' empty lists, so a section with no entries stays empty and gets no label.
        ''' </summary>
        Public Sub SetTitle(ByVal v_oTitle As TextBlock)

            With v_oTitle

                pSetTitleToList(m_lstPragma, .Pragma.ToString)
                pSetTitleToList(m_lstInc, .Inc.ToString)
                pSetTitleToList(m_lstType, .Typ.ToString)
                pSetTitleToList(m_lstConst, .Cnst.ToString)
                pSetTitleToList(m_lstMap, .Map.ToString)
                pSetTitleToList(m_lstMacro, .Macro.ToString)
                pSetTitleToList(m_lstVar, .Var.ToString)
                pSetTitleToList(m_lstFuncDclr, .FuncDclr.ToString)
                pSetTitleToList(m_lstCodeText, .CodeText.ToString)
                pSetTitleToList(m_lstFunc, .Func.ToString)
            End With

        End Sub

        ' Add information to block
        Public Sub AddInfo(ByVal v_oCompose As CCodeInfo, ByVal v_eKind As EInfoKind)

            ' NONE falls through both cases and adds nothing.
            Select Case v_eKind
                Case EInfoKind.PUB_INFO
                    AddInfo(v_oCompose.Pub)

                Case EInfoKind.PRI_INFO
                    AddInfo(v_oCompose.Pri)
            End Select

        End Sub

        ''' <summary>
        ''' make code text
        ''' </summary>
        Public Function GetCode() As String

            Dim sbOutput As New CStrBuff

            pMakeCode(m_lstPragma, sbOutput)
            pMakeCode(m_lstInc, sbOutput)
            pMakeCode(m_lstType, sbOutput)
            pMakeCode(m_lstConst, sbOutput)
            pMakeCode(m_lstMacro, sbOutput)
            pMakeCode(m_lstMap, sbOutput)
            pMakeCode(m_lstVar, sbOutput)
            pMakeCode(m_lstFuncDclr, sbOutput)
            pMakeCode(m_lstCodeText, sbOutput)
            pMakeCode(m_lstFunc, sbOutput)

            Return sbOutput.ToString()

        End Function


        ''' <summary>
        ''' Writes each list into its TextBlock section, one entry per line. Map entries are written
        ''' into the Macro buffer ahead of the macros, so the TextBlock's Map buffer stays empty and
        ''' maps come out wherever macros do.
        ''' </summary>
        Public Function GetCodeBlock() As TextBlock

            Dim oTextBlock As New TextBlock
            With oTextBlock
                pMakeCode(m_lstInc, .Inc)
                pMakeCode(m_lstPragma, .Pragma)
                pMakeCode(m_lstType, .Typ)
                pMakeCode(m_lstConst, .Cnst)
                pMakeCode(m_lstMap, .Macro)
                pMakeCode(m_lstMacro, .Macro)
                pMakeCode(m_lstVar, .Var)
                pMakeCode(m_lstFuncDclr, .FuncDclr)
                pMakeCode(m_lstCodeText, .CodeText)
                pMakeCode(m_lstFunc, .Func)
            End With

            Return oTextBlock

        End Function


        ''' <summary>
        ''' register inc directive
        ''' </summary>
        Public Sub RegInc(v_sFileNm As String)

            ' Takes a bare file name, wraps it as an import line or an include line according to
            ' IsJavaLike, and keys the entry by the wrapped line itself.
            Dim sInc As String = v_sFileNm

            If IsJavaLike Then
                sInc = CComFmt.Com2.ImportDef(sInc)
            Else
                sInc = CComFmt.Com2.IncludeDef(sInc)
            End If

            m_lstInc.AddWithKeychk(sInc, sInc)

        End Sub

        Public Sub RegPragma(v_sPragma As String)

            ' dust if same name pragma is were registered 
            m_lstPragma.AddWithKeychk(v_sPragma, v_sPragma)

        End Sub

        Public Sub RegTypedef(v_sCode As String)

            m_lstType.AddWithKeychk(v_sCode, v_sCode)

        End Sub

        ''' <summary>
        ''' Formats through CCnst.GetDef with the shared flag, giving a #define in C or a static
        ''' final field in Java-like mode. Constants use plain Add, so the same constant registered
        ''' twice appears twice.
        ''' </summary>
        Public Sub RegCnst(v_sNm As String, v_sVal As String, v_sMemo As String)

            RegCnst(New Elm.CCnst(v_sNm, v_sVal, v_sMemo))

        End Sub

        ''' <summary>
        ''' The comment is preceded by a line break, and pMakeCode adds another after it, so in the
        ''' output it sits after a blank line.
        ''' </summary>
        Public Sub RegCommentToCnst(v_sComment As String)

            m_lstConst.Add(pToCommentWithCr(v_sComment))

        End Sub

        Public Sub RegCnst(v_sCode As String)

            m_lstConst.Add(v_sCode)

        End Sub

        Public Sub RegCnst(v_oCnstElm As Elm.CCnst)

            m_lstConst.Add(v_oCnstElm.GetDef(IsJavaLike))

        End Sub


        Public Sub RegCommentToVar(v_sComment As String)

            m_lstVar.Add(pToCommentWithCr(v_sComment))

        End Sub
        Public Sub RegVar(v_sNm As String, v_sType As String, v_sMemo As String)
            RegVar(v_sNm, v_sType, "", v_sMemo)
        End Sub

        ''' <summary>
        ''' In a PUB block the variable becomes an external declaration built without the default
        ''' value. PRI and NONE blocks get a full definition that includes the default. The
        ''' three-argument overload passes an empty default.
        ''' </summary>
        Public Sub RegVar(v_sNm As String, v_sType As String, v_sDefVal As String, v_sMemo As String)

            Dim sCode As String = ""
            Select Case m_eKind

                Case EInfoKind.PUB_INFO
                    sCode = CComFmt.Com2.ExtVarDef(v_sNm, v_sType, v_sMemo, IsJavaLike)
                Case EInfoKind.PRI_INFO
                    sCode = CComFmt.Com2.GetVarDef(v_sNm, v_sType, v_sDefVal, v_sMemo)
                Case EInfoKind.NONE
                    sCode = CComFmt.Com2.GetVarDef(v_sNm, v_sType, v_sDefVal, v_sMemo)
            End Select

            m_lstVar.Add(sCode)
        End Sub


        Public Sub RegVar(v_sCode As String)

            m_lstVar.Add(v_sCode)

        End Sub
        ''' <summary>
        ''' Formatted the same way as constants, so each map entry is also a #define or a static
        ''' final line.
        ''' </summary>
        Public Sub RegMap(ByVal v_sNm As String, ByVal v_sVal As String, ByVal v_sMemo As String)
            RegMap(New Elm.CCnst(v_sNm, v_sVal, v_sMemo))

        End Sub

        Public Sub RegMap(v_oElm As Elm.CCnst)

            m_lstMap.Add(v_oElm.GetDef(IsJavaLike))

        End Sub

        Public Sub RegMap(v_sCode As String)
            m_lstMap.Add(v_sCode)

        End Sub

        Public Sub RegCommentToMap(v_sComment As String)
            m_lstMap.Add(pToCommentWithCr(v_sComment))

        End Sub

        ''' <summary>
        ''' Stored as given with plain Add, whereas #define lines found by RegCodeText go through
        ''' AddWithKeychk.
        ''' </summary>
        Public Sub RegMacro(ByVal v_sCode As String)

            m_lstMacro.Add(v_sCode)
        End Sub

        Public Sub RegCommentToFunc(ByVal v_sComment As String)

            m_lstFunc.Add(pToCommentWithCr(v_sComment))
        End Sub

        'v_sCode:input code text
        Public Sub RegFunc(ByVal v_sCode As String)

            Dim sCode As String

            sCode = v_sCode
            If (sCode.Trim.Length > 0) Then
                If sCode.Trim <> vbCrLf Then
                End If
            End If

            m_lstFunc.Add(v_sCode)
        End Sub

        Public Sub RegCommentToFuncDclr(ByVal v_sComment As String)
            m_lstFuncDclr.Add(pToCommentWithCr(v_sComment))

        End Sub

        ''' <summary>
        ''' Turns a signature into a prototype. The kind supplies the prefix (extern for PUB, static
        ''' for PRI, none for NONE) and a semicolon closes it. For example, "int f(void)" in a PUB
        ''' block becomes "extern int f(void);".
        ''' </summary>
        Public Sub RegFuncDclr(ByVal v_sCode As String)

            Dim sFuncDclr As String
            Dim sScope As String = ""

            ' cut off comment
            sFuncDclr = CCommon.CutOffCComment(v_sCode)

            Select Case m_eKind
                Case EInfoKind.PUB_INFO
                    sScope = "extern "

                Case EInfoKind.PRI_INFO
                    sScope = "static "

                Case EInfoKind.NONE
                    sScope = ""
            End Select

            m_lstFuncDclr.Add(sScope & sFuncDclr & ";")
        End Sub

        ''' <summary>
        ''' Stored in the declaration list exactly as given, with no prefix or semicolon.
        ''' </summary>
        Public Sub AddCommentToHeader(ByVal v_sComment As String)
            m_lstFuncDclr.Add(v_sComment)

        End Sub

        ''' <summary>
        ''' Blank or whitespace-only text is dropped. Text containing a '#' anywhere, even inside a
        ''' string or comment, is split line by line. Other text is kept whole as a single code text
        ''' entry.
        ''' </summary>
        Public Sub RegCodeText(ByVal v_sCode As String)

            If (v_sCode.Trim.Length = 0) Then
                Exit Sub

            ElseIf (v_sCode.IndexOf("#") > -1) Then
                pExtractDirective(v_sCode)

            Else
                m_lstCodeText.Add(v_sCode)
            End If

        End Sub

        '-------------------------------------------------------
        ' private
        '-------------------------------------------------------

        Protected Function pToCommentWithCr(ByVal v_sComment As String) As String

            ' Prefixing a line break sets the comment apart from the entry before it.
            pToCommentWithCr = vbCrLf & CComFmt.Com2.ToComment(v_sComment)

        End Function

        Protected Function pToComment(ByVal v_sComment As String) As String

            pToComment = CComFmt.Com2.ToCommentWithBlank(v_sComment)

        End Function

        ''' <summary>
        ''' Appends each entry followed by a line break, in list order, to the given buffer; GetCode
        ''' passes one shared buffer and GetCodeBlock passes one section buffer at a time.
        ''' </summary>
        Private Sub pMakeCode(ByVal v_lstInfo As CList, _
                              ByVal v_oBuff As CStrBuff)

            Dim i As Integer
            With v_lstInfo
                For i = 0 To .Count - 1
                    v_oBuff.AppendLine(.Item(i))
                Next
            End With

        End Sub

        ''' <summary>
        ''' Routes text to sections one logical line at a time. Lines are matched on their raw
        ''' start, so an indented directive is treated as ordinary code text.
        ''' </summary>
        Private Sub pExtractDirective(ByVal v_sCode As String)

            Dim oReader As New System.IO.StringReader(v_sCode)
            Dim sLine As String

            sLine = oReader.ReadLine

            While (Not IsNothing(sLine))
                ' A line ending in a backslash is first joined with its continuation lines, so a
                ' multi-line #define is kept as one entry.
                If sLine.TrimEnd.EndsWith("\") Then
                    sLine = pGetCodeInOneSentence(sLine, oReader)
                End If

                ' A #if line absorbs everything up to its matching #endif. The whole conditional
                ' block then starts with "#if", matches none of the directive tests below, and is
                ' stored as one code text entry.
                If sLine.StartsWith("#if") Then
                    sLine = pGetCodeToEndif(sLine, oReader)
                End If

                ' #include and #define lines are keyed by their full text, so directives already
                ' routed to the include or macro sections are not duplicated in code text.
                If sLine.StartsWith("#include") Then
                    m_lstInc.AddWithKeychk(sLine, sLine)

                ElseIf sLine.StartsWith("#define") Then
                    m_lstMacro.AddWithKeychk(sLine, sLine)

                ElseIf sLine.StartsWith("#pragma") Then
                    If PragmaToTop Then
                        ' add Pragma directive to top
                        m_lstPragma.AddWithKeychk(sLine, sLine)
                    Else
                        m_lstCodeText.Add(sLine)
                    End If

                    '-----------------------------------------------------
                ElseIf IsJavaLike Then

                    ' In Java-like mode, lines starting with "import" go to the include section
                    ' and every other line goes to code text.
                    If sLine.StartsWith("import") Then
                        If Not m_lstInc.Contains(sLine) Then
                            m_lstInc.AddWithKeychk(sLine, sLine)
                        End If

                    Else
                        m_lstCodeText.Add(sLine)
                    End If
                    '-----------------------------------------------------

                Else
                    ' add to codetext ( contains #pragma set_code_seg etc)
                    m_lstCodeText.Add(sLine)
                End If

                sLine = oReader.ReadLine()
            End While

        End Sub

        ''' <summary>
        ''' Counts nested #if lines so that only the #endif matching the opening line ends the
        ''' block. For example, #if A, #if B, #endif, #endif raises the count to 1 at #if B, lowers
        ''' it to 0 at the first #endif, and stops at the second. #ifdef and #ifndef also start with
        ''' "#if" and nest the same way. If the text runs out first, everything read so far is
        ''' returned.
        ''' </summary>
        Private Function pGetCodeToEndif(ByVal v_sStartCode As String, ByVal v_oReader As IO.StringReader) As String

            Dim sOutCode As String = v_sStartCode
            Dim sLine As String

            sLine = v_oReader.ReadLine

            Dim nIfCount As Integer = 0
            ' sline is nothing -> syntax error
            While Not IsNothing(sLine)

                If sLine.StartsWith("#if") Then
                    nIfCount += 1
                End If

                sOutCode &= vbCrLf & sLine

                If sLine.StartsWith("#endif") Then
                    If nIfCount > 0 Then
                        nIfCount -= 1 ' in if block has next #if block
                    Else
                        ' found top #if  block end
                        Exit While
                    End If
                End If

                ' continue , next line
                sLine = v_oReader.ReadLine
            End While

            Return sOutCode

        End Function

        ''' <summary>
        ''' Appends lines until one no longer ends with a backslash, and that last line is included.
        ''' For example, "#define M(a) \" followed by "(a+1)" becomes both lines joined by a line
        ''' break. If the text ends first, what was read is returned.
        ''' </summary>
        Private Function pGetCodeInOneSentence(ByVal v_sStartCode As String, _
                                               ByVal v_oReader As IO.StringReader) As String

            Dim sOutCode As String = v_sStartCode

            Dim sLine As String = v_oReader.ReadLine

            ' sline is nothing -> syntax error
            While Not IsNothing(sLine)

                sOutCode &= vbCrLf & sLine

                ' if code comntinue at next line, read next line
                ' else end loop
                If Not sLine.TrimEnd.EndsWith("\") Then
                    Exit While
                End If

                sLine = v_oReader.ReadLine
            End While
            Return sOutCode

        End Function

        Private Sub pSetTitleToList(ByVal v_lstList As CList, _
                                    ByVal v_sTitle As String)
            If (v_sTitle.Length = 0) Then Exit Sub

            If (v_lstList.Count = 0) Then Exit Sub


            v_lstList.InsertFirst(v_sTitle)
        End Sub

    End Class

    ''' <summary>
    ''' NONE is the default kind of a bare ListBlock: AddInfo ignores it, RegVar treats it like PRI,
    ''' and RegFuncDclr gives it no prefix.
    ''' </summary>
    Public Enum EInfoKind
        ''' <summary>
        ''' public code ( used for header file)
        ''' </summary>
        PUB_INFO

        ''' <summary>
        ''' private code ( used for c file)
        ''' </summary>
        PRI_INFO

        NONE
    End Enum


    ''' <summary>
    ''' Holds the finished text of each section in its own string buffer; ListBlock.GetCodeBlock
    ''' fills it and the Get methods below read it back.
    ''' </summary>
    Public Class TextBlock
        ' insted of CList, use CStrBuff to reduce memory usage

        Private m_sbInc As New Util.CStrBuff
        Private m_sbPragma As New Util.CStrBuff
        Private m_sbType As New Util.CStrBuff
        Private m_sbConst As New Util.CStrBuff
        Private m_sbMap As New Util.CStrBuff
        Private m_sbMacro As New Util.CStrBuff
        Private m_sbVar As New Util.CStrBuff
        Private m_sbFuncDclr As New Util.CStrBuff
        Private m_sbCodeText As New Util.CStrBuff
        Private m_sbFunc As New Util.CStrBuff
        Public ReadOnly Property Typ() As CStrBuff
            Get
                Return m_sbType
            End Get
        End Property

        Public ReadOnly Property Inc() As CStrBuff
            Get
                Return m_sbInc
            End Get
        End Property

        Public ReadOnly Property Pragma() As CStrBuff
            Get
                Return m_sbPragma
            End Get
        End Property

        Public ReadOnly Property Cnst() As CStrBuff
            Get
                Return m_sbConst
            End Get
        End Property
        Public ReadOnly Property Map() As CStrBuff
            Get
                Return m_sbMap
            End Get
        End Property

        Public ReadOnly Property Macro() As CStrBuff
            Get
                Return m_sbMacro
            End Get
        End Property

        Public ReadOnly Property Var() As CStrBuff
            Get
                Return m_sbVar
            End Get
        End Property

        Public ReadOnly Property FuncDclr() As CStrBuff
            Get
                Return m_sbFuncDclr
            End Get
        End Property

        Public ReadOnly Property CodeText() As CStrBuff
            Get
                Return m_sbCodeText
            End Get
        End Property

        Public ReadOnly Property Func() As CStrBuff
            Get
                Return m_sbFunc
            End Get
        End Property
        Public Sub Clear()

            m_sbType.Clear()
            m_sbInc.Clear()
            m_sbPragma.Clear()
            m_sbConst.Clear()
            m_sbMap.Clear()
            m_sbMacro.Clear()
            m_sbVar.Clear()
            m_sbFuncDclr.Clear()
            m_sbCodeText.Clear()
            m_sbFunc.Clear()

        End Sub

        ''' <summary>
        ''' make code text
        ''' </summary>
        Public Function GetCode() As String

            Dim sbOutput As New CStrBuff

            pAddToStrBuff(m_sbPragma, sbOutput)
            pAddToStrBuff(m_sbInc, sbOutput)
            pAddToStrBuff(m_sbType, sbOutput)
            pAddToStrBuff(m_sbConst, sbOutput)
            pAddToStrBuff(m_sbMap, sbOutput)
            pAddToStrBuff(m_sbMacro, sbOutput)
            pAddToStrBuff(m_sbVar, sbOutput)
            pAddToStrBuff(m_sbFuncDclr, sbOutput)
            pAddToStrBuff(m_sbCodeText, sbOutput)
            pAddToStrBuff(m_sbFunc, sbOutput)

            Return sbOutput.ToString()

        End Function

        Public Function GetFileDependCode() As String

            Dim sbOutput As New CStrBuff

            If IsJavaLike Then
                pAddToStrBuff(m_sbInc, sbOutput)
            Else
                pAddToStrBuff(m_sbPragma, sbOutput)
                pAddToStrBuff(m_sbInc, sbOutput)
                pAddToStrBuff(m_sbType, sbOutput)
                pAddToStrBuff(m_sbMap, sbOutput)
                pAddToStrBuff(m_sbMacro, sbOutput)
                pAddToStrBuff(m_sbVar, sbOutput)
                pAddToStrBuff(m_sbFuncDclr, sbOutput)

            End If

            Return sbOutput.ToString()

        End Function

        Public Function GetClassDependCode() As String

            Dim sbOutput As New CStrBuff

            pAddToStrBuff(m_sbConst, sbOutput)
            If IsJavaLike Then pAddToStrBuff(m_sbVar, sbOutput)
            pAddToStrBuff(m_sbCodeText, sbOutput)
            pAddToStrBuff(m_sbFunc, sbOutput)

            Return sbOutput.ToString()

        End Function

        ''' <summary>
        ''' Skips empty buffers, so an unused section adds no blank line.
        ''' </summary>
        Private Sub pAddToStrBuff(ByVal v_sbFrBuff As CStrBuff, ByVal v_sbToBuff As CStrBuff)

            If v_sbFrBuff.Len > 0 Then
                v_sbToBuff.AppendLine(v_sbFrBuff.ToString)
            End If

        End Sub

    End Class
End Class

End Namespace
