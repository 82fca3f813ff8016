''' <summary>
''' Supplies timing and priority validation messages in Japanese or English. Each shared property
''' reads one two-element array field and picks the entry at the inherited pLang index. InitRes must
''' run first, because it creates the single instance and calls Init. Until then m_oRes is Nothing,
''' and any property throws NullReferenceException.
''' </summary>
Public Class CComTmgMsgRes
    Inherits CComResBase

    ''' <summary>
    ''' Holds the single shared instance; only InitRes assigns it.
    ''' </summary>
    Private Shared m_oRes As CComTmgMsgRes

    ''' <summary>
    ''' インターバルは0より大きい数値を入力してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property INVALID_INTERVAL() As String
        Get
            Return m_oRes.m_saInvalidInterval(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 範囲開始＜範囲終了となるように設定してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property INVALID_PRIORITY_RANGE() As String
        Get
            Return m_oRes.m_saInvalidPriorityRange(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' プライオリティは範囲内に設定してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PRIORITY_RANGE_OVER() As String
        Get
            Return m_oRes.m_saPriorityRangeOver(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 範囲を超えるプライオリティが設定済みです。範囲を変更してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RANGE_OVER_EXISTS() As String
        Get
            Return m_oRes.m_saRangeOverExits(m_oRes.pLang)
        End Get
    End Property

    Public Shared Sub InitRes()
        ' Repeat calls keep the existing instance and do not run Init again.
        If IsNothing(m_oRes) Then
            m_oRes = New CComTmgMsgRes
            m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' The constructor is private, so instances come only from InitRes.
    ''' </summary>
    Private Sub New()


    End Sub

    ''' <summary>
    ''' Index 0 holds the Japanese text and index 1 the English; a pLang outside 0 to 1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private m_saInvalidInterval() As String = {"インターバルは0より大きい数値を入力してください。", "Interval must be over zero."}
    Private m_saInvalidPriorityRange() As String = {"範囲開始＜範囲終了となるように設定してください。", "Range start must be less than range end."}
    Private m_saPriorityRangeOver() As String = {"プライオリティは範囲内に設定してください。", "Priority must be in range."}
    Private m_saRangeOverExits() As String = {"範囲を超えるプライオリティが設定済みです。範囲を変更してください。", "Priority that is above the range is specified. Change the range."}

End Class
