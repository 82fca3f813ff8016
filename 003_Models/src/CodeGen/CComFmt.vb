' Builds text fragments of generated source code for either a C-style target or a Java-like one.
' The outer properties choose the default type and prefix from the current project. Com2 holds
' stateless string formatters, and the other classes compose from them. Task names and sets a
' task's execution flag. Offset holds state: MakeOffsetInfo must run first to fill its names and
' definitions, and its private builders then use those names as switches when they emit delay and
' frequency/offset gating code.
Imports Models.Mdl.CRelation
Imports Util

Namespace CodeGen
Public Class CComFmt
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com.Format")

    ''' <summary>
    ''' Reads CMainCtrl.CurPrj on every access, so the result follows whatever project is current at
    ''' call time.
    ''' </summary>
    Public Shared ReadOnly Property DATA_TYPE_DEF() As String
        Get
            If CMainCtrl.CurPrj.IsJavaLike Then
                Return "int"
            Else
                Return "unsigned char"
            End If
        End Get
    End Property

    Public Const DATA_TYPE_VOID As String = "void"

    Public Const OUT_FUNC_ARG_NM As String = "value"

    ''' <summary>
    ''' Pairs with DATA_TYPE_DEF: "i" goes with "int" and "uc" goes with "unsigned char".
    ''' </summary>
    Public Shared ReadOnly Property PREFIX_DEF() As String
        Get
            If CMainCtrl.CurPrj.IsJavaLike Then
                Return "i"
            Else
                Return "uc"
            End If
        End Get
    End Property



    Public Class Com2
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com.Format.Com")
        Public Shared Function GetIndent() As String
            Return vbTab
        End Function

        Public Shared Function AddIndent(ByVal v_sCode As String) As String
            Return CSrchRep.AddIndent(v_sCode, GetIndent)
        End Function

        Public Shared Function SetOprt(ByVal v_sDst As String, ByVal v_sVal As String) As String
            Return v_sDst & " = " & v_sVal
        End Function

        Public Shared Function ToCommentWithBlank(ByVal v_sCommet As String) As String
            If v_sCommet.Trim.Length > 0 Then
                Return " /* " & v_sCommet & " */"

            Else
                Return ""
            End If
        End Function

        Public Shared Function ToComment(ByVal v_sCommet As String) As String
            If v_sCommet.Trim.Length > 0 Then
                Return "/* " & v_sCommet & " */"

            Else
                Return ""
            End If
        End Function



        ''' <summary>
        ''' A count is turned into the value range 0 to count-1 before CComAp.JudgeDataType2 picks a
        ''' type, so a count of 4 asks for a type that holds 0..3. A count of zero or less is
        ''' treated as the range 0..0.
        ''' </summary>
        Public Shared Function GetDataTypeNm(ByVal v_iCnt As Integer, ByVal v_bIsJavaLike As Boolean) As String
            If v_iCnt > 0 Then
                Return CComAp.JudgeDataType2(0, v_iCnt - 1, v_bIsJavaLike)
            Else
                Return CComAp.JudgeDataType2(0, 0, v_bIsJavaLike)
            End If
        End Function

        ''' <summary>
        ''' A type name longer than two characters gives its first two characters in lower case, so
        ''' "int" gives "in". Names of one or two characters are lowered whole, and an empty name
        ''' gives "".
        ''' </summary>
        Public Shared Function GetDataPrefixNm(ByVal v_sDtTypeNm As String) As String
            Select Case v_sDtTypeNm.Length
                Case Is > 2
                    Return v_sDtTypeNm.Substring(0, 2).ToLower

                Case 0
                    Return ""

                Case Else
                    Return v_sDtTypeNm.ToLower

            End Select
        End Function
        Public Shared Function GetDataPrefixNm(ByVal v_iCnt As Integer, ByVal v_bIsJavaLike As Boolean) As String
            Dim sTypNm As String = GetDataTypeNm(v_iCnt, v_bIsJavaLike)
            Return GetDataPrefixNm(sTypNm)
        End Function


        Public Shared Function GetAryVarNm(ByVal v_sArrayNm As String, ByVal v_sArrayCnt As String) As String
            Return v_sArrayNm & "[" & v_sArrayCnt & "]"
        End Function


        Public Shared Function GetFncCallOprt(ByVal v_sFncNm As String) As String
            Return v_sFncNm & "()"
        End Function
        Public Shared Function GetFncCallOprt(ByVal v_mdlData As Mdl.CBaseElm) As String
            Return GetFncCallOprt(v_mdlData.Nm)
        End Function

        ''' <summary>
        ''' Upper-cases the name and turns dots into underscores inside a pair of underscores, so
        ''' "app.cfg" becomes "_APP_CFG_".
        ''' </summary>
        Public Shared Function GetSwitchingDefNm(ByVal v_sDefNm As String) As String
            Dim sResult As String
            sResult = v_sDefNm.ToUpper
            sResult = sResult.Replace(".", "_")
            Return "_" & sResult & "_"
        End Function


        ''' <summary>
        ''' Puts a cast in front of the value, with the type sized from the count. The comment is
        ''' added only when it is not blank.
        ''' </summary>
        Public Shared Function GetCnstDefWithType(ByVal v_sCnstNm As String, ByVal v_iCnt As Integer, ByVal v_sCnstVal As String, ByVal v_sComment As String _
                                                  , ByVal v_bIsJavaLike As Boolean) As String
            Dim sCmt As String = Com2.ToCommentWithBlank(v_sComment)
            Dim sTypeNm As String = "(" & GetDataTypeNm(v_iCnt, v_bIsJavaLike) & ")"
            Return "#define " & v_sCnstNm & " " & sTypeNm & v_sCnstVal & sCmt

        End Function

        Public Shared Function GetCnstDefWithDefType(ByVal v_sCnstNm As String, ByVal v_sCnstVal As String, ByVal v_sTypeNm As String, ByVal v_sComment As String) As String
            Dim sCmt As String = Com2.ToCommentWithBlank(v_sComment)
            Return "#define " & v_sCnstNm & " " & "(" & v_sTypeNm & ")" & v_sCnstVal & sCmt
        End Function


        ''' <summary>
        ''' Each element line is a tab, the full name, a comma unless it is the last element, a tab
        ''' and the optional comment, then CrLf. The group comment comes before the enum keyword on
        ''' its own line, so an empty description leaves the text starting with a bare CrLf. An
        ''' empty list still gives "enum Nm {", CrLf, "};".
        ''' </summary>
        Public Shared Function GetCnstEnumDef(ByVal v_recCnstGrp As Mdl.Worker.Dt.CEnum) As String
            Dim sElm As String = ""
            Dim sCmt As String
            With v_recCnstGrp.ValList
                For ix As Integer = 0 To .Count - 1
                    Dim rec As Mdl.Worker.Dt.CEnum.CIoValInf = .GetElm(ix)
                    sElm &= vbTab & rec.FullNm

                    If ix < .Count - 1 Then
                        sElm &= ","
                    End If
                    sElm &= vbTab & Com2.ToCommentWithBlank(rec.Dscn)
                    sElm &= vbCrLf
                Next

            End With

            sCmt = Com2.ToCommentWithBlank(v_recCnstGrp.Dscn)
            Return sCmt & vbCrLf & "enum " & v_recCnstGrp.Nm & " {" & vbCrLf & sElm & "};"
        End Function

        Public Shared Function GetVarDef(ByVal v_sVarNm As String, ByVal v_sVarType As String, ByVal v_sVarDefault As String, ByVal v_sComment As String) As String
            Dim sCmt As String = Com2.ToCommentWithBlank(v_sComment)
            ' Nothing compares equal to "" in VB, so a missing default also leaves out the
            ' initializer.
            If v_sVarDefault = "" Then
                Return v_sVarType & " " & v_sVarNm & ";" & sCmt
            Else
                Return v_sVarType & " " & v_sVarNm & " = " & v_sVarDefault & ";" & sCmt
            End If

        End Function


        ''' <summary>
        ''' Java-like targets get a plain field declaration with no initializer. C targets get the
        ''' same text with "extern" in front, as a declaration of storage defined elsewhere.
        ''' </summary>
        Public Shared Function ExtVarDef(ByVal v_sVarNm As String, ByVal v_sVarType As String, ByVal v_sComment As String, ByVal v_bIsJavaLike As Boolean) As String
            If v_bIsJavaLike Then
                Return GetVarDef(v_sVarNm, v_sVarType, "", v_sComment)
            Else
                Return "extern " & GetVarDef(v_sVarNm, v_sVarType, "", v_sComment)

            End If

        End Function

        Public Shared Function ExtAryDef(ByVal v_sNm As String, ByVal v_sType As String, ByVal v_sCntNm As String, ByVal v_sComment As String _
                                         , ByVal v_bIsJavaLike As Boolean) As String
            ' In Java-like mode the array is created in place, for example "int[] buf = new
            ' int[CNT];".
            If v_bIsJavaLike Then
                Return v_sType & "[] " & v_sNm & " = new " & v_sType & "[" & v_sCntNm & "];" & _
                        ToCommentWithBlank(v_sComment)

            Else
                ' The C form takes its element type from DATA_TYPE_DEF, which follows the current
                ' project, instead of v_sType. It gives "extern <type> name[cnt];".
                Return ExtVarDef(GetAryVarNm(v_sNm, v_sCntNm), CComFmt.DATA_TYPE_DEF, v_sComment, False)

            End If

        End Function

        Public Shared Function PrgmaDef(ByVal v_sPragma As String) As String
            Return "#pragma " & v_sPragma

        End Function

        Public Shared Function IncludeDef(ByVal v_sInclude As String) As String
            Return "#include " & CComAp.FmtIncludeStr(v_sInclude)
        End Function
        Public Shared Function ImportDef(ByVal v_sImpNm As String) As String
            ' Double quotes are stripped so that a quoted include-style name can be reused as a
            ' Java import: "\"java.util.List\"" gives "import java.util.List;".
            Dim sImpnm As String = v_sImpNm.Replace("""", "")
            Return "import " & sImpnm & ";"
        End Function

        Public Shared Function CnterResetOprt(ByVal v_sCnterNm As String) As String
            Return v_sCnterNm & " = " & "0;"

        End Function

        Public Shared Function CountupOprt(ByVal v_sCnterNm As String) As String
            Return v_sCnterNm & "++;"

        End Function

        Public Shared Function EqaulFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " == " & v_sVar2

        End Function

        Public Shared Function NotEqaulFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " != " & v_sVar2

        End Function


        Public Shared Function GtFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " > " & v_sVar2

        End Function

        Public Shared Function GtEqFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " >= " & v_sVar2

        End Function
        Public Shared Function LtFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " < " & v_sVar2

        End Function

        Public Shared Function LtEqFmt(ByVal v_sVar1 As String, ByVal v_sVar2 As String) As String
            Return v_sVar1 & " <= " & v_sVar2

        End Function


        ''' <summary>
        ''' Only the part before the first "(" has its dots turned into underscores, so "a.b(x.y)"
        ''' becomes "a_b(x.y)". Text with no "(" comes back unchanged, dots included.
        ''' </summary>
        Public Shared Function ModFuncNm(ByVal v_sFunc As String) As String
            Dim ix As Integer = v_sFunc.IndexOf("(")
            If ix >= 0 Then
                Return v_sFunc.Substring(0, ix).Replace(".", "_") & v_sFunc.Substring(ix)
            Else
                Return v_sFunc
            End If
        End Function

        ''' <summary>
        ''' Joins the type prefix to the camel-case name: ("int", "MOTOR_SPEED") gives "in" plus
        ''' "MotorSpeed", that is "inMotorSpeed".
        ''' </summary>
        Public Shared Function GetVarSymbolNm(ByVal v_sDataType As String, ByVal v_sNm As String) As String
            Return GetDataPrefixNm(v_sDataType) & GetDelimiterNm(v_sNm)
        End Function


        Public Shared Function GetDelimiterNm(ByVal v_sNm As String) As String
            Dim sLc As String = LCase(v_sNm)
            ' A name that starts with "_" is only lowered, since upper-casing "_" changes nothing;
            ' "_ABC_DEF" gives "_abc_def".
            If sLc.IndexOf("_") = 0 Then
                Return UCase(sLc.Substring(0, 1)) & sLc.Substring(1)
            Else
                Dim asEle As String() = sLc.Split("_"c)
                Dim sResult As String = ""
                For ix As Integer = 0 To asEle.Length - 1
                    Dim sEle As String = asEle(ix)
                    ' An empty piece stops the loop, so anything after a doubled or trailing
                    ' underscore is lost: "A__B" gives "A".
                    If sEle.Length = 0 Then
                        Exit For
                    End If
                    sResult &= UCase(sEle.Substring(0, 1)) & sEle.Substring(1)
                Next
                Return sResult
            End If

        End Function

        ''' <summary>
        ''' Turns code into lines that carry a line continuation for a multi-line macro.
        ''' </summary>
        Public Shared Function ChangeCodeToMacroFmt(ByVal v_sCode As String) As String
            ' A "//" comment inside a continued macro would comment out everything joined after
            ' it, so line comments are cut off before each line gets its backslash. On this path
            ' every line, the last one included, ends with " \" and a newline.
            If v_sCode.IndexOf("//") >= 0 Then
                Dim oRd As New System.IO.StringReader(v_sCode)
                Dim oBd As New Text.StringBuilder
                Dim sLine As String = oRd.ReadLine
                While IsNothing(sLine) = False
                    Dim ix As Integer = sLine.IndexOf("//")
                    If ix > 0 Then
                        sLine = sLine.Substring(0, ix)

                    ElseIf ix = 0 Then
                        sLine = ""

                    End If
                    oBd.AppendLine(sLine & " \")
                    sLine = oRd.ReadLine

                End While
                Return oBd.ToString
            Else
                ' Without line comments, only existing CrLf breaks get the continuation, so the
                ' last line has no trailing backslash.
                Return v_sCode.Replace(vbCrLf, " \" & vbCrLf)
            End If
        End Function

    End Class

    Public Class Task
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com.Format.Task")
        Public Shared Function ExecFlgNm(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup) As String
            Return v_recTask.Nm() & "_execflg"
        End Function

        Public Shared Function ExecFlgSetOprt(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup, ByVal v_bOn As Boolean) As String
            Dim sVal As String = ""
            If v_bOn Then
                sVal = "1"
            Else
                sVal = "0"
            End If
            ' For a task named T1 this gives "T1_execflg = 1;" when on and "T1_execflg = 0;" when
            ' off.
            Return CComFmt.Com2.SetOprt(ExecFlgNm(v_recTask), sVal) & ";"
        End Function
    End Class
    ''' <summary>
    ''' Holds the generated names, definitions and code for one task's start delay and
    ''' frequency/offset timing. The name fields stay empty until MakeOffsetInfo sets them, and an
    ''' empty name means that feature is off. Fields are set but never cleared, so use one instance
    ''' per task.
    ''' </summary>
    Public Class Offset
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com.Format.Offset")


        Public TaskCall As String = ""
        Public DelayOffsetCodeInTask As String = ""
        Public TaskCallWithOffset As String = ""
        Public DelayCntrNm As String = ""
        Public DelayCntrDef As String = ""
        Public DelayCntrInitOprt As String = ""

        Public DelayCntNm As String = ""
        Public DelayCntDef As Elm.CCnst

        Public FreqCntrNm As String = ""
        Public FreqCntrDef As String = ""
        Public FreqCntrInitOprt As String = ""

        Public FreqCntNm As String = ""
        Public FreqCntDef As Elm.CCnst
        Public OffsetCntNm As String = ""
        Public OffsetCntDef As Elm.CCnst

        Public Sub MakeOffsetInfo(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup, ByVal v_bIsJavaLike As Boolean)
            Dim obRes As CWordRes = CWordRes.Inst
            Dim obMdlRes As Mdl.CWordRes = Mdl.CWordRes.Inst
            With v_recTask.TimingOffset
                Dim sNm As String = v_recTask.Nm
                ' A delay is set up only when the time text parses to a positive integer. Text
                ' that is not numeric throws here.
                If (.DelayInfo.Time.Length > 0) AndAlso Integer.Parse(.DelayInfo.Time) > 0 Then
                    DelayCntNm = "DELAY_" & sNm
                    ' The delay constant is always 1 whatever the configured time, so the wrapped
                    ' call is held back for one cycle.
                    Dim sCnt As String = "1"
                    DelayCntDef = New Elm.CCnst(DelayCntNm, sCnt, obMdlRes.DELAY)


                    Dim sType As String = Com2.GetDataTypeNm(CInt(sCnt), v_bIsJavaLike)
                    Dim sTypePref As String = Com2.GetDataPrefixNm(sType)
                    DelayCntrNm = sTypePref & "Delay" & sNm
                    DelayCntrDef = CComFmt.Com2.ExtVarDef(DelayCntrNm, sType, obRes.DELAY_COUNTER, v_bIsJavaLike)
                    DelayCntrInitOprt = CComFmt.Com2.CnterResetOprt(DelayCntrNm)

                End If

                If .Freq.Length > 0 Then
                    Dim iOffset As Integer = 0
                    ' An empty offset defaults to 0. Freq and Offset are converted with CInt,
                    ' which throws on non-numeric text.
                    If .Offset.Length > 0 Then
                        iOffset = CInt(.Offset)
                    End If


                    FreqCntNm = "FREQ_" & sNm
                    FreqCntDef = New Elm.CCnst(FreqCntNm, .Freq, obMdlRes.TASK_ATTR_FREQ_DIV)


                    OffsetCntNm = "OFFSET_" & sNm
                    OffsetCntDef = New Elm.CCnst(OffsetCntNm, CStr(iOffset), obMdlRes.TASK_ATTR_OFFSET)


                    ' The frequency counter's type is sized from the frequency itself, so a
                    ' frequency of 4 asks for a type that holds 0..3.
                    Dim sType As String = Com2.GetDataTypeNm(CInt(.Freq), v_bIsJavaLike)
                    Dim sTypePref As String = Com2.GetDataPrefixNm(sType)
                    FreqCntrNm = sTypePref & "Freq" & sNm
                    FreqCntrDef = CComFmt.Com2.ExtVarDef(FreqCntrNm, sType, obRes.TASK_FREQ_COUNTER, v_bIsJavaLike)
                    FreqCntrInitOprt = CComFmt.Com2.CnterResetOprt(FreqCntrNm)

                End If
            End With
            ' These three builders read the name fields set above, so they must run after both
            ' blocks.
            TaskCall = CComFmt.Com2.GetFncCallOprt(v_recTask) & ";"
            DelayOffsetCodeInTask = pMakeDelayOffsetCodeInTask(v_recTask)
            TaskCallWithOffset = pMakeTaskCallWithOffset(v_recTask)
        End Sub


        ''' <summary>
        ''' Builds gating code for the inside of the task body, with the delay check first and the
        ''' frequency check after it. With only a frequency set, the result starts with a CrLf.
        ''' </summary>
        Private Function pMakeDelayOffsetCodeInTask(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup) As String
            Dim sDst As String = ""
            If DelayCntNm.Length > 0 Then
                sDst = pMakeDelayOprt2(v_recTask)

            End If
            If FreqCntNm.Length > 0 Then
                sDst &= vbCrLf & pMakeFreqOffsetOprt2(v_recTask)

            End If
            Return sDst
        End Function


        ''' <summary>
        ''' While the delay counter is below DELAY, it counts up and the task returns early. Once it
        ''' reaches DELAY it stops counting, so it cannot overflow.
        ''' </summary>
        Private Function pMakeDelayOprt2(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup) As String
            Dim oblk As New CCom.MakeBlock.IfModule
            oblk.AddIfElse(CComFmt.Com2.LtFmt(DelayCntrNm, DelayCntNm) _
                                , CComFmt.Com2.CountupOprt(DelayCntrNm) & vbCrLf & "return;")
            Return oblk.GetCode()
        End Function


        ''' <summary>
        ''' The emitted order is: reset when the counter is at least FREQ, count up, then return
        ''' unless the counter equals OFFSET+1. With FREQ 4, OFFSET 1 and the counter starting at 0,
        ''' the counter reads 1,2,3,4 after each count-up, and the body runs on calls 2, 6, 10 and
        ''' so on, once every four calls. The +1 makes up for the count-up that happens before the
        ''' test.
        ''' </summary>
        Private Function pMakeFreqOffsetOprt2(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup) As String

            Dim sFrqCnt As String = CComFmt.Com2.CountupOprt(FreqCntrNm)
            Dim oblk As New CCom.MakeBlock.IfModule
            oblk.AddIfElse(CComFmt.Com2.GtEqFmt(FreqCntrNm, FreqCntNm) _
                                , CComFmt.Com2.CnterResetOprt(FreqCntrNm))
            Dim oblk2 As New CCom.MakeBlock.IfModule
            Dim sOffset As String = "( " & OffsetCntNm & " + 1 )"
            oblk2.AddIfElse(CComFmt.Com2.NotEqaulFmt(FreqCntrNm, sOffset), "return;")
            Return oblk.GetCode() & vbCrLf & sFrqCnt & vbCrLf & oblk2.GetCode()

        End Function

        ''' <summary>
        ''' The frequency wrapper is applied first and the delay wrapper goes around it, so the
        ''' delay check is outermost and the frequency counter does not move until the delay has
        ''' passed.
        ''' </summary>
        Private Function pMakeTaskCallWithOffset(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup) As String
            Dim sDst As String = CComFmt.Com2.GetFncCallOprt(v_recTask) & ";"
            If FreqCntNm.Length > 0 Then
                sDst = pMakeFreqOffsetOprt(v_recTask, sDst)
            End If
            If DelayCntNm.Length > 0 Then
                sDst = pMakeDelayOprt(v_recTask, sDst)
            End If
            Return sDst
        End Function


        ''' <summary>
        ''' The call runs when the counter equals OFFSET, and then the counter is reset on reaching
        ''' FREQ-1. With FREQ 4 and OFFSET 1 the counter cycles 0,1,2,3 and the call runs when it is
        ''' 1.
        ''' </summary>
        Private Function pMakeFreqOffsetOprt(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup, ByVal v_sCode As String) As String
            Dim sFnc As String = ""
            Dim oblk2 As New CCom.MakeBlock.IfModule
            ' The test comes before the count-up, so the call sees the counter's value before it
            ' advances on this cycle.
            sFnc = CComFmt.Com2.EqaulFmt(FreqCntrNm, OffsetCntNm)
            oblk2.AddIfElse(sFnc, v_sCode)

            Dim oblk3 As New CCom.MakeBlock.IfModule
            sFnc = CComFmt.Com2.GtEqFmt(FreqCntrNm, "( " & FreqCntNm & " - 1 )")
            Dim sOprt As String = CComFmt.Com2.CnterResetOprt(FreqCntrNm)
            oblk3.AddIfElse(sFnc, sOprt)
            ' The branch registered with an empty condition carries the count-up used when no
            ' reset is due.
            oblk3.AddIfElse("", CComFmt.Com2.CountupOprt(FreqCntrNm))

            Return oblk2.GetCode & vbCrLf & oblk3.GetCode()

        End Function

        Private Function pMakeDelayOprt(ByVal v_recTask As Mdl.Tmg.Tsk.CWorkerGroup, ByVal v_sCode As String) As String
            Dim oblk As New CCom.MakeBlock.IfModule

            ' Before the counter reaches DELAY, only the count-up runs. After that the wrapped
            ' code runs on every call and the counter no longer changes; with DELAY 1, the first
            ' call counts 0 to 1 and the second call runs the code.
            Dim sFnc As String = CComFmt.Com2.GtEqFmt(DelayCntrNm, DelayCntNm)
            oblk.AddIfElse(sFnc, v_sCode)
            oblk.AddIfElse("", CComFmt.Com2.CountupOprt(DelayCntrNm))
            Return oblk.GetCode()
        End Function

    End Class

    Public Class Cnst
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Com.Format.Int")

        ''' <summary>
        ''' The type cast comes from the enum that owns the value; if ParentRec is not a CEnumBase,
        ''' the CType conversion throws.
        ''' </summary>
        Public Shared Function GetDef(ByVal v_recCnst As Mdl.CEnumBase.ValInf) As String
            With v_recCnst
                Return CComFmt.Com2.GetCnstDefWithDefType(.FullNm, .Value, CType(.ParentRec, Mdl.CEnumBase).DataType, .Dscn)

            End With
        End Function
    End Class


End Class
End Namespace
