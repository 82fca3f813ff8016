' Supplies the logic-editing UI messages in Japanese or English from one lazily created instance.
' Each message is a two-element array with Japanese at index 0 and English at index 1. The
' inherited pLang value picks the element. Inst and InitRes both create the instance and call the
' inherited Init once. The shared properties read that instance without creating it, so one of
' those two must run first.
Imports Util
Imports System.Resources

Public Class CMsgResLogics
    Inherits CComResBase

    ''' <summary>
    ''' Single shared instance; it stays Nothing until Inst or InitRes runs.
    ''' </summary>
    Private Shared m_oRes As CMsgResLogics
    Public Shared ReadOnly Property Inst() As CMsgResLogics
        Get
            ' Creates and initialises the instance only on first access; later calls return the
            ' same object.
            If (IsNothing(m_oRes) = True) Then

                m_oRes = New CMsgResLogics()
                m_oRes.Init()
            End If
            Return CMsgResLogics.m_oRes
        End Get
    End Property

    Private m_saNoSemicolon() As String = _
{"セミコロンは入力できません。", _
 "No semicolon is available in this item."}

    ''' <summary>
    ''' Because this property is shared, it dereferences m_oRes directly, so calling it before Inst
    ''' or InitRes fails on a Nothing instance.
    ''' </summary>
    Public Shared ReadOnly Property NO_SEMICOLON() As String
        Get
            Return m_oRes.m_saNoSemicolon(m_oRes.pLang)
        End Get
    End Property

    Private m_saNeedSemicolon() As String = _
{"処理コードのため、セミコロンまで入力してください。", _
 "Semicolon is necessary. This item is operation code."}

    Public Shared ReadOnly Property NEED_SEMICOLON() As String
        Get
            Return m_oRes.m_saNeedSemicolon(m_oRes.pLang)
        End Get
    End Property

    Private m_saInputDlyCnt() As String = _
{"遅延カウントを入力してください。", _
 "Input delay count."}

    Public Shared ReadOnly Property INPUT_DLY_CNT() As String
        Get
            Return m_oRes.m_saInputDlyCnt(m_oRes.pLang)
        End Get
    End Property

    Private m_saDlyCntSetting() As String = _
{"ディレイカウント設定", _
 "Delay count setting"}

    ''' <summary>
    ''' Although this is an instance function, it indexes the shared instance's array with that
    ''' instance's pLang, so the text follows the singleton's language.
    ''' </summary>
    Public Function DLY_CNT_SETTING() As String
        Return m_oRes.m_saDlyCntSetting(m_oRes.pLang)
    End Function

    Private m_saDlyTimeByIntervalTask() As String = _
{"インターバルタスクによるディレイ時間", _
 "Delay time by Interval Task"}

    Public Function DLY_TIME_BY_INTERVAL_TASK() As String
        Return m_oRes.m_saDlyTimeByIntervalTask(m_oRes.pLang)
    End Function

    Private m_saDlyTime() As String = _
{"ディレイ時間", _
 "Delay time"}

    Public Function DLY_TIME() As String
        Return m_oRes.m_saDlyTime(m_oRes.pLang)
    End Function

    Private m_saCondToCode() As String = _
{"条件をコードに変換", _
 "Change condition to code"}

    Public Function COND_TO_CODE() As String
        Return m_oRes.m_saCondToCode(m_oRes.pLang)
    End Function

    Private m_saCondToLogical() As String = _
{"条件を論理条件に変換", _
 "Change condition to logical operation"}

    Public Function COND_TO_LOGICAL() As String
        Return m_oRes.m_saCondToLogical(m_oRes.pLang)
    End Function

    Private m_saToolTipChartModeFix() As String = _
{"アイテム固定モード", _
 "Item fix mode"}

    Public Function TOOL_TIP_CHART_MODE_FIX() As String
        Return m_oRes.m_saToolTipChartModeFix(m_oRes.pLang)
    End Function

    Private m_saToolTiphartModeMove() As String = _
{"アイテム移動モード", _
 "Item move mode"}

    Public Function TOOL_TIP_CHART_MODE_MOVE() As String
        Return m_oRes.m_saToolTiphartModeMove(m_oRes.pLang)
    End Function

    Private m_saToolTipChartModeElm() As String = _
{"要素追加モード", _
 "Element add mode"}

    Public Function TOOL_TIP_CHART_MODE_ELM() As String
        Return m_oRes.m_saToolTipChartModeElm(m_oRes.pLang)
    End Function

    Private m_saToolTipChartModeFlow() As String = _
{"フロー遷移追加モード", _
 "Flow add mode"}

    Public Function TOOL_TIP_CHART_MODE_FLOW() As String
        Return m_oRes.m_saToolTipChartModeFlow(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Performs the same lazy creation as Inst, so the shared message properties can be used
    ''' without first touching Inst.
    ''' </summary>
    Public Shared Sub InitRes()

        If (IsNothing(CMsgResLogics.m_oRes) = True) Then

            CMsgResLogics.m_oRes = New CMsgResLogics()
            CMsgResLogics.m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' Private, so instances come only from Inst or InitRes.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
