' Collects code-generation check errors into a caller-supplied error list. GenChk stores the
' generation info and that list, and it must run before any AddErrMsg call, because every
' AddErrMsg overload ends in the three-argument form that appends to the stored list. Item checks
' receive this object (pChkTaskDt passes Me) so they can report back through AddErrMsg.
' SetOwnerModel supplies the element used by the message-only overload. The private checks record
' every rule that fails, not just the first, and return False if any failed.
Imports MdlDir = Models.Mdl.Worker.CField.CDir

Namespace CodeGen
Public Class CChk

    ''' <summary>
    ''' Shared logger under the "SrcGen.Chk" category, used for entry/exit traces of GenChk.
    ''' </summary>
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Chk")

    '@@@== 変数宣言 Start ======================================================

    Private m_lstErrMdlDt As CComMdlViewInfoList

    ''' <summary>
    ''' Only stored and returned through NoTaskTimingChk in the code here.
    ''' </summary>
    Private m_bNoTaskTimingChk As Boolean = False

    'プロジェクト生成情報
    Private m_oGenInfo As CPrjGenMdl

    Private m_oMdlCtrl As Mdl.CCtlr

    ''' <summary>
    ''' Element reported by the single-argument AddErrMsg; Nothing until SetOwnerModel is called.
    ''' </summary>
    Private m_mdlOwnerMdl As Mdl.CBaseElm

    '@@@== 変数宣言 E n d ======================================================

    '========================================
    'プロジェクト生成情報の取得
    Public ReadOnly Property GenInfo() As CPrjGenMdl
        Get
            Return m_oGenInfo
        End Get
    End Property

    '========================================
    'タスク起動条件チェックの未実施
    Public Property NoTaskTimingChk() As Boolean
        Get
            Return m_bNoTaskTimingChk
        End Get
        Set(ByVal Value As Boolean)
            m_bNoTaskTimingChk = Value
        End Set
    End Property

    '========================================
    'モデル制御クラス設定
    Public Sub SetMdlCtrl(ByVal v_oCtrl As Mdl.CCtlr)
        m_oMdlCtrl = v_oCtrl
    End Sub

    '========================================
    'コード生成のチェック
    'Return値:true  生成対象のエラーがない
    '        false 生成対象のエラーがある
    Public Function GenChk(ByVal v_oGenInfo As CPrjGenMdl, ByVal v_lstErrMdlDt As CComMdlViewInfoList) As Boolean
        ' Entry and exit traces bracket the call so the log shows where it began and ended.
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)

        Dim blnRtn As Boolean = True

        ' Storing the list here is what makes later AddErrMsg calls possible.
        m_lstErrMdlDt = v_lstErrMdlDt
        m_oGenInfo = v_oGenInfo

        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
        ' Only records its inputs and always reports success.
        Return (blnRtn)
    End Function

    '========================================
    'OnModule上のディレクト入力I/F、出力I/Fリンクが正しいか否かをチェックする
    '戻り値　True：エラーあり False:エラーなし
    Private Function pChkPosDirLinkOnDfd(ByVal v_oGenInfo As CPrjGenMdl) As Boolean
        Throw New Exception("未対応")
    End Function

    '========================================
    'OnModule上のディレクト入力I/F、出力I/F、ティスク開始I/F終了I/Fを洗い出し、
    'リンクしているデータストアオブジェクトとの連結が不正な場合、エラー出力する
    Private Function pChkPosDirLinkOnDfdSub(ByVal v_recDir As MdlDir, ByVal v_eIo As CComEnumValue.IoKind, ByVal v_recDfd As Mdl.Worker.CField) As Boolean
        Dim blnRtn As Boolean = True

        Dim recDt As Mdl.Worker.Dt.CDtBase
        ' The error is reported against the linked data entity, while the field is passed as the
        ' view element.
        recDt = v_recDir.LinkData.DtEntity

        Select Case v_eIo
            Case CComEnumValue.IoKind.I
                ' Input kind: data must not arrive from a process area and must feed one; both
                ' checks run, so a store can get two messages.
                If IsNothing(v_recDir.PosAreaFrom) = False Then
                    '入力ストアにプロセスから入力されているストア  {0} が入力I/Fになっています
                    AddErrMsg(recDt, CMsgRes.EXT_INPUT_DT_OUTPUT_FROM_PRC, v_recDfd)
                    blnRtn = False
                End If

                If IsNothing(v_recDir.PosAreaTo) Then
                    '使用していない入力ストア {0} があります
                    AddErrMsg(recDt, CMsgRes.NO_USE_EXT_INPUT_DT, v_recDfd)
                    blnRtn = False
                End If

            Case CComEnumValue.IoKind.O
                ' Output kind is the mirror of input: there must be a source area and no
                ' destination area.
                If IsNothing(v_recDir.PosAreaFrom) Then
                    '使用していない出力ストア {0} があります
                    AddErrMsg(recDt, CMsgRes.NO_USE_EXT_OUTPUT_DT, v_recDfd)
                    blnRtn = False
                End If

                If IsNothing(v_recDir.PosAreaTo) = False Then
                    '出力ストアにプロセスに入力されているストア  {0} が出力I/Fになっています
                    AddErrMsg(recDt, CMsgRes.EXT_OUTPUT_DT_INPUT_TO_PRC, v_recDfd)
                    blnRtn = False
                End If

            ' Any other kind only needs both ends connected; the element name is substituted for
            ' "@1" in the message.
            Case Else

                If IsNothing(v_recDir.PosAreaFrom) Then
                    '外部入力 {0} を使用する処理がありません
                    AddErrMsg(recDt, CMsgRes.NO_OUTPUT_PROC, v_recDfd, recDt.ElmNm)
                    blnRtn = False
                End If

                If IsNothing(v_recDir.PosAreaTo) Then
                    '外部出力を作成する処理がありません
                    AddErrMsg(recDt, CMsgRes.NO_USED_PROC, v_recDfd, recDt.ElmNm)
                    blnRtn = False
                End If

        End Select

        Return blnRtn
    End Function

    '========================================
    'タスク遷移データについてチェック処理を行う
    '戻り値：データに問題があればFalseを返す
    Private Function pChkTaskDt(ByVal v_lstTaskDtList As Util.CList) As Boolean
        Dim blnRtn As Boolean = True

        Dim i As Integer

        With v_lstTaskDtList
            ' Does not stop at the first failure, so every task entry gets checked and can add its
            ' own errors; an empty list returns True.
            For i = 0 To .Count - 1
                With CType(.Item(i), CPrjGenMdl.CTaskCopyDt)
                    ' Passes Me so the task data can record its errors in this checker's list.
                    If .Dt.ChkTaskDtForGen(.IsFrom, .OrigTaskDt, Me) = False Then blnRtn = False
                End With
            Next
        End With
        Return (blnRtn)
    End Function

    Public Sub SetOwnerModel(ByVal v_mdlData As Mdl.CBaseElm)
        m_mdlOwnerMdl = v_mdlData
    End Sub

    Public Sub AddErrMsg(ByVal v_sErrMsg As String)
        Dim recDmyExp As Mdl.CBaseElm = Nothing
        ' Uses whatever SetOwnerModel last stored, with no view element.
        AddErrMsg(m_mdlOwnerMdl, v_sErrMsg, recDmyExp)
    End Sub

    Public Sub AddErrMsg(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sErrMsg As String)
        Dim recDmyExp As Mdl.CBaseElm = Nothing
        AddErrMsg(v_mdlData, v_sErrMsg, recDmyExp)
    End Sub

    Public Sub AddErrMsg(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sErrMsg As String, ByVal v_recViewData As Mdl.CBaseElm)
        ' Every overload ends here; the list's AddInfo keeps the element, the message and the
        ' optional view element together.
        m_lstErrMdlDt.AddInfo(v_mdlData, v_sErrMsg, v_recViewData)
    End Sub

    Public Sub AddErrMsg(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sErrMsg As String, ByVal v_sRepWord As String)
        ' Replaces every "@1" in the message; for example "store @1 unused" with "Tank" becomes
        ' "store Tank unused".
        AddErrMsg(v_mdlData, v_sErrMsg.Replace("@1", v_sRepWord))
    End Sub
    Public Sub AddErrMsg(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sErrMsg As String, ByVal v_recViewData As Mdl.CBaseElm, ByVal v_sRepWord As String)
        AddErrMsg(v_mdlData, v_sErrMsg.Replace("@1", v_sRepWord), v_recViewData)
    End Sub

End Class
End Namespace
