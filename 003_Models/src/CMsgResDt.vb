''' <summary>
'''     データで使用するコメント文字列定義クラス
''' </summary>
Public Class CMsgResDt
    Inherits CComResBase

    ''' <summary>
    ''' Shared single instance. Inst or InitRes can create it; each checks for Nothing first, so
    ''' Init runs only once.
    ''' </summary>
    Private Shared m_oRes As CMsgResDt

    Public Shared ReadOnly Property Inst() As CMsgResDt
        Get
            If IsNothing( m_oRes ) Then
                m_oRes = New CMsgResDt()
                ' Init from the base class runs right after construction, before the instance is
                ' returned to any caller.
                m_oRes.Init()
            End If

            Return m_oRes
        End Get
    End Property

    Public Shared ReadOnly Property GROUP_DATA_CANNOT_DEL() As String
        Get
            ' Shared, but it reads m_oRes without creating it. Inst or InitRes must already have
            ' run, or m_oRes is Nothing and the access throws NullReferenceException. The same
            ' holds for NOTE_FOR_OUTPUT_FUNC and PF_SELECTED_ON_NOPF. pLang 0 selects the Japanese
            ' text and 1 the English.
            Return m_oRes.m_saGroupDataCannotDel( m_oRes.pLang )
        End Get
    End Property

    Private m_saGroupDataCannotDel As String() = New String() { _
        "グループ内データは1件以上必要です。", _
        "Count of data in group must be more than one." _
    }

    Public Shared ReadOnly Property NOTE_FOR_OUTPUT_FUNC() As String
        Get
            Return m_oRes.m_saNoteForOutputFunc( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' Each language entry is two lines joined by CrLf. The doubled quotes become literal quotation
    ''' marks around value in the returned text.
    ''' </summary>
    Private m_saNoteForOutputFunc As String() = New String() { _
        "※シンボルが出力関数の場合、引数に""value""という文字列を指定してください。" & ControlChars.CrLf & _
        "例) Func( value )", _
        "# Symbol needs ""value"" as an argument if it is output function." & ControlChars.CrLf & _
        "e.g.) Func( value )" _
    }

    Public Shared ReadOnly Property PF_SELECTED_ON_NOPF() As String
        Get
            Return m_oRes.m_saPfSelectedOnNoPf( m_oRes.pLang )
        End Get
    End Property

    Private m_saPfSelectedOnNoPf As String() = New String() { _
        "このモードではプラットフォームモデル要素は選択できません。", _
        "Could not select Platform Model element in this mode." _
    }

#Region "ToolTip"
    Public Function TOOL_TIP_INC_ADD() As String
        ' The tool-tip and label accessors from here on are instance functions, not shared
        ' properties. They are reached through Inst, which ensures m_oRes exists, yet they still
        ' read m_oRes rather than Me.
        Return m_oRes.m_saToolTipIncAdd( m_oRes.pLang )
    End Function

    ''' <summary>
    ''' The Japanese entry breaks into two lines with CrLf, while the English entry stays on one
    ''' line.
    ''' </summary>
    Private m_saToolTipIncAdd As String() = New String() { _
        "ヘッダファイルを追加します。" & ControlChars.CrLf & _
        "ユーザ定義のシンボルを設定する場合は定義済みのヘッダファイルを追加してください。", _
        "Add header file. If using a user defined symbol, add a header file." _
    }

    Public Function TOOL_TIP_CNST_SEARCH() As String
        Return m_oRes.m_saToolTipCnstSearch( m_oRes.pLang )
    End Function

    Private m_saToolTipCnstSearch As String() = New String() { _
        "値グループを検索します", _
        "Search Value Group" _
    }

    Public Function TOOL_TIP_CNST_NEW() As String
        Return m_oRes.m_saToolTipCnstNew( m_oRes.pLang )
    End Function

    Private m_saToolTipCnstNew As String() = New String() { _
        "新規の値グループを作成します", _
        "Make new Value Group" _
    }
#End Region

    ''' <summary>
    '''     必要なヘッダファイル 
    ''' </summary>
    Public Function REQ_HEADER_FILES() As String
        ' Same lookup as the rest: the array element at pLang of the shared instance, for example
        ' pLang 1 gives "Required header files".
        Return m_oRes.m_saReqHeaderFiles( m_oRes.pLang )
    End Function

    Private m_saReqHeaderFiles As String() = New String() { _
        "必要なヘッダファイル", _
        "Required header files" _
    }

    ''' <summary>
    '''     発行イベント選択 
    ''' </summary>
    Public Function SELECT_RAISE_EVNT() As String
        Return m_oRes.m_saSelectRaiseEvnt( m_oRes.pLang )
    End Function

    Private m_saSelectRaiseEvnt As String() = New String() { _
        "発行イベント選択", _
        "Select Event to raise" _
    }

    ''' <summary>
    '''     チェック/クリアイベント選択 
    ''' </summary>
    Public Function SELECT_CHK_AND_CLR_EVNT() As String
        Return m_oRes.m_saSelectChkAndClrEvnt( m_oRes.pLang )
    End Function

    Private m_saSelectChkAndClrEvnt As String() = New String() { _
        "チェック/クリアイベント選択", _
        "Select Check/Clear Event" _
    }

    ''' <summary>
    '''     値の自動設定 
    ''' </summary>
    Public Function AUTO_VALUE() As String
        Return m_oRes.m_saAutoValue( m_oRes.pLang )
    End Function

    Private m_saAutoValue As String() = New String() { _
    "値の自動設定", _
    "Auto value" _
    }

    ''' <summary>
    '''     シンボル定義方法
    ''' </summary>
    Public Function SYMBOL_DEF() As String
        Return m_oRes.m_saSymbolDef( m_oRes.pLang )
    End Function

    Private m_saSymbolDef As String() = New String() { _
        "シンボル定義方法", _
        "Definition of symbol" _
    }

    ''' <summary>
    '''     プラットフォームモデル定義
    ''' </summary>
    Public Function PF_MDL_DEF() As String
        Return m_oRes.m_saPfMdlDef( m_oRes.pLang )
    End Function

    Private m_saPfMdlDef As String() = New String() { _
        "プラットフォームモデル定義", _
        "Platform Model-defined" _
    }

    ''' <summary>
    '''     内部定義
    ''' </summary>
    Public Function INTR_DEF() As String
        Return m_oRes.m_saIntrDef( m_oRes.pLang )
    End Function

    Private m_saIntrDef As String() = New String() { _
        "内部定義", _
        "Internal-defined" _
    }

    ''' <summary>
    '''     ユーザ定義
    ''' </summary>
    Public Function USER_DEF() As String
        Return m_oRes.m_saUserDef( m_oRes.pLang )
    End Function

    Private m_saUserDef As String() = New String() { _
        "ユーザ定義", _
        "User-defined" _
    }

    ''' <summary>
    ''' A second creation path besides Inst. Whichever runs first builds the instance and calls
    ''' Init, and the other then finds m_oRes set.
    ''' </summary>
    Public Shared Sub InitRes()
        If IsNothing( m_oRes ) Then
            m_oRes = New CMsgResDt()
            m_oRes.Init()
        End If
    End Sub
    ''' <summary>
    ''' Private, so instances come only from Inst or InitRes.
    ''' </summary>
    Private Sub New()

    End Sub
End Class
