Namespace Mdl
'-------------------------------------------------------------------------------
'	クラス：ソース生成メッセージリソース
'-------------------------------------------------------------------------------
Public Class CCodeGenMsgRes
	Inherits CComResBase
'インスタンス変数
	Private Shared m_oRes As CCodeGenMsgRes

'キャプション一覧
'	誤りメッセージ
	Private m_saNoLogicInProc()							As String
	''' <summary>
	''' Each message array holds one entry per language, Japanese first and English second. All
	''' arrays must keep this order and length, because one pLang index serves them all.
	''' </summary>
	Private m_saNoDataInProc()							As String
	''' <summary>
	''' From here on, each field holds one message as a two-entry array: the constructor fills it
	''' and a shared property of matching name reads it.
	''' </summary>
	Private m_saStdNoTransState()						As String
	Private m_saStdNoTransLink()						As String
	Private m_saStdIllegalTrans()						As String
	Private m_saStdNoOrigin()							As String
	Private m_saInprcStdNoOrigin()						As String
	Private m_saInputOriginAndOutputEndPnt()			As String
	Private m_saTooManyTransFromOrigin()				As String
	Private m_saTooManyOrigin()							As String
	Private m_saIllegalEndPnt()							As String
	''' <summary>
	''' The field name is spelled m_saNoTimngTask, and the property NO_TIMING_TASK reads it, so a
	''' search by the property name will not find the field.
	''' </summary>
	Private m_saNoTimngTask()							As String
	Private m_saNoSymbolTask()							As String
	Private m_saNoSymbolDt()							As String
	Private m_saNoDtDefval()							As String
	Private m_saInvalidFunc()							As String
	Private m_saSysErr()								As String

'プロパティ

'リソース
	Public Shared ReadOnly Property Inst() As CCodeGenMsgRes
		Get
			' The instance is built on first access. Init runs once, after the constructor has
			' filled every message array.
			If IsNothing(m_oRes) = True Then
				'インスタンスの作成
				m_oRes = New CCodeGenMsgRes
			'	リソースの作成
				m_oRes.Init()
			End If

			' Later calls skip the If block and return this same object, so the constructor and
			' Init run only the first time.
			Return m_oRes
		End Get
	End Property

'   誤りメッセージ
    Public Shared ReadOnly Property NO_LOGIC_IN_PROC() As String
        Get
            ' Inst is read before m_oRes, so the instance exists here. pLang indexes each
            ' two-entry array: 0 gives the Japanese text, 1 the English. Any other value throws
            ' IndexOutOfRangeException.
            Return Inst.m_saNoLogicInProc(m_oRes.pLang)
        End Get
    End Property

	''' <summary>
	''' Every remaining property follows the NO_LOGIC_IN_PROC pattern. It reads the matching array
	''' at the index given by pLang.
	''' </summary>
	Public Shared ReadOnly Property NO_DATA_IN_PROC() As String
        Get
            ' pLang is read again on each call and no string is cached. A change to the language
            ' value therefore shows up on the next property read.
            Return Inst.m_saNoDataInProc(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property STD_NO_TRANS_STATE() As String
        Get
            Return Inst.m_saStdNoTransState(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property STD_NO_TRANS_LINK() As String
        Get
            Return Inst.m_saStdNoTransLink(m_oRes.pLang)
        End Get
    End Property

	''' <summary>
	''' This property reads m_saStdIllegalTrans even though its name lacks the STD_ prefix.
	''' </summary>
	Public Shared ReadOnly Property ILLEGAL_TRANS() As String
        Get
            Return Inst.m_saStdIllegalTrans(m_oRes.pLang)
        End Get
    End Property

	''' <summary>
	''' STD_NO_ORIGIN and INPRC_STD_NO_ORIGIN differ only in their text. The second names a nested
	''' STD, the first a top-level STD.
	''' </summary>
	Public Shared ReadOnly Property STD_NO_ORIGIN() As String
        Get
            Return Inst.m_saStdNoOrigin(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property INPRC_STD_NO_ORIGIN() As String
        Get
            Return Inst.m_saInprcStdNoOrigin(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property INPUT_ORIGIN_AND_OUTPUT_END_PNT() As String
        Get
            Return Inst.m_saInputOriginAndOutputEndPnt(m_oRes.pLang)
        End Get
    End Property

	''' <summary>
	''' TOO_MANY_TRANS_FROM_ORIGIN covers several transitions leaving one origin state.
	''' TOO_MANY_ORIGIN, below, covers more than one origin state.
	''' </summary>
	Public Shared ReadOnly Property TOO_MANY_TRANS_FROM_ORIGIN() As String
        Get
            Return Inst.m_saTooManyTransFromOrigin(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property TOO_MANY_ORIGIN() As String
        Get
            Return Inst.m_saTooManyOrigin(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property ILLEGAL_END_PNT() As String
        Get
            Return Inst.m_saIllegalEndPnt(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property NO_TIMING_TASK() As String
        Get
            Return Inst.m_saNoTimngTask(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property NO_SYMBOL_TASK() As String
        Get
            Return Inst.m_saNoSymbolTask(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property NO_SYMBOL_DT() As String
        Get
            Return Inst.m_saNoSymbolDt(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property NO_DT_DEFVAL() As String
        Get
            Return Inst.m_saNoDtDefval(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property INVALID_FUNC() As String
        Get
            ' The text comes back with @1 still in it. For example, a caller with English selected
            ' gets "Invalid Function : @1." and has to substitute the function itself.
            Return Inst.m_saInvalidFunc(m_oRes.pLang)
        End Get
    End Property

	Public Shared ReadOnly Property SYS_ERR() As String
        Get
            ' The returned string contains a vbCrLf, so where it is shown it takes two lines.
            Return Inst.m_saSysErr(m_oRes.pLang)
        End Get
    End Property

'コンストラクタ
    Private Sub New()
        'キャプションの作成
'       誤りメッセージ
		m_saNoLogicInProc = New String(){ _
										"プロセスにロジックが割り当てられていません。", _
										"No logic in process." _
									}

		' Each array literal lists the Japanese text first and the English second. To add a
		' message, add a field, a property and an array in that order with both entries. A
		' one-entry array would throw IndexOutOfRangeException only once English is selected.
		m_saNoDataInProc = New String(){ _
								"プロセスに入出力データがありません。", _
								"No data in process." _
							}

		m_saStdNoTransState = New String(){ _
									"遷移されない状態があります。", _
									"No transition in state." _
								}

		m_saStdNoTransLink = New String(){ _
										"状態遷移がリンクされていません。", _
										"No link transition." _
									}

		m_saStdIllegalTrans = New String(){ _
									"状態遷移が不正です。", _
									"Illegal transition." _
								}

		m_saStdNoOrigin = New String(){ _
								"STDに始点がありません。", _
								"No origin state in STD." _
							}

		m_saInprcStdNoOrigin = New String(){ _
										"入れ子のSTDに始点がありません。", _
										"No origin state in nested STD." _
									}

		' This is the only message here that covers origin and end-point states together. It says
		' that each may carry a transition in one direction only.
		m_saInputOriginAndOutputEndPnt = New String(){ _
														"始点、終点は、1方向だけの状態遷移のみ設定可能です。", _
														"Origin / end point state can have only one direction transition." _
													}

		m_saTooManyTransFromOrigin = New String(){ _
												"始点からの遷移が複数存在しています。", _
												"Too many transtions exist from origin state." _
											}

		m_saTooManyOrigin = New String(){ _
												"始点が複数存在しています。", _
												"Too many origin states exist." _
											}

		m_saIllegalEndPnt = New String(){ _
									"終点への状態遷移が不正です。", _
									"Illegal transition to a end point state." _
								}

		' The English text says the task timing "has been cleared". The property NO_TIMING_TASK
		' returns this text.
		m_saNoTimngTask = New String(){ _
										"タスクの起動タイミングがクリアされています。", _
										"Timing of Task has been cleared." _
									}

		' This text concerns user-defined inter-task data that lacks a symbol name for its copied
		' data. The next array covers a missing symbol name on ordinary data.
		m_saNoSymbolTask = New String(){ _
										"ユーザ定義のタスク間データは、コピーデータ用のシンボル名が必要です。", _
										"The user defined inter-task data needs a symbol name of the copied data." _
									}

		m_saNoSymbolDt = New String(){ _
											"データのシンボル名が設定されていません。", _
											"No symbol name for data." _
										}

		' This array is the last one filled before the @1 and system-error messages. Those two are
		' the only entries that are not single-line fixed text.
		m_saNoDtDefval = New String(){ _
									"データの初期値が設定されていません。", _
									"No default value for data. " _
								}

		' Both languages keep the @1 placeholder. The text is returned as is, with no substitution
		' here.
		m_saInvalidFunc = New String(){ _
									"関数が不正です。 : @1", _
									"Invalid Function : @1." _
								}

		' vbCrLf splits each language's system error into two lines.
		m_saSysErr = New String(){ _
							"システムエラー：プロジェクトファイルを開き直して、再度ソース生成を実行して下さい。" & vbCrLf & _
							"それでも改善されない場合はサポートに連絡して下さい。", _
							"System Error : Open the project file again, and executethe source generation again." & vbCrLf & _
							"Please contact the support when it is not still improved." _
						}


	End Sub
End Class
End Namespace
