''' <summary>
'''     メッセージ用文字列定義クラス( Worker用 )
''' </summary>
Public Class CMsgResWorker
    Inherits CComResBase

    ''' <summary>
    ''' Shared single instance. Inst and InitRes both create it only when it is Nothing, and both
    ''' run Init once.
    ''' </summary>
    Private Shared m_oRes As CMsgResWorker

    Public Shared ReadOnly Property Inst() As CMsgResWorker
        Get
            If IsNothing( m_oRes ) Then
                m_oRes = New CMsgResWorker()
                m_oRes.Init()
            End If

            Return m_oRes
        End Get
    End Property

    Public Shared ReadOnly Property CANNOT_USE_DEST_PROC() As String
        Get
            ' Shared, and it reads m_oRes without creating it, so Inst or InitRes must have run
            ' first; otherwise the access throws NullReferenceException. The same holds for the
            ' other shared properties in this class. The field it reads is spelled
            ' m_saCanotUseDestProc.
            Return m_oRes.m_saCanotUseDestProc( m_oRes.pLang )
        End Get
    End Property

    Private m_saCanotUseDestProc As String() = New String() { _
        "@1は入力データです。使用プロセスのみ設定可能です。", _
        "@1 is input data. It is available to set destination process only." _
    }

    Public Shared ReadOnly Property CANNOT_USE_SRC_PROC() As String
        Get
            Return m_oRes.m_saCanotUseSrcProc( m_oRes.pLang )
        End Get
    End Property

    Private m_saCanotUseSrcProc As String() = New String() { _
        "@1は出力データです。出力プロセスのみ設定可能です。", _
        "@1 is output data. It is available to set source process only." _
    }

    Public Shared ReadOnly Property CONFIRM_UPDATE_DFD_BY_LINK() As String
        Get
            Return m_oRes.m_saConfirmUpdateDfdByLink( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' Field initializers run when the instance is constructed. At that point Mdl.CWordRes.Inst is
    ''' read, and the element name it returns is fixed into both entries. A later language change
    ''' does not update these strings, and both entries carry the same name text.
    ''' </summary>
    Private m_saConfirmUpdateDfdByLink As String() = New String() { _
        "リンクを確定させるため、" & Mdl.CWordRes.Inst.ELM_NM_DFD() & "の更新を行います。よろしいですか?", _
        "This " & Mdl.CWordRes.Inst.ELM_NM_DFD() & " will be updated for fixing data link. continue?" _
    }

    Public Shared ReadOnly Property CONFIRM_UPDATE_DFD() As String
        Get
            Return m_oRes.m_saConfirmUpdateDfd( m_oRes.pLang )
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as the entry above: the element name is captured once at construction and
    ''' inserted into both language entries.
    ''' </summary>
    Private m_saConfirmUpdateDfd As String() = New String() { _
        "処理を続行するには、" &  Mdl.CWordRes.Inst.ELM_NM_DFD() & "の更新が必要です。更新しますか?", _
        "This " &  Mdl.CWordRes.Inst.ELM_NM_DFD() & " needs to be updated for this operation. continue?" _
    }

    Public Shared ReadOnly Property ONLY_ONE_OUT_PROC() As String
        Get
            Return m_oRes.m_saOnlyOneOutProc( m_oRes.pLang )
        End Get
    End Property

    Private m_saOnlyOneOutProc As String() = New String() { _
        "データの出力プロセスは一つでなければなりません。", _
        "Output process of one data must be one process." _
    }

    Public Shared ReadOnly Property DUP_LINK() As String
        Get
            Return m_oRes.m_saDupLink( m_oRes.pLang )
        End Get
    End Property

    Private m_saDupLink As String() = New String() { _
        "１つのプロセスに同一のデータ(@1)が複数リンクされています。", _
        "Duplicated data (@1) is linked to one process." _
    }

    Public Shared ReadOnly Property SAME_PROC() As String
        Get
            Return m_oRes.m_saSameProc( m_oRes.pLang )
        End Get
    End Property

    Private m_saSameProc As String() = New String() { _
        "データの両端を同一プロセスにすることはできません。", _
        "Both ends of data must be different process." _
    }

    Public Shared ReadOnly Property INVALIE_DT_STORE_LINK() As String
        Get
            Return m_oRes.m_saInvalieDtStoreLink( m_oRes.pLang )
        End Get
    End Property

    Private m_saInvalieDtStoreLink As String() = New String() { _
        "データストアへの無効なアクセスがあります。", _
        "Invalid access to Data Store." _
    }

    Public Shared ReadOnly Property NESTED_DFD_LINK_STORE() As String
        Get
            Return m_oRes.m_saNestedDfdLinkStore( m_oRes.pLang )
        End Get
    End Property

    Private m_saNestedDfdLinkStore As String() = New String() { _
        "入れ子DFDはデータストアにアクセスできません。", _
        "Nested DFD cannot access to Data Store." _
    }

    Public Shared ReadOnly Property EXT_DT_COPYED_AS_INTR_PRC() As String
        Get
            Return m_oRes.m_saExtDtCopyedAsIntrPrc( m_oRes.pLang )
        End Get
    End Property

    Private m_saExtDtCopyedAsIntrPrc As String() = New String() { _
        "貼り付けられない外部データはプロセス間データとして作成しました。", _
        "External Data that is impossible to be pasted has been made as Inter-Process Data." _
    }

    ''' <summary>
    ''' The tool-tip accessors are instance functions reached through Inst, and they read the shared
    ''' m_oRes rather than Me.
    ''' </summary>
    Public Function TOOL_TIP_DFD_CHART_MODE_FIX() As String
        Return m_oRes.m_saToolTipDfdChartModeFix( m_oRes.pLang )
    End Function

    Private m_saToolTipDfdChartModeFix As String() = New String() { _
        "アイテム固定モード", _
        "Item fix mode" _
    }

    Public Function TOOL_TIP_DFD_CHART_MODE_MOVE() As String
        Return m_oRes.m_saToolTipDfdChartModeMove( m_oRes.pLang )
    End Function

    Private m_saToolTipDfdChartModeMove As String() = New String() { _
        "アイテム移動モード", _
        "Item move mode" _
    }

    Public Function TOOL_TIP_DFD_CHART_MODE_PROC() As String
        Return m_oRes.m_saToolTipDfdChartModeProc( m_oRes.pLang )
    End Function

    Private m_saToolTipDfdChartModeProc As String() = New String() { _
        "プロセス追加モード", _
        "Process add mode" _
    }

    Public Function TOOL_TIP_DFD_CHART_MODE_DATA() As String
        Return m_oRes.m_saToolTipDfdChartModeData( m_oRes.pLang )
    End Function

    Private m_saToolTipDfdChartModeData As String() = New String() { _
        "データ追加モード", _
        "Data add mode" _
    }

    Public Function TOOL_TIP_DFD_CHART_MODE_STORE() As String
        Return m_oRes.m_saToolTipDfdChartModeStore( m_oRes.pLang )
    End Function

    Private m_saToolTipDfdChartModeStore As String() = New String() { _
        "データストア追加モード", _
        "Data Store add mode" _
    }

    Public Function TOOL_TIP_TASK_NEW() As String
        Return m_oRes.m_saToolTipTaskNew( m_oRes.pLang )
    End Function

    Private m_saToolTipTaskNew As String() = New String() { _
        "新規タスクを作成します", _
        "Make new Task" _
    }

    Public Function TOOL_TIP_LOGIC_EDIT() As String
        Return m_oRes.m_saToolTipLogicEdit( m_oRes.pLang )
    End Function

    Private m_saToolTipLogicEdit As String() = New String() { _
        "ロジックを編集します", _
        "Edit logic" _
    }

    ''' <summary>
    ''' Creates the instance and runs Init only while m_oRes is Nothing, so repeated calls are
    ''' harmless.
    ''' </summary>
    Public Shared Sub InitRes()
        If IsNothing( m_oRes ) Then
            m_oRes = New CMsgResWorker()
            m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' Private, so Inst and InitRes are the only places an instance is made.
    ''' </summary>
    Private Sub New()

    End Sub
End Class
