' Builds C-family and Java source text as plain strings for a code generator. It holds generated
' function names, a function-header template loaded once and cached in a shared field, typedef
' output driven by an XML type list, and file extensions chosen per target language. The nested
' builders (if, switch, while, for, function) collect conditions and code through Add calls and
' assemble text only when GetCode runs, so every addition must come before GetCode. FuncModule
' reads its header text from Com.FuncDefTmpl. Exchange wraps code in interrupt disable/enable
' comment lines based on how two tasks compare.
Option Explicit On
Option Strict On

Imports Util
Imports Mdl = Models.Mdl


Namespace CodeGen

Public Class CCom
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com")

  ''' <summary>
  ''' Appended by SwitchModule.AddCase on its own line after a case body when a break is requested.
  ''' </summary>
  Public Const BREAK As String = "break;"

  ''' <summary>
  ''' Function names placed in generated code: this group covers C-style entry, initialization and
  ''' main/idle routines, and the next group holds sketch-style callback names (setup, loop, draw
  ''' and the input handlers).
  ''' </summary>
  Public Const FNC_NM_MAIN As String = "main"
  Public Const FNC_NM_SYS_INIT As String = "SystemInit"
  Public Const FNC_NM_MAIN_OPRT As String = "AppMain"
  Public Const FNC_NM_IDLE_OPRT As String = "IdleOprt"
  Public Const FNC_NM_PF_INIT As String = "PFInit"

  Public Const FNC_NM_SETUP As String = "setup"
  Public Const FNC_NM_LOOP As String = "loop"
  Public Const FNC_NM_DRAW As String = "draw"
  Public Const FNC_NM_MOUSE As String = "mousePressed"
  Public Const FNC_NM_KEY As String = "keyPressed"

  ''' <summary>
  ''' Shared cache for the function-header template; empty means not loaded yet, and a failed load
  ''' leaves it empty, so the next read tries loading again.
  ''' </summary>
  Private Shared ms_sFuncDefTmpl As String = ""

  ''' <summary>
  ''' Nested class whose shared members can read CCom's shared template cache directly.
  ''' </summary>
  Public Class Com
    ''' <summary>
    ''' Loads the template on first read and reuses it afterwards; while loading keeps returning
    ''' empty text, each read retries the load, shows error ERR00001 and returns "", so FuncModule
    ''' headers come out blank.
    ''' </summary>
    Public Shared ReadOnly Property FuncDefTmpl() As String
      Get
        Dim sTmpl As String
        If ms_sFuncDefTmpl.Length = 0 Then
          ms_sFuncDefTmpl = CMainCtrl.LoadTmplFile(CMainFileRes.ETmplKind.FUNC_DEF)
          If ms_sFuncDefTmpl.Length = 0 Then
            CMsgMgr.ViewErr(CComMsgRes.SYS_ERR, "ERR00001", "", "")
            sTmpl = ""
            Return sTmpl
          End If
        End If
        sTmpl = ms_sFuncDefTmpl

        Return sTmpl
      End Get
    End Property


    ''' <summary>
    ''' Reads the type-definition XML under the application path and emits one typedef line per
    ''' enabled entry, taking TYPE as the underlying type, NM as the new name and DEF as the
    ''' always-emit flag. For example TYPE "unsigned char", NM "U8", DEF false and UseS8U8 true
    ''' gives "typedef unsigned char       U8;", with the type padded to 20 characters.
    ''' </summary>
    Public Shared Function GetTypeDef(ByVal v_infPrj As CPrjInfo) As String
      Dim sPath As String = CMainCtrl.GetWithAppPath(CMainCtrl.FileRes.TYPE_DEF())
      Dim bufCode As New System.Text.StringBuilder()
      Dim lstChildNode As CList = New CXml().LoadData(sPath).ChildNodes
      For idx As Integer = 0 To lstChildNode.Count - 1
        Dim nodeThisType As CXml.NodeGroup = CType(lstChildNode.Item(idx), CXml.NodeGroup)
        Dim sTypeNm As String = CStr(nodeThisType.GetChildVal("TYPE"))
        Dim sVarType As String = CStr(nodeThisType.GetChildVal("NM"))
        Dim bIsDef As Boolean = CBool(nodeThisType.GetChildVal("DEF"))
        ' Entries not marked DEF are emitted only for S8/U8, DBL and CH, and only when the project
        ' turns on the matching option; every other name with DEF false is skipped.
        If bIsDef = False Then
          Select Case sVarType
            Case "S8", "U8"
              ' Exit Select leaves bIsDef false, so the entry is dropped.
              If v_infPrj.UseS8U8 = False Then
                Exit Select
              End If
              bIsDef = True
            Case "DBL"
              If v_infPrj.UseDBL = False Then
                Exit Select
              End If
              bIsDef = True
            Case "CH"
              If v_infPrj.UseChar Then
                bIsDef = True
              End If
          End Select
        End If


        If bIsDef Then
          ' Padding lines the new type names up in one column across all typedef lines.
          sTypeNm = sTypeNm.PadRight(20)
          Dim sLine As String = "typedef " &
                                sTypeNm & sVarType & ";"
          bufCode.AppendLine(sLine)
        End If
      Next
      lstChildNode = Nothing
      Return bufCode.ToString()
    End Function


  End Class

  '''''-------------------------------------------
  Public Class FileExt
    Private m_ePfKind As CComEnumValue.EGenLang = CComEnumValue.EGenLang.C_LNG

    Private m_sSrcExt As String = ""
    Private m_sHeaderExt As String = ""

    Public ReadOnly Property SrcExt() As String
      Get
        Return m_sSrcExt
      End Get
    End Property
    Public ReadOnly Property HeaderExt() As String
      Get
        Return m_sHeaderExt
      End Get
    End Property

    ''' <summary>
    ''' Maps the target language to file extensions: C gives .c/.h, ARDUINO .ino/.h, GAINER .pde and
    ''' JAVA .java. The last two have no header file, so HeaderExt is empty; any other enum value
    ''' leaves both extensions empty.
    ''' </summary>
    Public Sub New(ByVal v_ePlatformKind As CComEnumValue.EGenLang)
      m_ePfKind = v_ePlatformKind
      Select Case m_ePfKind
        Case CComEnumValue.EGenLang.C_LNG
          m_sSrcExt = ".c"
          m_sHeaderExt = ".h"

        Case CComEnumValue.EGenLang.ARDUINO
          m_sSrcExt = ".ino"
          m_sHeaderExt = ".h"

        Case CComEnumValue.EGenLang.GAINER
          m_sSrcExt = ".pde"
          m_sHeaderExt = ""

        Case CComEnumValue.EGenLang.JAVA
          m_sSrcExt = ".java"
          m_sHeaderExt = ""

      End Select
    End Sub
  End Class

  '''''-----------------------------------------------
  Public Class MakeBlock
    ''' <summary>
    ''' Factory for a switch builder; fill it with AddCase/AddDefault, then call GetCode.
    ''' </summary>
    Public Shared Function SwitchBlock(ByVal v_sVar As String) As SwitchModule
      Return New SwitchModule(v_sVar)
    End Function
    ''' <summary>
    ''' Emits a counted loop with the count as a literal bound; the body is inserted without extra
    ''' indentation, and the caller must declare the index. ForBlock(3, "x();", "i") gives "for ( i
    ''' = 0; i &lt; 3; i++ ) {", then "x();", then "}".
    ''' </summary>
    Public Shared Function ForBlock(ByVal v_iCnt As Integer, ByVal v_sCode As String, ByVal v_sIdxNm As String) As String
      Dim sCode As String = "for ( " &
                            v_sIdxNm & " = 0; " &
                            v_sIdxNm & " < " &
                            v_iCnt & "; " &
                            v_sIdxNm & "++ ) {" & vbCrLf &
                            v_sCode & vbCrLf &
                            "}"
      Return sCode
    End Function
    ''' <summary>
    ''' Same loop as ForBlock, but wrapped in its own brace block that declares the index as int
    ''' first, so the index is scoped to this block and needs no declaration elsewhere.
    ''' </summary>
    Public Shared Function ForBlockWithVar(ByVal v_iCnt As Integer, ByVal v_sCode As String, ByVal v_sIdxNm As String) As String
      Dim sCode As String = "for ( " &
                            v_sIdxNm & " = 0; " &
                            v_sIdxNm & " < " &
                            v_iCnt & "; " &
                            v_sIdxNm & "++ ) {" & vbCrLf & vbTab &
                            v_sCode & vbCrLf &
                            "}"
      ' The loop is indented as a whole before the wrapper is added, so it sits one level inside
      ' the braces next to the declaration.
      sCode = CComFmt.Com2.AddIndent(sCode)
      sCode = "{" & vbCrLf & vbTab &
              "int " & v_sIdxNm & ";" & vbCrLf &
               sCode & vbCrLf &
               "}"
      Return sCode
    End Function
    Public Shared Function WhileBlock(ByVal v_sCond As String, ByVal v_sCode As String) As String
      ' The body is indented before wrapping, unlike ForBlock, so callers pass unindented code.
      v_sCode = CComFmt.Com2.AddIndent(v_sCode)
      Dim code As String = "while ( " &
                            v_sCond & " ) {" & vbCrLf &
                            v_sCode & vbCrLf &
                            "}"
      Return code
    End Function
    Public Shared Function DoWhileBlock(ByVal v_sCond As String, ByVal v_sCode As String) As String


      Return ""
    End Function

    Public Shared Function FuncBlock(ByVal v_sNm As String, ByVal v_sMemo As String, ByVal v_sPreAttr As String, ByVal v_sPostAttr As String, ByVal v_sRetMemo As String, ByVal v_sNote As String) As FuncModule
      Return New FuncModule(v_sNm, v_sMemo, v_sPreAttr, v_sPostAttr, v_sRetMemo, v_sNote)
    End Function
    Public Shared Function FuncBlock(ByVal v_sNm As String, ByVal v_sMemo As String, ByVal v_sPreAttr As String, ByVal v_sRetMemo As String, ByVal v_sNote As String) As FuncModule
      Return New FuncModule(v_sNm, v_sMemo, v_sPreAttr, "", v_sRetMemo, v_sNote)
    End Function
    ''' <summary>
    ''' Shortcut for a void function with return description "none" and no trailing attribute; the
    ''' body is added at once, and blank or whitespace-only code is dropped by AddCode.
    ''' </summary>
    Public Shared Function FuncBlock(ByVal v_sNm As String, ByVal v_sMemo As String, ByVal v_sOprtCode As String, ByVal v_sNote As String) As FuncModule
      Dim oFunc As New FuncModule(v_sNm, v_sMemo, "void", "", "none", v_sNote)
      oFunc.AddCode(v_sOprtCode)
      Return oFunc
    End Function

    '''<summary>If文のコード化のためのクラス<para />
    '''If文作成クラス
    ''' </summary>
    Public Class IfModule
      Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.com.If")

      ''' <summary>
      ''' Parallel lists: the condition at index i belongs to the code at index i, and an empty
      ''' condition marks an else branch.
      ''' </summary>
      Private m_lstCond As CList = New CList()
      Private m_lstCode As CList = New CList()

      '''	<summary>構造情報を削除
      ''' </summary>
      Public Sub ClearCode()
        m_lstCond.Clear()
        m_lstCode.Clear()
      End Sub

      '''<summary>構造の指定<para />
      '''構造を指定します。複数の条件を持たせたい場合は、Elseと条件付きElseを交互に設定します。
      ''' </summary>
      ''' <param name="v_sCond">条件</param>
      ''' <param name="v_sCode">コード</param>
      ''' <remarks></remarks>
      Public Sub AddIfElse(ByVal v_sCond As String, ByVal v_sCode As String)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        ' Condition and code are appended at the same position so GetCode can pair them by index.
        m_lstCond.Add(v_sCond, Nothing)
        m_lstCode.Add(v_sCode, Nothing)

        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
      End Sub
      ''' <summary>
      ''' Stores an empty condition; GetCode stops at the first such entry, so anything added after
      ''' an else is never emitted.
      ''' </summary>
      Public Sub AddElse(ByVal v_sCode As String)
        AddIfElse("", v_sCode)
      End Sub

      '''<summary>コード作成<para />
      '''If文として作成したコードを返します。
      '''<para>If文の最初の文はifであり、以降の条件付きの文はelse ifと表記されます。</para>
      ''' </summary>
      ''' <returns>コード</returns>
      ''' <remarks></remarks>
      Public Function GetCode() As String
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
        Dim sCode As String = ""
        With m_lstCond
          ' Trace: entries ("a > 0", "x = 1;"), ("b > 0", "x = 2;"), ("", "x = 3;") produce "if (
          ' a > 0 ) {...}", then a line break and "else if ( b > 0 ) {...}", then a line break and
          ' "else {...}".
          For ii As Integer = 0 To .Count - 1
            If ii > 0 Then
              sCode &= vbCrLf
            End If
            Dim sCond As String = CStr(.Item(ii))
            Dim sEachCode As String = CStr(m_lstCode.Item(ii))

            ' Whitespace-only conditions count as absent here, because of the Trim.
            If sCond.Trim.Length > 0 Then
              '条件あり
              If ii = 0 Then
                ' The first entry assigns rather than appends, replacing the initial empty string.
                sCode = pMakeIfBlock(False, sCond, sEachCode)
              Else
                sCode &= pMakeIfBlock(True, sCond, sEachCode)
              End If
            Else
              '条件なし
              If ii = 0 Then
                '条件がないelseならば、無条件の実行
                'elseしかない構造体は無効とする
                sCode = CStr(sEachCode)
                Exit For
              Else
                ' A trailing else closes the chain; entries after it are ignored.
                sCode &= pMakeIfBlock(True, sCond, CStr(sEachCode))
                Exit For
              End If
            End If
          Next
        End With
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        Return sCode
      End Function

      ''' <summary>
      ''' Indents the branch body, then chooses the header: "if" for the first conditional entry,
      ''' "else if" for later ones, and "else" when the condition is empty. The closing brace goes
      ''' on its own line.
      ''' </summary>
      Private Function pMakeIfBlock(ByVal v_bIsElse As Boolean, ByVal v_sCond As String, ByVal v_sCode As String) As String
        Dim sCode As String = CSrchRep.AddIndent(v_sCode, CComFmt.Com2.GetIndent)
        Dim sIfBlock As String = ""

        If v_sCond.Length > 0 Then
          If v_bIsElse = False Then
            sIfBlock = "if"
          Else
            sIfBlock = "else if"
          End If
          sIfBlock &= " ( " & v_sCond & " ) {"

        Else
          sIfBlock = "else {"

        End If
        Return sIfBlock & vbCrLf &
               sCode & vbCrLf &
               "}"
      End Function
    End Class

    ''' <summary>Switch文の作成クラス<para />
    ''' Switchを持つコントロール構造を作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SwitchModule
      Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.com.Switch")

      ''' <summary>
      ''' Expression placed in the switch header; set only by the constructor.
      ''' </summary>
      Private m_sSwitchTarget As String = ""
      ''' <summary>
      ''' Holds the finished case sections, one per AddCase call, in call order.
      ''' </summary>
      Private m_bufCode As New CStrBuff()

      '''<summary>構造を設定<para />
      '''条件と、該当時の処理を設定する。デフォルトを指定する際は、v_sCase を指定しない。
      ''' </summary>
      ''' <param name="v_sCase">該当時の条件</param>
      ''' <param name="v_sCode">該当時の処理</param>
      ''' <param name="v_bAddBreak">Breakを付加するかどうかのフラグ</param>
      ''' <remarks></remarks>
      Public Sub AddCase(ByVal v_sCase As String, ByVal v_sCode As String, ByVal v_bAddBreak As Boolean)
        ' Overload with no trailing comment on the case label.
        AddCase(v_sCase, v_sCode, v_bAddBreak, "")
      End Sub
      '''<summary> 　デフォルトの条件を設定します。
      ''' </summary>
      ''' <param name="v_sCode">デフォルトの処理</param>
      ''' <remarks></remarks>
      Public Sub AddDefault(ByVal v_sCode As String)
        ' An empty label makes AddCase write "default:", and a break is always appended.
        AddCase("", v_sCode, True, "")
      End Sub
      '''<summary>構造を設定<para />
      '''条件と、該当時の処理を設定する。デフォルトを指定する際は、v_sCase を指定しない。
      ''' </summary>
      ''' <param name="v_sCase">該当時の条件</param>
      ''' <param name="v_sCode">該当時の処理</param>
      ''' <param name="v_bAddBreak">Breakを付加するかどうかのフラグ</param>
      ''' <param name="v_sComment">コメント</param>
      ''' <remarks></remarks>
      Public Sub AddCase(ByVal v_sCase As String, ByVal v_sCode As String, ByVal v_bAddBreak As Boolean, ByVal v_sComment As String)
        ' Builds one case section. With a break requested, a line break is added first if the code
        ' does not already end in one, so "break;" always starts its own line; empty code with a
        ' break gives just "break;". The body is then indented one step under its label.
        Dim sCode As String = v_sCode
        If v_bAddBreak Then
          If sCode.Length > 0 AndAlso _
             sCode(sCode.Length - 1) <> vbLf Then
            sCode &= vbCrLf
          End If
          sCode &= CCom.BREAK & vbCrLf
        End If
        sCode = CSrchRep.AddIndent(sCode, CComFmt.Com2.GetIndent)
        Dim sCodeCase As String = ""
        ' A blank or whitespace-only label becomes "default:", and any comment is ignored in that
        ' case.
        If v_sCase.Trim.Length > 0 Then
          sCodeCase = "case " &
                                   v_sCase & ":"
          If v_sComment.Length > 0 Then
            sCodeCase &= CComFmt.Com2.ToCommentWithBlank(v_sComment)
          End If
        Else
          sCodeCase = "default:"
        End If
        ' With empty code and no break, the label stands alone and falls through to the next case.
        If sCode.Length > 0 Then
          sCodeCase &= vbCrLf &
                       sCode
        End If
        m_bufCode.AppendLine(sCodeCase)
      End Sub

      Public Function GetCode() As String
        ' Every case section is indented once more here, so labels sit one level inside the switch
        ' and bodies two levels; a blank line follows the opening brace.
        Dim sCode As String = CSrchRep.AddIndent(m_bufCode.ToString(), CComFmt.Com2.GetIndent)
        Return "switch ( " & m_sSwitchTarget & " ) {" & vbCrLf &
               vbCrLf &
               sCode & vbCrLf &
               "}"
      End Function

      ''' <summary>
      ''' The switch expression is fixed at construction and cannot be changed later.
      ''' </summary>
      Public Sub New(ByVal v_sCondVar As String)
        m_sSwitchTarget = v_sCondVar
      End Sub
    End Class


    '''<summary> While文の作成クラス<para />
    ''' 要素を持つコントロール構造を作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LoopModule
      ''' <summary>
      ''' Left empty unless SetCond is called, in which case the header has an empty condition.
      ''' </summary>
      Private m_sCond As String = ""
      Private m_bufCode As New CStrBuff()

      '''<summary>ループの条件を設定<para />
      '''ループの条件を設定します。 while (i < 5){ 　とするなら、'i < 5を指定します。
      ''' </summary>
      ''' <param name="v_sCond">条件</param>
      Public Sub SetCond(ByVal v_sCond As String)
        m_sCond = v_sCond
      End Sub

      ''' <summary>
      ''' Whitespace-only code is skipped, and each accepted piece becomes its own line.
      ''' </summary>
      Public Sub AddCode(ByVal v_sCode As String)
        If v_sCode.Trim.Length > 0 Then
          m_bufCode.AppendLine(v_sCode)
        End If
      End Sub
      '''<summary> コード作成　<para />
      ''' コードを返します。
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetCode() As String
        '一段字下げ
        Dim sCode As String = CSrchRep.AddIndent(m_bufCode.ToString(), CComFmt.Com2.GetIndent)
        Return "while ( " & m_sCond & " ) {" & vbCrLf &
               sCode & vbCrLf &
               "}"
      End Function
    End Class
    '''<summary>For文作成クラス<para />
    '''要素を持つコントロール構造を作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ForLoopModule
      ''' <summary>
      ''' Index variable name; while empty, GetCode emits "for ( ;; )", which loops without a bound.
      ''' </summary>
      Private m_sVarNm As String = ""
      ''' <summary>
      ''' Bound kept as text, so it can be a literal number or an expression.
      ''' </summary>
      Private m_sCount As String = ""
      ''' <summary>
      ''' When true, GetCode also declares the index: inside the for header for Java, in a brace
      ''' block before the loop otherwise.
      ''' </summary>
      Private m_bNeedVarDcln As Boolean = False
      Private m_bufCode As New CStrBuff()

      '''<summary>ループ回数の変数を設定<para />
      '''ループ回数を指定する変数とその回数を設定します。 for (i = 0;i < 5;i++){ 　とするなら、'iを、v_sVarNmに、
      '''v_sCountに5を指定します。
      ''' </summary>
      ''' <param name="v_sVarNm">ループの回数を格納する変数の名称</param>
      ''' <param name="v_sCount">ループの回数</param>
      ''' <remarks></remarks>
      Public Sub SetVarCount(ByVal v_sVarNm As String, ByVal v_sCount As String)
        m_sVarNm = v_sVarNm
        m_sCount = v_sCount
      End Sub

      ''' <summary>
      ''' Whitespace-only code is skipped, and each accepted piece becomes its own line.
      ''' </summary>
      Public Sub AddCode(ByVal v_sCode As String)
        If v_sCode.Trim.Length > 0 Then
          m_bufCode.AppendLine(v_sCode)
        End If
      End Sub

      '''<summary>変数定義の必要性の有無の設定 <para />
      ''' ループに使う変数をコードの中で定義する必要があるかどうかを設定します。
      ''' </summary>
      ''' <remarks></remarks>
      Public Property NeedVarDcln() As Boolean
        Get
          Return m_bNeedVarDcln
        End Get
        Set(ByVal value As Boolean)
          m_bNeedVarDcln = value
        End Set
      End Property

      '''<summary>コード作成<para />
      ''' コードを返します。
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetCode() As String
        '一段字下げ
        Dim sCode As String = CSrchRep.AddIndent(m_bufCode.ToString(), CComFmt.Com2.GetIndent)

        ' The index type comes from GetDataTypeNm, which is given the count when it is an integer
        ' literal and 100 when the count is any other text, such as a variable name.
        Dim sDataType As String = ""
        If m_bNeedVarDcln Then
          If CCommon.IsIntNum(m_sCount) Then
            sDataType = CComFmt.Com2.GetDataTypeNm(CInt(m_sCount), CModelsCtlr.Inst.IsJava)
          Else
            sDataType = CComFmt.Com2.GetDataTypeNm(100, CModelsCtlr.Inst.IsJava)
          End If
        End If

        '<for文作成
        'For文のはじめ
        Dim sForBlock As String = ";;"
        If m_sVarNm.Length > 0 Then
          ' Java puts the declaration in the for header ("int i = 0; "); C-family output only
          ' assigns the index here and declares it separately below.
          If CModelsCtlr.Inst.IsJava And m_bNeedVarDcln Then
            sForBlock = sDataType & " " & m_sVarNm & " = 0; "
          Else
            sForBlock = m_sVarNm & " = 0; "
          End If
          sForBlock = sForBlock &
                      m_sVarNm & " < " & m_sCount & "; " & m_sVarNm & "++"
        End If

        ' Example with name "i", count "5" and no declaration: "for ( i = 0; i < 5; i++ ) {", the
        ' indented body, then "}".
        sForBlock = "for ( " & sForBlock & " ) {" & vbCrLf
        sForBlock = sForBlock &
                     sCode & vbCrLf &
                     "}"

        ' For C-family output with a declaration, the loop is placed inside an extra brace block
        ' that begins with "<type> i;", so the declaration sits at the start of its own block and
        ' its scope ends with the loop.
        If Not CModelsCtlr.Inst.IsJava Then
          If m_bNeedVarDcln Then
            sForBlock = "" &
                        sDataType & " " & m_sVarNm & ";" & vbCrLf &
                        sForBlock
            sForBlock = CSrchRep.AddIndent(sForBlock, CComFmt.Com2.GetIndent)
            sForBlock = "{" & vbCrLf &
                        sForBlock & vbCrLf &
                        "}"
          End If
        End If
        Return sForBlock
      End Function
    End Class

    '''<summary>関数作成クラス<para />
    '''コントロールブロックを持つ関数を作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FuncModule
      Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.com.Func")

      ''' <summary>
      ''' Arguments in the order they were added; both the parameter list and the header's argument
      ''' line follow this order.
      ''' </summary>
      Private m_lstArg As New CList()
      Private m_bufCode As New CStrBuff()

      Private m_sFncNm As String = ""
      Private m_sFncDscn As String = ""
      Private m_sPreAttr As String = ""
      Private m_sPostAttr As String = ""

      Private m_sRetDscn As String = ""
      Private m_sNote As String = ""

      ''' <summary>
      ''' One parameter; GetDef produces "type name", followed by the memo as a comment when the
      ''' memo is non-empty.
      ''' </summary>
      Private Class ArgInfo
        Friend Nm As String = ""
        Friend TypeNm As String = ""
        Friend Memo As String = ""
        Friend Function GetDef() As String
          Dim sRet As String = TypeNm & " " & Nm
          If Memo.Length > 0 Then
            sRet &= " " & CComFmt.Com2.ToCommentWithBlank(Memo)
          End If
          Return sRet
        End Function
      End Class

      ''' <summary>
      ''' Extra description lines that pMakeFuncDscn puts into the header under a labelled heading.
      ''' </summary>
      Private m_bufDscnSub As New CStrBuff()

      '''<summary>関数名の設定と取得 <para />
      ''' 関数名　<para />
      ''' set:  関数名を設定します。
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Property FuncNm() As String
        Get
          Return m_sFncNm
        End Get
        Set(ByVal value As String)
          m_sFncNm = value
        End Set
      End Property

      '''<summary>関数の引数追加<para />
      ''' 引数を追加する。<para />
      ''' 同時に、関数の説明を更新します。
      ''' </summary>
      ''' <param name="v_sNm">引数の名称</param>
      ''' <param name="v_sType">引数の型</param>
      ''' <param name="v_sMemo">メモ　-- 関数の説明に使われます</param>
      ''' <remarks></remarks>
      Public Sub AddArgWithFormat(ByVal v_sNm As String, ByVal v_sType As String, ByVal v_sMemo As String)
        ' Only records the argument, stored under its name as key. The header's argument line and
        ' the parameter list are derived from these entries when code is generated.
        Dim oInfo As New ArgInfo()
        oInfo.Nm = v_sNm
        oInfo.TypeNm = v_sType
        oInfo.Memo = v_sMemo
        m_lstArg.Add(oInfo, v_sNm)
      End Sub

      '''<summary>関数内部追加 <para />
      '''関数内部にコードを追加します。
      ''' </summary>
      ''' <param name="v_sCode">コード</param>
      Public Sub AddCode(ByVal v_sCode As String)
        ' Whitespace-only code is skipped, and each accepted piece becomes its own line.
        If v_sCode.Trim.Length > 0 Then
          m_bufCode.AppendLine(v_sCode)
        End If
      End Sub

      '''<summary>関数の説明部の追加
      ''' </summary>
      ''' <param name="v_sDscn"></param>
      ''' <remarks></remarks>
      Public Sub AddSubDscn(ByVal v_sDscn As String)
        If v_sDscn.Trim.Length > 0 Then
          m_bufDscnSub.AppendLine(v_sDscn)
        End If
      End Sub
      '''<summary>コードを消去 <para />
      ''' コードを消去します。
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub ClearCode()
        ' Clears only the body; arguments, attributes and sub-descriptions stay.
        m_bufCode.Clear()
      End Sub

      ''' <summary>
      ''' Output order: a leading line break, the template header, then "&lt;pre-attr&gt;
      ''' &lt;name&gt;(params)", an optional post-attribute and the indented body in braces. The
      ''' opening brace follows the signature directly, with no space between them.
      ''' </summary>
      Public Function GetCode() As String
        Dim sCode As String = GetInnerCode()
        '一段字下げ
        sCode = CSrchRep.AddIndent(sCode, CComFmt.Com2.GetIndent)
        sCode = "{" & vbCrLf &
                sCode & vbCrLf &
                "}"
        Dim sRetCode As String = m_sPreAttr & " " &
                                 m_sFncNm & pMakeArgDeclaration()
        If m_sPostAttr.Length > 0 Then
          sRetCode &= " " & m_sPostAttr
        End If
        sRetCode &= sCode
        Return vbCrLf &
               pMakeFuncDscn() & sRetCode
      End Function

      ''' <summary>
      ''' Emits the function as a #define: parameters are names only, and the indented body goes
      ''' through ChangeCodeToMacroFmt. A trailing line break is added before that conversion, and
      ''' the closing brace follows the converted text directly.
      ''' </summary>
      Public Function GetMacroFormattedCode() As String
        Dim sCode As String = GetInnerCode()
        sCode = CSrchRep.AddIndent(sCode, CComFmt.Com2.GetIndent)
        sCode = CComFmt.Com2.ChangeCodeToMacroFmt(sCode & vbCrLf)
        sCode = "{ \" & vbCrLf &
                sCode &
                 "}"
        Dim sRetCode As String = "#define " &
                                 m_sFncNm & pMakeMacroArgDeclaration()
        sRetCode &= sCode

        Return vbCrLf &
               pMakeFuncDscn() & sRetCode
      End Function
      Public Function GetSubDscn() As String
        Return m_bufDscnSub.ToString()
      End Function

      ''' <summary>
      ''' True once any non-blank code has been added or UpdateInnerCode has stored non-empty text.
      ''' </summary>
      Public Function HasConts() As Boolean
        If m_bufCode.Len > 0 Then
          Return True
        End If
        Return False
      End Function
      Public Function GetInnerCode() As String

        Return m_bufCode.ToString()
      End Function
      ''' <summary>
      ''' Replaces the body wholesale; unlike AddCode, it does not filter blank text or add a line
      ''' break.
      ''' </summary>
      Public Sub UpdateInnerCode(ByVal v_sCode As String)
        m_bufCode.Clear()
        m_bufCode.Append(v_sCode)
      End Sub

      '''<summary>関数定義　 <para />
      ''' 関数の定義部を作成します。
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetDef() As String
        Return m_sPreAttr & " " &
               m_sFncNm & pMakeArgDeclaration()
      End Function

      Public Sub New(ByVal v_sNm As String, _
                     ByVal v_sMemo As String, _
                     ByVal v_sPreAttr As String, _
                     ByVal v_sPostAttr As String, _
                     ByVal v_sRetMemo As String, _
                     ByVal v_sNote As String)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
        m_sFncNm = v_sNm
        m_sFncDscn = v_sMemo
        m_sPreAttr = v_sPreAttr
        m_sPostAttr = v_sPostAttr

        m_sRetDscn = v_sRetMemo
        m_sNote = v_sNote
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
      End Sub
      Private Function pMakeFuncDscn() As String
        Dim sArgDscn As String = ""
        With m_lstArg
          If .Count = 0 Then
            sArgDscn = "none"

          Else
            For ii As Integer = 0 To .Count - 1
              If ii > 0 Then
                sArgDscn &= "/"
              End If
              Dim oInfo As ArgInfo = CType(.Item(ii), ArgInfo)
              sArgDscn &= oInfo.Nm
            Next
          End If
        End With
        Dim sSubDscn As String = GetSubDscn()
        If sSubDscn.Length > 0 Then
          ' Sub-description lines are indented by 10 blanks under a label line, and the section is
          ' left out when empty.
          sSubDscn = CSrchRep.AddBlankIndent(sSubDscn, 10)
          sSubDscn = "  " & CWordRes.Inst.DSCN_SUB() & " : " & vbCrLf &
                     sSubDscn & vbCrLf
        End If
        With New CStrBuff()
          .Append(Com.FuncDefTmpl)
          .Replace("@FuncNm", m_sFncNm)
          .Replace("@Dscn", m_sFncDscn)
          .Replace("@Ret", "(" & m_sPreAttr & ") " & m_sRetDscn)
          .Replace("@Note", m_sNote)
          .Replace("@Arg", sArgDscn)
          .Replace("@SubDscn", sSubDscn)
          Return .ToString()
        End With

      End Function

      ''' <summary>
      ''' With no arguments, Java-like output gives "()" and C-family output gives "( void )".
      ''' Otherwise each parameter goes on its own line with the comma at the start of the next
      ''' line, e.g. "( " + newline + "int a" + newline + ",int b)". This keeps the comma clear of
      ''' any memo comment ending the line above.
      ''' </summary>
      Private Function pMakeArgDeclaration() As String
        Dim sArgDclr As String = ""
        With m_lstArg
          If .Count = 0 Then
            If CCodeInfo.IsJavaLike Then
              sArgDclr = "()"

            Else
              'C系列は、voidを明記する
              sArgDclr = "( void )"
            End If
          Else
            For ii As Integer = 0 To m_lstArg.Count - 1
              sArgDclr &= vbCrLf
              If ii > 0 Then
                sArgDclr &= ","
              End If
              Dim oInfo As ArgInfo = CType(m_lstArg.Item(ii), ArgInfo)
              sArgDclr &= oInfo.GetDef()
            Next

            sArgDclr = "( " & sArgDclr & ")"
          End If

        End With

        Return sArgDclr
      End Function

      '＃defineで変更

      Private Function pMakeMacroArgDeclaration() As String
        Dim sArgDclr As String = ""
        With m_lstArg
          If .Count = 0 Then
            sArgDclr = "()"
          Else
            For ii As Integer = 0 To m_lstArg.Count - 1
              sArgDclr &= vbCrLf
              If ii > 0 Then
                sArgDclr &= ","
              End If
              Dim oInfo As ArgInfo = CType(m_lstArg.Item(ii), ArgInfo)
              sArgDclr &= oInfo.Nm
            Next

            sArgDclr = "( " & sArgDclr & ")"
          End If

        End With

        Return sArgDclr
      End Function
    End Class
  End Class

  Public Class Exchange
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.com.Exchange")
    ''情報の交換にかかわるもの
    '''<summary>割込み制御コード付加　<para/>
    ''' 対象のタスクが割込みで、自身のタスクより優先順位が低い場合に
    ''' 割込み禁止・許可のコメントを作成します。</summary>
    ''' <param name="v_sCode">コード</param>
    ''' <param name="v_recTask">自身のタスク</param>
    ''' <param name="v_recFromToTask">対象のタスク</param>
    ''' <returns>コード</returns>
    Public Shared Function AddIntCtrlCode(ByVal v_sCode As String, ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup, ByVal v_recFromToTask As Mdl.Tmg.Tsk.CWorkerGroup) As String
      ' Each check returns the code as given. Getting past all of them takes a non-resident target
      ' task, a mode other than Flag, and a LOW priority comparison.
      If IsNothing(v_recFromToTask) Then
        Return v_sCode
      End If
      If v_recFromToTask.IsResidentTask Then
        Return v_sCode
      End If
      If v_recFromToTask.TaskExecMode = CComEnumValue.TaskExecMode.Flag Then
        Return v_sCode
      End If
      If v_recTask.CompPriority(v_recFromToTask) <> Mdl.Tmg.Tsk.CWorkerGroup.EPriorityComp.LOW Then
        Return v_sCode
      End If

      ' Surrounds the code with two comment lines, each built from the target task's timing name
      ' plus the disable or enable word, so the output contains comment markers rather than
      ' interrupt calls.
      With v_recFromToTask.Timing
        Dim sIntDis As String = CComFmt.Com2.ToCommentWithBlank(.Nm & " " & Mdl.CWordRes.Inst.INT_DIS)
        Dim sIntEna As String = CComFmt.Com2.ToCommentWithBlank(.Nm & " " & Mdl.CWordRes.Inst.INT_ENA)

        Return sIntDis & vbCrLf &
               v_sCode & vbCrLf &
               sIntEna
      End With
    End Function

  End Class
End Class
End Namespace
