' Edits the source text of a code action element in a code editor control that can be switched
' between edit mode and a read-only view. The editor's Tag holds the stored code and its Text
' holds what is displayed: pSaveCode copies Text into Tag only while editable, and pViewCode
' renders Tag as raw text in edit mode or through pMakeViewCode in read-only mode. SetInfo loads
' code into Tag and GetInfo writes it back, and search and replace run on Tag after a save. With
' AutoChangeMode on and the editor not in fix mode, a double-click enters edit mode and leaving
' the editor returns to read-only.
Option Strict Off
Option Explicit On

Imports Models.Logics.Exp


Public Class TActionCode
    Inherits TActionBase

    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Worker.Logic.Fnc.Prc.Edit")
    ''' <summary>
    ''' Read by the double-click and Leave handlers; SetEditMode sets it opposite to the requested
    ''' mode.
    ''' </summary>
    Private m_bAutoChangeMode As Boolean = False

#Region "プロパティ"

    '''=========================================================================
    ''' <summary>編集モードを自動で切り替えるかを設定・取得するプロパティ</summary>
    ''' <value>True:自動切替  /  False:自動切替なし</value>
    ''' <returns>True:自動切替  /  False:自動切替なし</returns>
    '''=========================================================================
    Public Property AutoChangeMode() As Boolean
        Get
            Return m_bAutoChangeMode
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoChangeMode = Value
        End Set
    End Property

    ''' <summary>編集モード</summary>
    Public Overrides Property Editable() As Boolean
        Get
            Editable = MyBase.Editable
        End Get
        Set(ByVal value As Boolean)
            ' The save runs before the mode flag changes because pSaveCode checks Editable;
            ' switching to read-only first would drop the typed text.
            Me.pSaveCode()

            MyBase.Editable = value

            ' Rerenders for the new mode, so read-only shows the pMakeViewCode form and edit mode
            ' shows the raw Tag.
            Me.pViewCode()
            ' Equal values mean the editor disagrees with the mode; when the setter is reentered
            ' from txtCode_ReadonlyChanged the two already agree and SetReadonly is skipped.
            If MyBase.Editable = txtCode.IsReadonly Then
                txtCode.SetReadonly(Not MyBase.Editable)
            End If
        End Set
    End Property

    ''' <summary>
    ''' In read-only mode this is the rendered view text, not the stored code in Tag.
    ''' </summary>
    Public Function CurCode() As String
        Return txtCode.Text
    End Function

    Private ReadOnly Property pDataInfo() As CActionCode
        Get
            ' DirectCast throws InvalidCastException if DataInfo is not a CActionCode.
            Return DirectCast(DataInfo, CActionCode)
        End Get
    End Property

#End Region

#Region "公開メソッド"

    Public Overrides Sub InsertDtMdl(ByVal v_oDtWithIo As CComDtMdlWithIo)
        txtCode.InsertDtMdl(v_oDtWithIo)
    End Sub
    Public Overrides Sub InsertDt(ByVal v_recIo As Mdl.Worker.Dt.CDtBase)
        txtCode.InsertDt(v_recIo)
    End Sub

    '''=========================================================================
    ''' <summary>
    ''' 挿入メニューと選択メニューの設定
    ''' </summary>
    ''' <remarks></remarks>
    '''=========================================================================
    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        ' The base stores the menus first, then the editor receives the same menus so its insert
        ' and select items work inside the code.
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        Me.txtCode.SetInsertMenu(v_mnuInsertMenu)
        Me.txtCode.SetSelectionMenu(v_mnuSelectionMenu)
    End Sub

    ''' <summary>
    '''   初期化
    ''' </summary>
    Public Overrides Sub Init()
        MyBase.Init()
    End Sub

    Public Overrides Sub Term()
        MyBase.Term()
        ' The editor is terminated and disposed after the base has finished its own termination.
        txtCode.Term()
        txtCode.Dispose()
    End Sub

    ''' <summary>
    '''   情報設定
    ''' </summary>
    ''' <param name="v_recLogicExp">ロジック式構成要素情報</param>
    Public Overrides Sub SetInfo(ByVal v_recLogicExp As CActionBase)
        MyBase.SetInfo(v_recLogicExp)

        With DirectCast(v_recLogicExp, CActionCode)
            ' Tag becomes the stored copy of the code; Text is only filled from it by pViewCode.
            txtCode.Tag = .Code

            Me.pViewCode()

            ' The view runs first so that, if the panel was already editable, the save inside the
            ' Editable setter copies the new code and not stale text.
            Me.SetEditMode(True)
        End With
    End Sub

    ''' <summary>
    '''   情報取得
    ''' </summary>
    ''' <param name="v_recLogicExp">ロジック式構成要素情報</param>
    Public Overrides Sub GetInfo(ByVal v_recLogicExp As CActionBase)
        MyBase.GetInfo(v_recLogicExp)

        ' Saving first makes edits typed in edit mode reach Tag before it is written to the
        ' record.
        Me.pSaveCode()

        DirectCast(v_recLogicExp, CActionCode).Code = CStr(txtCode.Tag)
    End Sub

#Region "情報アクセス"

    ''' <summary>
    '''   編集モード設定
    ''' </summary>
    ''' <param name="v_bEditable">編集可否(True:編集可 / False:編集不可)</param>
    Public Overrides Sub SetEditMode(ByVal v_bEditable As Boolean)
        If v_bEditable Then
            Me.Editable = True

            ' An explicit edit mode turns off automatic switching and fix mode, so the panel stays
            ' editable until told otherwise.
            Me.AutoChangeMode = False
            txtCode.HasEditModeFixMode = False
        Else
            Me.Editable = False

            ' Read-only mode lets a double-click switch to editing and Leave switch back.
            Me.AutoChangeMode = True
            txtCode.HasEditModeFixMode = True

        End If
    End Sub

#End Region

#Region "編集モード切替対応"

    Public Overrides Sub UpdateDscnTitle()
        MyBase.UpdateDscnTitle()

        ' Only the read-only view is rebuilt here, so text being typed in edit mode is not
        ' overwritten.
        If Me.Editable = False Then
            ' 編集不可の場合は処理実行
            ' 編集可能の場合は、Focus時処理実行
            Me.pViewCode()
        End If
    End Sub

#End Region

#Region "検索・置換"

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        txtCode.HighlightText(v_sTarget)
    End Sub

    Public Overrides Sub HighlightAndFocus()
        txtCode.HighlightAndFocus()
    End Sub

    '''=========================================================================
    '''<summary>名前がコード中にあるかを取得します</summary>
    '''<param name="v_sNm">[in]検索する名前</param>
    '''<returns>True:あり / False:なし</returns>
    ''' <remarks></remarks>
    '''=========================================================================
    Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        ' A match found by the base check is returned without searching the code.
        If MyBase.ChkNmOnCode(v_sNm) Then
            ' メニュー項目クリックでのテキスト記述は必ずあるものとみなす
            Return True
        End If

        ' Saves first so the search also covers text typed but not yet stored.
        Me.pSaveCode()

        ' The search returns a position from 0, or a negative value when the name is absent, so
        ' ">= 0" means found.
        Return (Util.CSrchRep.SearchWordOnCCode(CStr(txtCode.Tag), v_sNm, 0, False) >= 0)
    End Function

    '''=========================================================================
    '''<summary>コード中の名前を置き換えます</summary>
    '''<param name="v_sBefNm">[in]置き換える対象の名前</param>
    '''<param name="v_sAftNm">[in]置き換える名前</param>
    ''' <remarks></remarks>
    '''=========================================================================
    Public Overrides Sub ReplaceNmOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
        MyBase.ReplaceNmOnCode(v_sBefNm, v_sAftNm)

        ' Saves first so the replacement works on the latest text, since pViewCode below
        ' overwrites the editor.
        Me.pSaveCode()
        Dim sCode As String = CStr(txtCode.Tag)

        sCode = Util.CSrchRep.ReplaceWord(sCode, v_sBefNm, v_sAftNm)

        txtCode.Tag = sCode

        Me.pViewCode()

    End Sub

#End Region

#End Region
    Private Sub pViewCode()
        With txtCode
            ' Concatenating with "" turns a Tag of Nothing into an empty string.
            Dim sCode As String = "" & .Tag
            If Me.Editable Then
                .DscnView = False
            Else
                sCode = Me.pMakeViewCode(sCode)
                .DscnView = True
            End If
            .SetTextWithScrollPos(sCode)
        End With
    End Sub
    ''' <summary>
    ''' In read-only mode Text holds the rendered view, so copying it would corrupt the stored code.
    ''' </summary>
    Private Sub pSaveCode()
        If Me.Editable Then
            txtCode.Tag = txtCode.Text
        End If
    End Sub
    ''' <summary>
    ''' Opens a modal dialog for the clicked editor; when it reports UpdateDone, the result is
    ''' inserted at that editor.
    ''' </summary>
    Private Sub txtCode_AddedMenuClick(ByVal v_txtSender As TComCodeEdit, ByVal v_sMenuKey As String) Handles txtCode.AddedMenuClick
        Dim oExFrm As New FLogicDly

        oExFrm.SubInfo = v_txtSender
        AddHandler oExFrm.UpdateDone, AddressOf m_frmCntrSet_UpdateDone1
        oExFrm.ViewModal()
    End Sub
    ''' <summary>
    ''' 要素属性変更時イベント
    ''' </summary>
    ''' <param name="v_frmUpForm">更新元フォーム</param>
    ''' <remarks></remarks>
    Private Sub m_frmCntrSet_UpdateDone1(ByVal v_frmUpForm As FBaseEdit)
        Dim oFrm As FLogicDly

        oFrm = DirectCast(v_frmUpForm, FLogicDly)

        ' 入力値をセット
        DirectCast(oFrm.SubInfo, TComCodeEdit).InsertText(oFrm.TargetStr)
    End Sub

    Private Sub txtCode_DblClick(ByVal v_oSender As TComRchTxtDef, ByVal v_pntPos As System.Drawing.Point) Handles txtCode.DblClick
        ' Fix mode blocks any automatic switch, whatever AutoChangeMode holds.
        If Not txtCode.EditModeFixMode Then
            If Me.m_bAutoChangeMode AndAlso Not Me.Editable Then
                Me.Editable = True
            End If
        End If
    End Sub

    Private Sub txtCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.Enter
    End Sub

    Private Sub txtCode_InsertMenuShow(ByVal v_txtSender As TComCodeEdit, ByVal v_mnuParentMenu As CComMnu) Handles txtCode.InsertMenuShow
        ' The delay-operation item is shown only when this element allows delay operations.
        v_mnuParentMenu.MenuVisible(m_mnuInsertMenu.DlyOprtKey) = Me.HasDlyOprt
    End Sub

    Private Sub txtCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.Leave
        ' Saving runs on every Leave, even when no mode switch follows.
        Call Me.pSaveCode()

        If Not txtCode.EditModeFixMode Then
            If Me.m_bAutoChangeMode AndAlso Me.Editable Then
                Me.Editable = False
            End If
        End If

    End Sub

    Private Sub TLogicExpCodeElm_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
    End Sub

    Private Sub TLogicExpCodeElm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        With txtCode
            ' Fills the client area from the editor's offset; a 400x300 client with left 10 and
            ' top 20 gives 390x280.
            .Size = New System.Drawing.Size(Me.ClientSize.Width - .Left, Me.ClientSize.Height - .Top)
        End With
    End Sub

    Private Sub txtCode_ReadonlyChanged(ByVal v_txtSender As TComCodeEdit, ByVal v_bReadonly As Boolean) Handles txtCode.ReadonlyChanged
        ' Keeps the mode flag in step when the editor's read-only state is changed from the editor
        ' itself.
        Me.Editable = Not v_bReadonly
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナのために必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        txtCode.HasEditModeFixMode = True
    End Sub
End Class
