' Edit form layer for node records that ties the form to the stored original. After display it
' subscribes to the original's DtUpdate event; if that event fires, the form warns, closes without
' checks and asks the original to open a fresh editor. Its own saves unsubscribe around the base
' update so they do not set this off. Saving skips the write when an existing record shows no
' difference and otherwise refactors the copy against the original first. Form size is stored per
' form type and restored on display.
Imports Models.Mdl


Public Class FBaseEditRec
    Inherits FBaseEditMdl

    ''' <summary>
    ''' Uses the same logger category as FBaseEditMdl.
    ''' </summary>
    Private m_oLogger As Util.CLogMgr.Logger = _
                                    CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.Edit.Rec")

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    Public ReadOnly Property Record() As CNode
        Get
            ' The edit copy seen as a node.
            Return CType(DataInfo(), CNode)
        End Get
    End Property

    ''' <summary>
    ''' オリジナルデータ取得処理
    ''' </summary>
    Public ReadOnly Property OrigData() As CNode
        Get
            ' Hides the base OrigData with a CNode view of the same "before" object.
            Return CType(MyBase.OrigData(), CNode)
        End Get
    End Property

    ''' <summary>
    ''' BaseEditFormのクローズを実行する。
    ''' </summary>
    Protected Overrides Sub pCloseForm()

        ' 前提として保存させる
        pSaveFormSize()
        ' The size is saved while the form still has it, and the handler is removed so that later
        ' updates of the original no longer reopen a closed form.
        RemoveHandler OrigData.DtUpdate, AddressOf pReviewForm

        Call MyBase.pCloseForm()

    End Sub

    ''' <summary>
    ''' Formタイトル取得処理(ノード向け)
    ''' </summary>
    Protected Overrides Function pGetFormTitle() As String
        With OrigData
            ' Name and shared status are joined with no separator.
            Return ( .Nm + .SharedStat )
        End With
    End Function

    ''' <summary>
    ''' フォーム表示処理(ノード向け)
    ''' </summary>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)

        With CType( v_oData, CNode )

            ' The node's icon replaces the form icon only when the node has one.
            If Not IsNothing(.IconImage()) Then
                Me.Icon = .IconImage
            End If

        End With

        MyBase.pSetDataInfoToForm(v_oData)

        ' Subscribed after the base display so that later changes to the original trigger
        ' pReviewForm.
        AddHandler OrigData.DtUpdate, AddressOf pReviewForm

        With CMainCtrl.AppConfInfo
            ' A saved size is looked up by the form's type name, so all forms of one class share
            ' it; the resulting size then becomes the baseline that pSaveFormSize compares
            ' against.
            If .HasFormSize(Me.GetType().Name) Then
                Me.Size = .GetFormSize(Me.GetType().Name)
            End If
        End With

        With m_szFormSize
            .Width = Me.Width
            .Height = Me.Height
        End With
    End Sub

    ''' <summary>
    ''' ノードデータ処理
    ''' </summary>
    ''' <param name="v_bAsNew"></param>
    ''' <returns></returns>
    Protected Overrides Function pUpdateOprt(ByVal v_bAsNew As Boolean) As Boolean

        ' レコード情報更新中のため、一時的に情報更新イベント受取を無効化する
        RemoveHandler OrigData.DtUpdate, AddressOf pReviewForm

        Dim bResult As Boolean

        ' The base update runs while unsubscribed, so the original's own DtUpdate from this save
        ' does not close the form; on save-as-new the base replaces OrigData, so the handler below
        ' attaches to the new original.
        bResult = MyBase.pUpdateOprt( v_bAsNew )

        AddHandler OrigData.DtUpdate, AddressOf pReviewForm

        ' Size is saved on every update, not only on close.
        pSaveFormSize()  ' 更新時なら即時保存
        Return bResult

    End Function

    ''' <summary>
    ''' データ更新処理
    ''' </summary>
    Protected Overrides Function pDtUpdate() As Boolean

        ' The flag is reset on each call and set only when an existing record has no differences;
        ' that case returns True without writing, while new records always go to the base write.
        m_bNoDiffNoUpdate = False

        If Not IsNewData Then
            ' 更新時は共通・個別設定の情報をリファクタリングして、変更がなければ終了する
            ' ※新規登録時はエンジン登録処理を実行する事で仮登録する
            ' それに必要な情報はすでに登録の……はず
            If Not OrigData.HasDiff(MdlData) Then
                m_bNoDiffNoUpdate = True
                Return True
            End If

            ' The edit copy is refactored against the original before the base write hands it
            ' over.
            MdlData.Refactoring( OrigData )
        End If
        Return MyBase.pDtUpdate()

    End Function

    Protected Overrides Sub pAfterUpdate()
        Call MyBase.pAfterUpdate()
    End Sub

    '********************************************************************************
    '*  NAME    : ModChk
    '*  MEMO    : フォームを閉じる際に更新チェックを行う。
    '*          :   - 未更新時、その状態でクローズできる場合True
    '*          :   - 未更新時、更新を促し処理中止とする場合、False
    '********************************************************************************
    Public Overrides Function ModChk() As Boolean
        ' A form already flagged as modified reports a change at once; otherwise the form values
        ' are written into DataInfo, which is a side effect, and the difference from the original
        ' decides.
        If pModified Then
            Return True
        End If

        Me.pSetFormInfoToData( Me.DataInfo )

        Return OrigData.HasDiff( CType(DataInfo, CBaseElm) )
    End Function
    '*********  End of pChkData  *********


    '********************************************************************************
    '*  NAME    : ReviewForm
    '*  MEMO    : フォーム再表示処理
    '********************************************************************************
    Public Sub ReviewForm()
        ' Public entry point; the node argument is not used by pReviewForm.
        pReviewForm( Nothing )

    End Sub
    '*********  End of ReviewForm  *********

    '********************************************************************************
    '*  NAME    : pDtChk
    '*  MEMO    : データチェック
    '*          :   - データチェックを実装する場合はTrueを返す必要あり
    '********************************************************************************
    Protected Overrides Function pDtChk() As Boolean
        ' With this version pChkAndUpdate stops at its first step, so nothing is saved.
        Return False
    End Function
    '*********  End of pDtChk  *********

    '********************************************************************************
    '*  NAME    : pReviewForm
    '*  MEMO    : フォーム再表示処理
    '********************************************************************************
    Protected Sub pReviewForm( v_recData As CNode )

        ' フォーム表示前にしている
        If IsClosingWithoutChk Then Return

        ' The warning is shown first, and the handler is removed before closing so that this
        ' closing form is not triggered again; CloseWithoutChk drops unsaved edits, and the
        ' original then opens a new editing form.
        Util.CMsgMgr.ViewWarn( CComMsgRes.RE_DISPLAY, "", "", "")

        RemoveHandler OrigData.DtUpdate, AddressOf pReviewForm

        ' フォームの再表示
        CloseWithoutChk()
        OrigData.ViewEditForm()


    End Sub
    '*********  End of pReviewForm  *********

    '********************************************************************************
    '*  NAME    : pGetElmData
    '*  MEMO    : 要素データの取得(CNodeの判断が必要なクラス向け)
    '********************************************************************************
    Protected Function pIsMdlElm( v_sNmTitle As String ) As CBaseElm

        ' An empty code returns Nothing without searching.
        If (0 = v_sNmTitle.Length) Then Return Nothing

        Dim recRecord As CNode = CType(DataInfo, CNode)

        ' 新生成版を優先して判断
        Dim recElm As CBaseElm

        ' The search with the False flag is tried first, and the True search runs only when it
        ' finds nothing.
        recElm = recRecord.MyCtrl.SearchMdlByCode( v_sNmTitle, False )
        If Not IsNothing(recElm) Then
            Return recElm
        End If

        Return recRecord.MyCtrl.SearchMdlByCode( v_sNmTitle, True )
    End Function
    '*********  End of pGetElmData  *********

    '********************************************************************************
    '*  NAME    : pGetTitleIfMdlElm
    '*  MEMO    : 
    '********************************************************************************
    Protected Function pGetTitleIfMdlElm( v_sNmTitle As String ) As String
        ' Returns the matching element's Title, or the input unchanged when nothing matches,
        ' including an empty input.
        Dim sResult As String = v_sNmTitle

        Dim recElm As CBaseElm = pIsMdlElm(v_sNmTitle)

        If Not IsNothing(recElm) Then
            sResult = recElm.Title
        End If

        Return sResult
    End Function
    '*********  End of pGetTitleIfMdlElm  *********

    Protected m_bNoDiffNoUpdate As Boolean = False
    ''' <summary>
    ''' The last size loaded or saved, used as the baseline for change detection.
    ''' </summary>
    Private m_szFormSize As Size

    '********************************************************************************
    '*  NAME    : pSaveFormSize
    '*  MEMO    : 
    '********************************************************************************
    Private Sub pSaveFormSize()

        ' 標準ウィンドウサイズの場合のみ設定を有効とする
        '   大きさ変更後閉じた場合に次もそのサイズになる恐れがある為
        ' 可能なら終了時に戻したいが判断手段が見つからない(2014.4.18)
        If Me.WindowState <> FormWindowState.Normal Then Exit Sub

        ' Example: the baseline is 800x600 and the user resizes to 900x600, so the size is saved
        ' and the baseline becomes 900x600; a later call at the same size writes nothing.
        With Me.m_szFormSize

            If (.Width <> Me.Width) Or (.Height <> Me.Height) Then
                CMainCtrl.AppConfInfo().SetFormSize(Me.GetType().Name, Me.Size())
                .Width = Me.Width
                .Height = Me.Height
            End If

        End With
    End Sub
    '*********  End of pSaveFormSize  *********

    ' リスト記録コントロール　リスト参照コントロールと統括してタブコントロールを操作する
    ''' <summary>
    ''' OP   :   このWindowアクティブ時にタブコントロール内のアイテムの枚数確認
    ''' </summary>
    Private Sub FBaseEditRec_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The tab count is refreshed each time this window becomes active.
        CMainCtrl.ReflectTabCnt()
    End Sub

    Private Sub FBaseEditRec_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Ctrl+S saves in place through pUpdateOprt(False), and the result is ignored; it only
        ' fires when the form itself receives KeyDown.
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.S
                    pUpdateOprt(False)
            End Select
        End If

    End Sub
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' この呼び出しは、InitializeComponent の後で記述します。
        bpnlOkCn.Visible = False
        ' Set after InitializeComponent because the panel exists only from then on; the flag marks
        ' this as a record form for the base class.
        m_bIsRecForm = True

    End Sub
End Class
