' Holds the state-chart tool-tip texts in Japanese (index 0) and English (index 1), picked by the
' inherited pLang. Unlike CMsgResLogics, Inst never creates the instance. It returns Nothing until
' InitRes has created it and called Init, so InitRes must run before any lookup.
Imports System.Resources

Public Class CStdMsgRes
    Inherits CComResBase

    Private Shared m_oRes As CStdMsgRes
    ''' <summary>
    ''' The fix and move texts repeat those in CMsgResLogics, but each class keeps its own copy.
    ''' </summary>
    Private m_saToolTipChartModeFix() As String = _
{"アイテム固定モード", _
 "Item fix mode"}
    Private m_saToolTiphartModeMove() As String = _
{"アイテム移動モード", _
 "Item move mode"}
    Private m_saToolTipChartModeState() As String = _
{"状態追加モード", _
 "State add mode"}
    Private m_saToolTipChartModeTrans() As String = _
{"状態遷移追加モード", _
 "State Transition add mode"}
    Private m_saToolTipChartModeStart() As String = _
{"始点/終点追加モード", _
 "Start/End Point add mode"}
    Private m_saToolTipChartModeMemo() As String = _
{"メモ追加モード", _
 "Memo add mode"}

    Public Shared ReadOnly Property Inst() As CStdMsgRes
        Get
            Return CStdMsgRes.m_oRes
        End Get
    End Property

    ''' <summary>
    ''' Reads the shared instance rather than Me; with the private constructor these are the same
    ''' object.
    ''' </summary>
    Public Function TOOL_TIP_CHART_MODE_FIX() As String
        Return m_oRes.m_saToolTipChartModeFix(m_oRes.pLang)
    End Function
    Public Function TOOL_TIP_CHART_MODE_MOVE() As String
        Return m_oRes.m_saToolTiphartModeMove(m_oRes.pLang)
    End Function
    Public Function TOOL_TIP_CHART_MODE_STATE() As String
        Return m_oRes.m_saToolTipChartModeState(m_oRes.pLang)
    End Function
    Public Function TOOL_TIP_CHART_MODE_TRANS() As String
        Return m_oRes.m_saToolTipChartModeTrans(m_oRes.pLang)
    End Function
    Public Function TOOL_TIP_CHART_MODE_START() As String
        Return m_oRes.m_saToolTipChartModeStart(m_oRes.pLang)
    End Function
    Public Function TOOL_TIP_CHART_MODE_MEMO() As String
        Return m_oRes.m_saToolTipChartModeMemo(m_oRes.pLang)
    End Function

    Public Shared Sub InitRes()

        If IsNothing(m_oRes) = True Then

            m_oRes = New CStdMsgRes()
            m_oRes.Init()
        End If
    End Sub

    Private Sub New()
    End Sub
End Class
