' Holds the Basic Edition count-limit messages, each as a two-element array with the Japanese text
' at index 0 and the English text at index 1. InitRes builds a single shared instance, and
' building it runs the field initializers, which splice in the edition name and element names
' taken from CWordRes.Inst. Each shared property takes the array for its element kind from that
' instance and returns the entry at the instance's pLang. InitRes must therefore run before any
' property is read.
Imports Models.Mdl

''' <summary>
''' エディションの制限で使用するメッセージリソースを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class CMainEditionMsgRes
    Inherits CComResBase

#Region "変数"
    '' 定数名
    Private Const EDITION_BE As String = "Basic Edition"

    '' メンバ変数
    Private Shared m_oRes As CMainEditionMsgRes

    '個数制限時
    Private m_saDfdCntRestriction As String() = _
        {
            EDITION_BE & "では" & CWordRes.Inst.ELM_NM_DFD() & "は2個までしか作成できません。", _
            "It is not able to create more than two " & CWordRes.Inst.ELM_NM_DFD() & " in " & EDITION_BE & "." _
        }

    ''' <summary>
    ''' Uses the same Japanese-then-English layout as the other arrays; the count 8 exists only
    ''' inside the text and is not read by any code here.
    ''' </summary>
    Private m_saPrcCntRestriction As String() = _
        {
            EDITION_BE & "では" & CWordRes.Inst.WORKER() & "は8個までしか作成できません。", _
            "It is not able to create more than 8 " & CWordRes.Inst.WORKER() & " in " & EDITION_BE & "." _
        }

    Private m_saLogicCntRestriction As String() = _
        {
            EDITION_BE & "では" & CWordRes.Inst.BEHAVIOR() & "は10個までしか作成できません。", _
            "It is not able to create more than 10 " & CWordRes.Inst.BEHAVIOR() & " in Basic Edition." _
        }

    ''' <summary>
    ''' Unlike the other messages, this one states no count, only that no more elements of this kind
    ''' can be created.
    ''' </summary>
    Private m_saLogicExpCntRestriction As String() = _
        {
            EDITION_BE & "ではこれ以上" & CWordRes.Inst.BEHAVIOR() & "要素を作成できません。", _
            "It is not able to create more " & CWordRes.Inst.BEHAVIOR() & " element in Basic Edition." _
        }

    Private m_saDtCntRestriction As String() = _
        {
            EDITION_BE & "では" & CWordRes.Inst.ELM_NM_DATA_ELM() & "は15個までしか作成できません。", _
            "It is not able to create more than 15 " & CWordRes.Inst.ELM_NM_DATA_ELM() & " in " & EDITION_BE & "." _
        }

    ''' <summary>
    ''' Uses fixed wording for grouped data instead of a CWordRes term, so the edition name is the
    ''' only value spliced in.
    ''' </summary>
    Private m_saGrpDtCntRestriction As String() = _
        {
            EDITION_BE & "ではグループ内データは3個までしか作成できません。", _
            "It is not able to create more than 3 grouped data in " & EDITION_BE & "." _
        }

#End Region

#Region "プロパティ"
    ''' <summary>
    ''' 個数制限時のメッセージ(データフロー)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_DFD() As String
        Get
            ' A pLang of 0 returns the Japanese sentence and 1 returns the English one; any other
            ' value raises an index error, and reading this before InitRes raises a null
            ' reference.
            Return m_oRes.m_saDfdCntRestriction(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 個数制限時のメッセージ(worker)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_PRC() As String
        Get
            Return m_oRes.m_saPrcCntRestriction(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 個数制限時のメッセージ(behavior)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_LOGIC() As String
        Get
            Return m_oRes.m_saLogicCntRestriction(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 個数制限時のメッセージ(behavior要素)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_LOGIC_EXP() As String
        Get
            Return m_oRes.m_saLogicExpCntRestriction(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 個数制限時のメッセージdata
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_DT() As String
        Get
            Return m_oRes.m_saDtCntRestriction(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 個数制限時のメッセージgouped_data
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CNT_RESTRICTION_GRP_DT() As String
        Get
            Return m_oRes.m_saGrpDtCntRestriction(m_oRes.pLang)
        End Get
    End Property
#End Region

#Region "関数"

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub InitRes()

        ' The guard makes repeated calls harmless, since only the first call builds the instance
        ' and captures the CWordRes words.
        If IsNothing(m_oRes) Then
            m_oRes = New CMainEditionMsgRes

            ' The instance is stored in m_oRes before the base-class Init runs, and this happens
            ' once, when the instance is first created.
            m_oRes.Init()
        End If

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()

    End Sub

#End Region


End Class
