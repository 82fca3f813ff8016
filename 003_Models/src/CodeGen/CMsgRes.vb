' Supplies messages and comment labels used during code generation, each stored as a
' Japanese/English pair and chosen by the pLang index from the base class. Inst builds the single
' instance on first read and runs Init; there is no separate InitRes here. The shared properties
' are check and error messages, and the instance properties are labels. Every accessor reaches its
' array through Inst, so any of them can be read first.
Namespace CodeGen
''' <summary>
'''     コード生成用メッセージ文字列定義クラス
''' </summary>
''' <remarks>
'''     複数言語対応
''' </remarks>
Public Class CMsgRes
    Inherits CComResBase

    ''' <summary>
    ''' The single instance. Only Inst creates it, because the constructor is private.
    ''' </summary>
    Private Shared m_oRes As CMsgRes

    Public Shared ReadOnly Property Inst() As CMsgRes
        Get
            ' On first read the instance is built and Init runs before the instance is returned.
            ' Later reads return it directly.
            If IsNothing( m_oRes ) Then
                m_oRes = New CMsgRes
                m_oRes.Init()
            End If

            Return m_oRes
        End Get
    End Property

    Public Shared ReadOnly Property NO_SYMBOL_TASK() As String
        Get
            ' The array expression Inst.m_saNoSymbolTask is evaluated before the index, so m_oRes
            ' exists by the time m_oRes.pLang is read. That is why these shared properties need no
            ' prior initialization call.
            Return Inst.m_saNoSymbolTask( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    '''     No symbol has been defined for the inter-task data for the copy. 
    ''' </summary>
    Private m_saNoSymbolTask As String() = New String() { _
        "ユーザ定義のタスク間データは、コピーデータ用のシンボル名が必要です。", _
        "The user defined inter-task data needs a symbol name of the copied data." _
    }

    Public Shared ReadOnly Property SYS_ERR() As String
        Get
            ' pLang 0 returns the two-line Japanese text and 1 the two-line English text. Any
            ' other value throws IndexOutOfRangeException.
            Return Inst.m_saSysErr( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' The Japanese entry is split with CrLf. The English entry is built from several literals
    ''' joined with +, including one CrLf, so it also has two lines.
    ''' </summary>
    Private m_saSysErr As String() = New String() { _
    "システムエラー：プロジェクトファイルを開き直して、再度ソース生成を実行して下さい。" + ControlChars.CrLf + _
        "それでも改善されない場合はサポートに連絡して下さい。", _
        "System Error : Open the project file again, and executethe" + _
        " source generation again." + ControlChars.CrLf + _
        "Please contact the support when it is not still improved." _
    }

    ''' <summary>
    ''' Instance property, so callers write CMsgRes.Inst.COPY_VAR_NOTIFY. It still goes through Inst
    ''' inside, so it reads the same shared arrays.
    ''' </summary>
    Public ReadOnly Property COPY_VAR_NOTIFY() As String
        Get
            Return Inst.m_saCopyVarNotify( m_oRes.pLang )
        End Get
    End Property

    Private m_saCopyVarNotify As String() = New String() { _
        "通知用コピー変数", _
        "Copied variable for notification" _
    }

    Public ReadOnly Property COPY_VAR_FOR_SELF_TASK() As String
        Get
            Return Inst.m_saCopyVarForSelfTask( m_oRes.pLang )
        End Get
    End Property

    Private m_saCopyVarForSelfTask As String() = New String() { _
        "自タスク用コピー変数", _
        "Copied variable for destination task" _
    }

    Public ReadOnly Property COPY_VAR_ORIGIN_NOTIFY_TASK() As String
        Get
            Return Inst.m_saCopyVarOriginNotifyTask( m_oRes.pLang )
        End Get
    End Property

    Private m_saCopyVarOriginNotifyTask As String() = New String() { _
        "通知元タスクコピー変数", _
        "Copied variable for source task" _
    }

    Public ReadOnly Property RECEIVED_INTER_TASK_DT() As String
        Get
            ' The property name says RECEIVED, but the field it reads is m_saReceivingInterTaskDt.
            Return Inst.m_saReceivingInterTaskDt( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' The last element has no trailing underscore. Implicit line continuation lets the closing
    ''' brace sit on the next line.
    ''' </summary>
    Private m_saReceivingInterTaskDt As String() = New String() { _
        "タスク間データの受信", _
        "Receiving of Inter-task Data"
    }

    Public ReadOnly Property SEND_INTER_TASK_DT() As String
        Get
            Return Inst.m_saSendInterTaskDt( m_oRes.pLang )
        End Get
    End Property

    Private m_saSendInterTaskDt As String() = New String() { _
        "タスク間データの送信", _
        "Sending of Inter-task Data"
    }

    Public ReadOnly Property CALL_PROC_FNC() As String
        Get
            ' CALL_PROC_FNC reads m_saCallProcFunc; the property and field names differ.
            Return Inst.m_saCallProcFunc( m_oRes.pLang )
        End Get
    End Property

    Private m_saCallProcFunc As String() = New String() { _
        "プロセス関数の呼出", _
        "Process function call"
    }

    Public ReadOnly Property EVNT_TABLE() As String
        Get
            Return Inst.m_saEvntTable( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' The English entry ends with a space, and that space is part of the returned text.
    ''' </summary>
    Private m_saEvntTable As String() = New String() { _
        "イベントテーブル", _
        "Event Table "
    }

    Public ReadOnly Property ELM_CNT_OF_EVNT_ARRY() As String
        Get
            ' ELM_CNT_OF_EVNT_ARRY reads m_saElmCntForEvntArry.
            Return Inst.m_saElmCntForEvntArry( m_oRes.pLang )
        End Get
    End Property

    Private m_saElmCntForEvntArry As String() = New String() { _
        "イベント配列の要素数", _
        "Element count for Event array "
    }

    Public ReadOnly Property EVNT_ARRY_USE_ORIG_NOTIFY() As String
        Get
            Return Inst.m_saEvntArryUseOrigNotify( m_oRes.pLang )
        End Get
    End Property

    Private m_saEvntArryUseOrigNotify As String() = New String() { _
        "通知元使用のイベント配列", _
        "Event array for source Task"
    }

    Public ReadOnly Property EVNT_ARRY_FOR_NOTIFY_TASK() As String
        Get
            Return Inst.m_saEvntArryForNotifyTask( m_oRes.pLang )
        End Get
    End Property

    Private m_saEvntArryForNotifyTask As String() = New String() { _
        "通知用イベント配列", _
        "Event array for notification"
    }

    Public ReadOnly Property EVNT_ARRY_FOR_SELF_TASK() As String
        Get
            Return Inst.m_saEvntArryForSelfTask( m_oRes.pLang )
        End Get
    End Property

    Private m_saEvntArryForSelfTask As String() = New String() { _
        "自タスク用イベント配列", _
        "Event array for destination task"
    }

    ''' <summary>
    ''' There are four shared messages about external data: input data linked as output, input data
    ''' with no user, output data linked as input, and output data with no producer.
    ''' </summary>
    Public Shared ReadOnly Property EXT_INPUT_DT_OUTPUT_FROM_PRC() As String
        Get
            Return Inst.m_saExtInputDtOutputFromPrc( m_oRes.pLang )
        End Get
    End Property

    Private m_saExtInputDtOutputFromPrc As String() = New String() { _
        "外部入力データがプロセスから出力されています。", _
        "This external input data is linked to a process as output." _
    }

    Public Shared ReadOnly Property NO_USE_EXT_INPUT_DT() As String
        Get
            Return Inst.m_saNoUseExtInputDt( m_oRes.pLang )
        End Get
    End Property

    Private m_saNoUseExtInputDt As String() = New String() { _
        "外部入力データを使用するプロセスがありません。", _
        "This external input data is not linked to a process." _
        }

    Public Shared ReadOnly Property EXT_OUTPUT_DT_INPUT_TO_PRC() As String
        Get
            Return Inst.m_saExtOutputDtInputToPrc( m_oRes.pLang )
        End Get
    End Property

    Private m_saExtOutputDtInputToPrc As String() = New String() { _
        "外部出力データに使用プロセスが設定されています。", _
        "This external output data is linked to a process as input." _
    }

    Public Shared ReadOnly Property NO_USE_EXT_OUTPUT_DT() As String
        Get
            Return Inst.m_saNoUseExtOutputDt( m_oRes.pLang )
        End Get
    End Property

    Private m_saNoUseExtOutputDt As String() = New String() { _
        "外部出力データを出力するプロセスがありません。", _
        "This external output data is not linked to a process." _
    }

    Public Shared ReadOnly Property NO_OUTPUT_PROC() As String
        Get
            Return Inst.m_saNoOutPutPrc( m_oRes.pLang )
        End Get
    End Property

    Private m_saNoOutPutPrc As String() = New String() { _
        "@1を出力するプロセスがありません。", _
        "There is no process that outputs @1." _
    }

    Public Shared ReadOnly Property NO_USED_PROC() As String
        Get
            Return Inst.m_saNoUsedProc( m_oRes.pLang )
        End Get
    End Property

    Private m_saNoUsedProc As String() = New String() { _
        "@1を使用するプロセスがありません。", _
        "There is no process that uses @1." _
    }

    ''' <summary>
    '''     コンストラクタ
    ''' </summary>
    Private Sub New()

    End Sub
End Class
End Namespace
