' Provides the words and phrases used as labels in generated code. Each entry is a two-element
' array, Japanese first and English second. Inst creates one shared instance on first read and
' runs Init from the base class. Every accessor is an instance function that reads its array
' through the shared m_oRes, not Me, and indexes it with that instance's pLang. So whichever
' instance a caller holds, the text comes from the shared one, and m_oRes must already exist.
Imports Models.CodeGen

Namespace CodeGen
''' <summary>
'''     コード生成で使われる単語を定義します
''' </summary>
Public Class CWordRes
    Inherits CComResBase

    ''' <summary>
    ''' Shared instance that every accessor reads through. Inst fills it when it is Nothing.
    ''' </summary>
    Private Shared m_oRes As CWordRes

    Public Shared ReadOnly Property Inst() As CWordRes
        Get
            If IsNothing( m_oRes ) Then
                m_oRes = New CWordRes()
                ' Init runs once, on the instance just created, before any accessor can read pLang
                ' from it.
                m_oRes.Init()
            End If

            Return m_oRes
        End Get
    End Property

    ''' <summary>
    '''     メイン
    ''' </summary>
    Public Function MAIN() As String
        ' Indexes with pLang of the shared instance. pLang 0 returns "メイン" and 1 returns "Main";
        ' any other value throws IndexOutOfRangeException. The accessors below all work the same
        ' way.
        Return m_oRes.m_saMain( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     メイン関数
    ''' </summary>
    Public Function MAIN_FUNC() As String
        Return m_oRes.m_saMainFunc( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     セットアップ関数
    ''' </summary>
    Public Function FUNC_SETUP() As String
        Return m_oRes.m_saFuncSetup( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     ループ関数
    ''' </summary>
    Public Function FUNC_LOOP() As String
        Return m_oRes.m_saFuncLoop( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     マウスイベント関数
    ''' </summary>
    Public Function FUNC_MOUSE() As String
        Return m_oRes.m_saFuncMouse( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     キーイベント関数
    ''' </summary>
    Public Function FUNC_KEY() As String
        Return m_oRes.m_saFuncKey( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     システム初期化処理
    ''' </summary>
    Public Function SYS_INIT() As String
        Return m_oRes.m_saSysInit( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     プラットフォーム初期化処理
    ''' </summary>
    Public Function PF_INIT() As String
        Return m_oRes.m_saPfInit( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     ポート初期化処理
    ''' </summary>
    Public Function PORT_INIT() As String
        Return m_oRes.m_saPortInit( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     メイン処理
    ''' </summary>
    Public Function MAIN_OPRT() As String
        Return m_oRes.m_saMainOprt( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     アイドル処理
    ''' </summary>
    Public Function IDLE_OPRT() As String
        ' IDLE_OPRT reads m_saIdleprocessing; the accessor and field names do not match.
        Return m_oRes.m_saIdleprocessing( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     メインループ
    ''' </summary>
    Public Function MAIN_LOOP() As String
        Return m_oRes.m_saMainLoop( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     データマッピング
    ''' </summary>
    Public Function DT_MAPPING() As String
        Return m_oRes.m_saDtMapping( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     ポートマッピング
    ''' </summary>
    Public Function PORT_MAPPING() As String
        Return m_oRes.m_saPortMapping( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     データ宣言
    ''' </summary>
    Public Function DT_DECLARE() As String
        ' DT_DECLARE reads the field as it is spelled, m_saDtDelare.
        Return m_oRes.m_saDtDelare( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     状態変数宣言
    ''' </summary>
    Public Function STD_STATE_DECLARE() As String
        Return m_oRes.m_saStdStateDeclare( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     状態値定義
    ''' </summary>
    Public Function STD_STATE_DEF() As String
        Return m_oRes.m_saStdStateDef( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     ディレイカウンタ
    ''' </summary>
    Public Function DELAY_COUNTER() As String
        Return m_oRes.m_saDelayCounter( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     分周カウンタ
    ''' </summary>
    Public Function TASK_FREQ_COUNTER() As String
        ' TASK_FREQ_COUNTER reads m_saTaskFreqCounter, whose English entry is "Frequency Divider
        ' Counter".
        Return m_oRes.m_saTaskFreqCounter( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     コピーシンボル名
    ''' </summary>
    Public Function COPIED_SYMBOL_NM() As String
        ' COPIED_SYMBOL_NM reads m_saCopySymbolNm.
        Return m_oRes.m_saCopySymbolNm( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     イベント状態
    ''' </summary>
    Public Function EVENT_STAT() As String
        Return m_oRes.m_saEventStat( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     起動フラグ
    ''' </summary>
    Public Function INVOKE_FLG() As String
        Return m_oRes.m_saInvokeFlg( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     補足
    ''' </summary>
    Public Function DSCN_SUB() As String
        ' Reads m_saDscnSub through the shared instance, like the accessors above.
        Return m_oRes.m_saDscnSub( m_oRes.pLang )
    End Function

    ''' <summary>
    '''     初期化処理
    ''' </summary>
    Private Const INIT_PRC_JP As String = "初期化処理"

    ''' <summary>
    '''     初期化処理
    ''' </summary>
    Private Const INIT_PRC_EN As String = "initialization process"

    ''' <summary>
    '''     関数宣言
    ''' </summary>
    Private Const FUNC_DECLARE_JP As String = "関数宣言"

    ''' <summary>
    '''     関数宣言
    ''' </summary>
    Private Const FUNC_DECLARE_EN As String = "Function Delaration"

    ''' <summary>
    '''     変数宣言
    ''' </summary>
    Private Const VAR_DECLARE_JP As String = "変数宣言"

    ''' <summary>
    '''     変数宣言
    ''' </summary>
    Private Const VAR_DECLARE_EN As String = "Variable Delaration"

#Region "単語定義"
    ''' <summary>
    ''' Declared with As String(). The fields below put the parentheses after the name instead,
    ''' which gives the same String array type.
    ''' </summary>
    Private m_saMain As String() = New String() { _
    "メイン", "Main" _
    }

    ''' <summary>
    '''     メイン関数
    ''' </summary>
    Private m_saMainFunc() As String = New String() { _
    "メイン関数", "Main Function" _
    }

    ''' <summary>
    '''     セットアップ関数
    ''' </summary>
    Private m_saFuncSetup() As String = New String() { _
    "セットアップ関数", "Setup Function" _
    }

    ''' <summary>
    '''     ループ関数
    ''' </summary>
    Private m_saFuncLoop() As String = New String() { _
    "ループ関数", "Loop Function" _
    }

    ''' <summary>
    '''     マウスイベント関数
    ''' </summary>
    Private m_saFuncMouse() As String = New String() { _
    "マウスイベント関数", "Mouse Event Function" _
    }

    ''' <summary>
    '''     キーイベント関数
    ''' </summary>
    Private m_saFuncKey() As String = New String() { _
    "キーイベント関数", "Key Event Function" _
    }

    ''' <summary>
    '''     システム初期化処理
    ''' </summary>
    Private m_saSysInit() As String = New String() { _
    "システム初期化処理", "System initialization process" _
    }

    ''' <summary>
    '''     プラットフォーム初期化処理
    ''' </summary>
    Private m_saPfInit() As String = New String() { _
    "プラットフォーム初期化処理", "Platform initialization process" _
    }

    ''' <summary>
    '''     ポート初期化処理
    ''' </summary>
    Private m_saPortInit() As String = New String() { _
    "ポート初期化処理", "Port initialization process" _
    }

    ''' <summary>
    '''     メイン処理
    ''' </summary>
    Private m_saMainOprt() As String = New String() { _
    "メイン処理", "Main process" _
    }

    ''' <summary>
    '''     アイドル処理
    ''' </summary>
    Private m_saIdleprocessing() As String = New String() { _
    "アイドル処理", "Idle process" _
    }

    ''' <summary>
    '''     メインループ
    ''' </summary>
    Private m_saMainLoop() As String = New String() { _
    "メインループ", "Main Loop" _
    }

    ''' <summary>
    '''     データマッピング
    ''' </summary>
    Private m_saDtMapping() As String = New String() { _
    "データマッピング", "Data Mapping" _
    }

    ''' <summary>
    '''     ポートマッピング
    ''' </summary>
    Private m_saPortMapping() As String = New String() { _
    "ポートマッピング", "Port Mapping" _
    }

    ''' <summary>
    '''     データ宣言
    ''' </summary>
    Private m_saDtDelare() As String = New String() { _
    "データ宣言", "Data Delaration" _
    }

    ''' <summary>
    '''     状態変数宣言
    ''' </summary>
    Private m_saStdStateDeclare() As String = New String() { _
    "状態変数宣言", "State  Variable Delaration" _
    }

    ''' <summary>
    '''     状態値定義
    ''' </summary>
    Private m_saStdStateDef() As String = New String() { _
    "状態値定義", "State Value Definition" _
    }

    ''' <summary>
    '''     ディレイカウンタ
    ''' </summary>
    Private m_saDelayCounter() As String = New String() { _
    "ディレイカウンタ", "Delay Counter" _
    }

    ''' <summary>
    '''     分周カウンタ
    ''' </summary>
    Private m_saTaskFreqCounter() As String = New String() { _
    "分周カウンタ", "Frequency Divider Counter" _
    }

    ''' <summary>
    ''' The final element has no trailing underscore. Implicit line continuation allows the closing
    ''' brace on the next line; the same applies to the two arrays that follow.
    ''' </summary>
    Private m_saCopySymbolNm() As String = New String() { _
        "コピーシンボル名", "Copied Symbol Name"
    }

    Private m_saEventStat() As String = New String() { _
        "イベント状態", "Event State"
    }

    Private m_saInvokeFlg() As String = New String() { _
        "起動フラグ", "Invocation Flag"
    }

    ''' <summary>
    ''' The Japanese entry contains internal spaces, and they are returned exactly as written.
    ''' </summary>
    Private m_saDscnSub() As String = New String() { _
    "補  足", "Additional Description" _
    }
#End Region
End Class
End Namespace
