' Builds a tree of category loggers from an XML settings file and writes level-filtered lines
' through Trace listeners. Init reads the file through CXml, makes the ALL root logger, then, for
' each other node, walks or creates the dotted category path and applies LEVEL and OUT_PATH to its
' last step. GetLogger follows the same path and returns the deepest logger found. Each Dmp call
' checks the logger's level and, if the message passes, points the global Trace listeners at that
' logger's listener before writing one comma-separated line.
Imports System.IO

Public Class CLogMgr

    Public Class Logger
        Private m_sCategory As String = ""
        Private m_eLogLevel As CLogMgr.ELogLevel = -1
        Private m_sOutPath As String = ""
        Private m_colChildList As New CList()

        ''' <summary>
        ''' Holds a TraceListener, cast back in pDmpData; Nothing when SetOutPath failed.
        ''' </summary>
        Private m_oListener As Object = Nothing
        Private m_oParent As Logger = Nothing

        ''' <summary>
        ''' Shared by all loggers: goes up with each TRACE_IN and down with each TRACE_OUT, next to
        ''' the global Trace indent.
        ''' </summary>
        Private Shared ms_iIndentCnt As Integer = 0
        ' Listeners of the files opened so far, keyed by their path.
        Private Shared ms_lstFileListener As New CList()

        '***************************************
        '　プロパティ
        '***************************************
        Public ReadOnly Property Category() As String
            Get
                Return m_sCategory
            End Get
        End Property

        Public Property LogLevel() As CLogMgr.ELogLevel
            Get
                Return m_eLogLevel
            End Get
            Set(ByVal Value As CLogMgr.ELogLevel)
                m_eLogLevel = Value
            End Set
        End Property

        Public ReadOnly Property ChildList() As CList
            Get
                Return m_colChildList
            End Get
        End Property

        '***************************************
        '　パスセット
        '***************************************
        Public Sub SetOutPath(ByVal v_sPath As String)
            Try
                m_sOutPath = v_sPath

                ' An empty path reuses the parent's listener; on the root, which has no parent,
                ' the exception is caught and the listener stays Nothing. "console" in any case
                ' writes to standard output.
                If (v_sPath.Length() = 0) Then
                    m_oListener = m_oParent.m_oListener

                ElseIf (v_sPath.ToUpper() = "CONSOLE") Then
                    m_oListener = New TextWriterTraceListener(Console.Out)

                ElseIf (ms_lstFileListener.Contains(v_sPath)) Then
                    ' A file that is already open can't be opened again, so its listener is shared.
                    m_oListener = ms_lstFileListener.Item(v_sPath)

                Else
                    ' The file is opened for appending, and one that can't be opened leaves the
                    ' listener Nothing. Paths are CList keys, so paths that differ only in case
                    ' share one listener.
                    Dim l_oStrmWriter As New StreamWriter(v_sPath, True)
                    m_oListener = New TextWriterTraceListener(l_oStrmWriter)
                    ms_lstFileListener.Add(m_oListener, v_sPath)

                End If
            Catch e As Exception
                m_oListener = Nothing
            End Try

        End Sub

        '***************************************
        '　デバッグ出力
        '***************************************

        Public Sub DmpFatal(ByVal v_oExcption As Exception, ByVal v_sMsg As String, ByVal v_oObj As Object)
            ' A message passes when the logger's level is at least the message's: at L3_TO_WARN,
            ' FATAL, ERROR and WARN are written, INFO, DEBUG and TRACE are not. Neither the
            ' exception nor the object, which supplies only the class column, may be Nothing.
            If (m_eLogLevel < CLogMgr.ELogLevel.L1_FATAL_ONLY) Then
                Return
            End If

            Dim l_sErrorMessage As String = v_sMsg & vbNewLine & v_oExcption.Message & vbNewLine & v_oExcption.StackTrace

            pDmpData("FATAL", v_oObj.GetType().ToString(), l_sErrorMessage)
        End Sub
        Public Sub DmpErr(ByVal v_oExcption As Exception, ByVal v_sMsg As String, ByVal v_oObj As Object)
            If (m_eLogLevel < CLogMgr.ELogLevel.L2_TO_ERROR) Then
                Return
            End If

            Dim l_sErrorMessage As String = v_sMsg & vbNewLine & v_oExcption.Message & vbNewLine & v_oExcption.StackTrace

            pDmpData("ERROR", v_oObj.GetType().ToString(), l_sErrorMessage)
        End Sub
        Public Sub DmpWarn(ByVal v_sMsg As String, ByVal v_oObj As Object)
            If (m_eLogLevel < CLogMgr.ELogLevel.L3_TO_WARN) Then
                Return
            End If

            pDmpData("WARN", v_oObj.GetType().ToString(), v_sMsg)
        End Sub
        Public Sub DmpInfo(ByVal v_sMsg As String, ByVal v_oObj As Object)
            If (m_eLogLevel < CLogMgr.ELogLevel.L4_TO_INFO) Then
                Return
            End If

            pDmpData("INFO", v_oObj.GetType().ToString(), v_sMsg)
        End Sub
        Public Sub DmpDebug(ByVal v_sMsg As String, ByVal v_oObj As Object)
            If (m_eLogLevel < CLogMgr.ELogLevel.L5_TO_DEBUG) Then
                Return
            End If

            pDmpData("DEBUG", v_oObj.GetType().ToString(), v_sMsg)
        End Sub
        Public Sub DmpTrace(ByVal v_eInout As CLogMgr.ETraceIO, ByVal v_oObj As Object)
            If (m_eLogLevel < CLogMgr.ELogLevel.L6_TO_TRACE) Then
                Return
            End If

            ' Unindenting before an OUT line and indenting after an IN line puts a call's IN and
            ' OUT lines at the same depth, with the lines between them one step deeper.
            If (v_eInout = CLogMgr.ETraceIO.TRACE_OUT) Then
                Trace.Unindent()
                ms_iIndentCnt -= 1
            End If

            pDmpData(v_eInout.ToString(), v_oObj.GetType().ToString(), "")

            If (v_eInout = CLogMgr.ETraceIO.TRACE_IN) Then
                Trace.Indent()
                ms_iIndentCnt += 1
            End If

        End Sub

        '***************************************
        '　子の追加
        '***************************************

        Public Function AddChild(ByVal v_sCategory As String) As CLogMgr.Logger

            ' The child copies the level, listener and path the parent has now, and later changes
            ' to the parent don't reach it. A category already in ChildList makes Add throw, so
            ' pMakeLogger checks Contains first.
            Dim l_oLogger As New CLogMgr.Logger(v_sCategory, m_eLogLevel)

            l_oLogger.m_eLogLevel = Me.m_eLogLevel
            l_oLogger.m_oListener = Me.m_oListener
            l_oLogger.m_sOutPath = Me.m_sOutPath
            l_oLogger.m_oParent = Me
            ChildList.Add(l_oLogger, l_oLogger.Category)

            Return l_oLogger
        End Function
        '***************************************
        '　コンストラクタ
        '***************************************
        Public Sub New(ByVal v_sCategory As String, ByVal v_eLevel As CLogMgr.ELogLevel)
            m_sCategory = v_sCategory
            m_eLogLevel = v_eLevel
        End Sub

        '***************************************
        '　内部関数
        '***************************************

        '//////////////////////////////////////////////////////////////////
        '　デバッグ出力本体
        '//////////////////////////////////////////////////////////////////
        Private Sub pDmpData(ByVal v_sTitle As String, ByVal v_sCls As String, ByVal v_sMsg As String)
            Try
                'メソッドの取得
                Dim l_sDtStr As String = Now.ToString()
                Dim l_sMethodName As String = pGetMethod()

                ' One line per message: title, class, calling method, message and local time,
                ' comma-separated.
                Dim l_sResult As String = "" & _
                      v_sTitle & "," & _
                      v_sCls & "," & _
                      l_sMethodName & "," & _
                      v_sMsg & "," & _
                      l_sDtStr

                ' The Trace listener list is global, so it is reset to this logger's listener
                ' before every write; otherwise earlier loggers' targets would also get the line.
                ' Flush writes each line out at once, and any failure is swallowed so logging
                ' never throws into the caller.
                Trace.Listeners.Clear()
                Trace.Listeners.Add(CType(m_oListener, System.Diagnostics.TraceListener))

                Trace.WriteLine(l_sResult)
                Trace.Flush()

            Catch ec As Exception
            End Try
        End Sub

        '黒魔術で呼び出しメソッドを取得する
        Private Function pGetMethod() As String
            Dim l_oStack As New StackTrace(False)

            ' Frame 0 is this method, 1 is pDmpData and 2 is the Dmp method, so 3 is the code that
            ' called the Dmp method; calling pDmpData from another depth names the wrong method.
            Dim l_oFrame As StackFrame = l_oStack.GetFrame(3)

            Dim l_oMthd As System.Reflection.MethodBase = l_oFrame.GetMethod()

            Return l_oMthd.ToString()
        End Function
    End Class

    Private Shared ms_lgrTopLogger As CLogMgr.Logger = Nothing
    '******************************************************
    '     Enum　出力レベル
    '******************************************************
    Public Enum ELogLevel
        ''' <summary>
        ''' Levels rise by one from 0, and the Dmp methods compare them as numbers; the LEVEL
        ''' setting is this number, e.g. "4" for L4_TO_INFO.
        ''' </summary>
        L0_NONE = 0
        L1_FATAL_ONLY
        L2_TO_ERROR
        L3_TO_WARN
        L4_TO_INFO
        L5_TO_DEBUG
        L6_TO_TRACE
        L7_ANY
    End Enum

    Public Enum ETraceIO
        TRACE_IN = 0
        TRACE_OUT
    End Enum


    '******************************************************
    '     ロガーマネージャ初期化関数
    '******************************************************
    Public Shared Sub Init(ByVal v_sConfPath As String)
        Dim l_oXml As New CXml()
        Dim l_ndRoot As CXml.NodeTree = l_oXml.LoadData(v_sConfPath)

        '全体設定の取得
        Dim l_ndTopNode As CXml.NodeGroup = CType(l_ndRoot.GetChildByKey("CATEGORY", "ALL"), CXml.NodeGroup)
        Dim l_lgrTopLogger As CLogMgr.Logger = New Logger("ALL", ELogLevel.L7_ANY)

        '上書き
        l_lgrTopLogger = New Logger("ALL", ELogLevel.L0_NONE)

        'ノードがない場合NONEでCreate
        If (IsNothing(l_ndTopNode)) Then
            ' With no ALL node, a new empty NodeGroup named ALL goes to pSetLoggerInfo instead, so
            ' the root is still configured.
            l_ndTopNode = New CXml.NodeGroup("ALL")
        End If

        '情報セット
        pSetLoggerInfo(l_lgrTopLogger, l_ndTopNode)

        '**************************************************
        'システムでTOP
        ms_lgrTopLogger = l_lgrTopLogger

        '子の生成
        With l_ndRoot.ChildNodes
            ' The root is already configured and stored, so the children made here start from its
            ' level and listener.
            For index As Integer = 0 To .Count - 1
                Dim l_oNode As CXml.NodeGroup = CType(.Item(index), CXml.NodeGroup)

                'Top以外
                If (l_oNode.GetChildVal("CATEGORY") <> "ALL") Then
                    pMakeLogger(l_lgrTopLogger, l_oNode)
                End If
            Next
        End With
    End Sub
    '******************************************************
    '     子ロガー生成
    '******************************************************
    Private Shared Sub pMakeLogger(ByVal v_lgrTop As CLogMgr.Logger, ByVal v_ndNode As CXml.NodeGroup)

        ' "DB.SQL" walks root, DB, then SQL, creating each missing step from its parent's current
        ' settings; only SQL gets the node's LEVEL and OUT_PATH. If DB.SQL has no OUT_PATH and
        ' comes before the DB node, SQL keeps the root's listener.
        Dim l_sStrs As String() = v_ndNode.GetChildVal("CATEGORY").Split(New Char() {"."c})

        Dim l_lgrMake As Logger = v_lgrTop
        Dim l_lgrNew As Logger = Nothing
        For Each l_sCtgry In l_sStrs

            If (l_lgrMake.ChildList.Contains(l_sCtgry)) Then
                l_lgrNew = CType(l_lgrMake.ChildList.Item(l_sCtgry), Logger)
            Else
                'なければ新規追加
                l_lgrNew = l_lgrMake.AddChild(l_sCtgry)
            End If

            l_lgrMake = l_lgrNew
        Next

        '要素の設定
        pSetLoggerInfo(l_lgrMake, v_ndNode)

    End Sub
    '******************************************************
    '    ロガーに情報セット
    '******************************************************
    Private Shared Sub pSetLoggerInfo(ByVal v_lgrLogger As CLogMgr.Logger, ByVal v_ndNode As CXml.NodeGroup)
        ' An empty LEVEL turns the logger off; otherwise the text goes through CInt, so a
        ' non-number throws out of Init.
        With v_ndNode
            'レベル
            If (.GetChildVal("LEVEL").Length() = 0) Then
                v_lgrLogger.LogLevel = CLogMgr.ELogLevel.L0_NONE
            Else
                v_lgrLogger.LogLevel = CInt(.GetChildVal("LEVEL"))
            End If
            ' An empty OUT_PATH takes the parent's listener, as in SetOutPath.
            v_lgrLogger.SetOutPath(.GetChildVal("OUT_PATH"))

        End With
    End Sub

    '******************************************************
    '     ロガーマネージャ終端関数
    '******************************************************
    Public Shared Sub Term()
    End Sub

    '******************************************************
    '     インスタンス取得
    '******************************************************
    Public Shared Function GetLogger(ByVal v_sCategory As String) As CLogMgr.Logger
        'ノードがない場合作成
        If (IsNothing(ms_lgrTopLogger)) Then
            ' The first call with no earlier Init initializes from an empty path.
            Init("")
        End If

        'パースして目的のノード検索
        Dim l_sStrs As String() = v_sCategory.Split(New Char() {"."c})

        Dim l_lgrSearch As Logger = ms_lgrTopLogger
        ' Stops at the first missing step and returns the deepest logger found: with only DB
        ' configured, "DB.SQL.X" gives DB and "Other" gives the root. Matching ignores case, as
        ' CList keys do.
        For Each l_sCtgry In l_sStrs

            'なければTOPを返す
            If (Not l_lgrSearch.ChildList.Contains(l_sCtgry)) Then Exit For

            l_lgrSearch = CType(l_lgrSearch.ChildList.Item(l_sCtgry), Logger)

        Next

        'なければTOP
        GetLogger = l_lgrSearch

    End Function

End Class
