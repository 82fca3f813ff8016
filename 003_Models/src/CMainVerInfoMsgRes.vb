''' <summary>
''' 製品バージョン情報のメッセージリソースを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class CMainVerInfoMsgRes
    Inherits CComResBase

#Region "定数"

    ''' <summary>
    ''' The Japanese notice sits at index 0 of m_saHelpMsg and the English one at index 1; every
    ''' line, including the last, ends with vbCrLf, so the text ends in a line break.
    ''' </summary>
    Private Const VER_INFO_MSG_JPN As String =
        "　この製品は、著作権に関する法律によって保護されています。" & vbCrLf & _
        "　この製品の全部または一部を無断で複製したり、無断で複製物を配布すると、" & vbCrLf & _
        "　著作権の侵害になりますのでご注意ください。" & vbCrLf
    Private Const VER_INFO_MSG_ENG As String =
        " This product is protected by copyright law." & vbCrLf & _
        " Please note that in all or in part of this product unauthorized" & vbCrLf & _
        " duplication and to distribute it is copyright infringement." & vbCrLf

#End Region


#Region "変数"

    '' 変数
    Private Shared m_oRes As CMainVerInfoMsgRes

    '製品バージョン情報
    Private m_saHelpMsg As String() =
    {
        VER_INFO_MSG_JPN, VER_INFO_MSG_ENG
    }

#End Region

#Region "プロパティ"


    ''' <summary>
    ''' インスタンス取得プロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Inst() As CMainVerInfoMsgRes
        Get
            ' Builds the shared instance lazily on first access, so Inst works without a prior
            ' InitRes call; HELP_MSG has no such check and needs Inst or InitRes to have run
            ' first.
            If IsNothing(m_oRes) Then
                InitRes()
            End If
            Return m_oRes
        End Get
    End Property

    '''<summary>製品バージョン情報のメッセージ</summary>
    Public Shared ReadOnly Property HELP_MSG() As String
        Get
            '定数参照
            Return m_oRes.m_saHelpMsg(m_oRes.pLang)
        End Get
    End Property

#End Region

#Region "関数"
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub InitRes()

        ' Only the first call creates and initializes the instance; later calls, including those
        ' made from Inst, leave it unchanged.
        If IsNothing(m_oRes) Then
            m_oRes = New CMainVerInfoMsgRes

            m_oRes.Init()
        End If

    End Sub

    ''' <summary>コンストラクタ</summary>
    Private Sub New()

    End Sub
#End Region

End Class
