' Base edit form for model elements that never edits the element directly. ReSetData keeps the
' element as the "before" data and puts an edit clone in DataInfo. Saving runs pChkAndUpdate: it
' checks, writes the form into the clone, runs the pre-update step, and then pDtUpdate hands the
' clone to the original's UpdateOprt. Save-as-new swaps both copies for fresh new-record clones
' first. The form title combines the original's title with optional element and model kind labels
' set by pSetTitleInfo.
Option Strict Off
Option Explicit On

Imports Models.Mdl


Public Class FBaseEditMdl
    Inherits FBaseEdit

    ''' <summary>
    ''' Logger under a fixed category name; it is used for entry and exit traces in ReSetData.
    ''' </summary>
    Private m_oLogger As Util.CLogMgr.Logger =
                                    CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.Edit.Rec")

    ''' <summary>
    ''' The element as it stood before editing. It is set by ReSetData and replaced on save-as-new,
    ''' and the form edits a separate clone held in DataInfo.
    ''' </summary>
    Private m_oBefData As CBaseElm = Nothing
    Private m_oTmpData As CBaseElm = Nothing

    Private m_oDupChkTxt As TComCtrlDef = Nothing

    '********************************************************************************
    '*  NAME    : MdlData
    '*  MEMO    : 編集対象データ取得処理
    '********************************************************************************
    Public ReadOnly Property MdlData() As CBaseElm
        Get
            ' After ReSetData this is the edit clone, not the stored element.
            Return CType(DataInfo, CBaseElm)
        End Get
    End Property
    '*********  End of MdlData  *********

    '********************************************************************************
    '*  NAME    : Orig
    '*  MEMO    : 変更前データ取得処理
    '********************************************************************************
    Public ReadOnly Property OrigData() As CBaseElm
        Get
            ' Stays Nothing until ReSetData has run.
            Return CType(m_oBefData, CBaseElm)
        End Get
    End Property
    '*********  End of Orig  *********

    '********************************************************************************
    '*  NAME    : pDupChkTxt
    '*  MEMO    : 重複名称チェックテキストコントロール
    '********************************************************************************
    Protected Property pDupChkTxt() As TComCtrlDef
        Get
            Return m_oDupChkTxt
        End Get
        Set(ByVal v_oDupChkTxt As TComCtrlDef)
            m_oDupChkTxt = v_oDupChkTxt
        End Set
    End Property
    '*********  End of pDupChkTxt  *********

    '********************************************************************************
    '*  NAME    : ReSetData
    '*  MEMO    : データ再設定処理（継承元制御用）
    '********************************************************************************
    Public Overrides Sub ReSetData()
        Dim oTmpData As CBaseElm

        m_oLogger.DmpTrace( Util.CLogMgr.ETraceIO.TRACE_IN, Me )

        '-- 変更前データセット,--
        m_oBefData = CType(Me.MdlData, CBaseElm)
        ' The original is captured before pChangeData swaps DataInfo for its edit clone; with the
        ' order reversed, m_oBefData would end up pointing at the clone.
        oTmpData = CType(Me.MdlData.CloneForEdit, CBaseElm)
        Me.pChangeData(oTmpData)

        ' キー設定（新規からの作成後の複数回更新時に備え変更前データからコピー）
        Me.MdlData.Key = m_oBefData.Key

        ' New-record state comes only from the key: an empty Key, as on an element not yet
        ' registered, means IsNewData is True.
        If Me.MdlData.Key.Length > 0 Then
            Me.IsNewData = False
        Else
            Me.IsNewData = True
        End If

        '-- ベースのSetDataを実行 --
        Call MyBase.ReSetData()

        m_oLogger.DmpTrace( Util.CLogMgr.ETraceIO.TRACE_OUT, Me )

    End Sub
    '*********  End of ReSetData  *********

    '********************************************************************************
    '*  NAME    : pSetTitleInfo
    '*  MEMO    : フォームタイトル情報設定処理
    '********************************************************************************
    Protected Sub pSetTitleInfo( v_sMdlKind As String, v_sElmKind As String )
        ' Only stores the labels; the title changes on the next pUpdateFormTitle.
        m_sMdlKind = v_sMdlKind
        m_sElmKind = v_sElmKind
    End Sub
    '*********  End of pSetTitleInfo  *********
    Protected m_sMdlKind As String = ""
    ''' <summary>
    ''' Empty defaults leave out the matching title parts.
    ''' </summary>
    Protected m_sElmKind As String = ""

    '********************************************************************************
    '*  NAME    : pSetDataInfoToForm
    '*  MEMO    : データ情報フォーム表示処理
    '********************************************************************************
    Protected Overrides Sub pSetDataInfoToForm(v_oData As Object)

        MyBase.pSetDataInfoToForm( v_oData )

        ' The title is refreshed after every display, so labels set before display appear.
        Me.pUpdateFormTitle()

    End Sub
    '*********  End of pSetDataInfoToForm  *********

    '********************************************************************************
    '*  NAME    : pUpdateFormTitle
    '*  MEMO    : Formタイトル更新処理
    '********************************************************************************
    Protected Overrides Sub pUpdateFormTitle()

        Dim sFormTitle As String

        ' Example: title "Foo", element kind "Rec", model kind "Mdl" gives "Foo [ Rec ]     - Mdl
        ' - "; if the title already equals the element kind, the bracket is left out.
        sFormTitle = pGetFormTitle()

        If 0 < Me.m_sElmKind.Length AndAlso sFormTitle <> Me.m_sElmKind Then
            sFormTitle = sFormTitle + " [ " + m_sElmKind + " ]"
        End If

        If 0 < Me.m_sMdlKind.Length Then
            sFormTitle = sFormTitle + "     - " + m_sMdlKind + " - "
        End If

        Me.pSetFormTitle( sFormTitle )

    End Sub
    '*********  End of pUpdateFormTitle  *********

    '********************************************************************************
    '*  NAME    : pGetFormTitle
    '*  MEMO    : Formタイトル取得処理
    '********************************************************************************
    Protected Overridable Function pGetFormTitle() As String
        ' The title comes from the saved original, so unsaved edits do not change it.
        Return Me.OrigData.Title
    End Function
    '*********  End of Title  *********

    '********************************************************************************
    '*  NAME    : pUpdateOprt
    '*  MEMO    : データ変更処理
    '********************************************************************************
    Protected Overrides Function pUpdateOprt(v_bAsNew As Boolean) As Boolean

        ' Save-as-new replaces the original with a new-record clone of itself and gives the form a
        ' second, separate new-record clone to edit, so the record that was open is left as it
        ' was; the new original is then linked to this form.
        If v_bAsNew Then
            Me.m_oBefData = CType(Me.m_oBefData.CloneForNewRecord, CBaseElm)
            Dim oBRec As CBaseElm = CType(Me.m_oBefData.CloneForNewRecord(), CBaseElm)
            Call Me.pChangeData( oBRec )
            Me.IsNewData = True

            Me.m_oBefData.EditingForm = Me
        End If

        ' The base update does the real save; on failure the title is not refreshed.
        If Not MyBase.pUpdateOprt(v_bAsNew) Then Return False

        Me.pUpdateFormTitle()

        Return True

    End Function
    '*********  End of pUpdateOprt  *********

    '********************************************************************************
    '*  NAME    : pChkAndUpdate
    '*  MEMO    : 入力チェック及びデータ変更処理
    '*  RETURN  :   データ変更にて更新した場合True,変更なし、エラーはFalse 
    '********************************************************************************
    Protected Overrides Function pChkAndUpdate() As Boolean

        '-- データの更新 --
        If Not Me.pDtChk() Then Return False

        '-- フォームの情報をデータに反映する --
        Me.pSetFormInfoToData( Me.DataInfo )

        ' 更新前に行う処理
        Call Me.pBeforeUpdate()

        ' By this point the checks have passed, form values are in DataInfo and the pre-update
        ' step has run; only the write remains.
        If Not pDtUpdate() Then
            Return False
        End If

        Return True
    End Function
    '*********  End of pChkAndUpdate  *********

    '********************************************************************************
    '*  NAME    : pDtUpdate
    '*  MEMO    : データ更新処理
    '********************************************************************************
    Protected Overrides Function pDtUpdate() As Boolean

        Dim bResult As Boolean
        ' The original applies the edit clone to itself through UpdateOprt; a False result stops
        ' here without touching the key.
        bResult = (m_oBefData.UpdateOprt( MdlData ))

        If bResult = False Then
            Return False
        End If

        ' The key is copied back only when the clone has none, such as on the first save of a new
        ' record after UpdateOprt has given the original its key.
        If Me.MdlData.Key.Length = 0 Then
            ' キー設定（新規からの作成後の複数回更新時に備え変更前データからコピー）
            Me.MdlData.Key = m_oBefData.Key
        End If

        Return True

    End Function
    '*********  End of pDtUpdate  *********

    '********************************************************************************
    '*  NAME    : pChkNmDup
    '*  MEMO    : 名称重複チェック処理
    '********************************************************************************
    Protected Function pChkNmDup(v_sNewNm As String) As Boolean

        ' An empty name returns True without a lookup. A new record is always checked with
        ' ChkNmDup, while an existing one is checked only when the name differs from the
        ' original's Nm, so keeping the name returns True.
        If v_sNewNm.Length = 0 Then
            Return True
        End If

        If Me.IsNewData Then
            Return Me.MdlData.ChkNmDup(v_sNewNm)
        End If

        If m_oBefData.Nm <> v_sNewNm Then
            Return Me.MdlData.ChkNmDup(v_sNewNm)
        End If

        Return True
    End Function
    '*********  End of pChkNmDup  *********
End Class
