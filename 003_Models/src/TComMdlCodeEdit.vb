' Provides a code text editor for model logic that inserts variables, model elements, logic calls
' and state names at the caret and offers completion menus through a shared CComMnuGrpSelection.
' Typing drives a two-step handshake. The KeyPress handler picks a search target and keyword and
' parks them in m_oTarget and m_sKeyWord, and the KeyUp handler consumes and clears them, either
' inserting fixed text or opening the menu. Opening the menu records a caret index and replace
' length, which SetSelectionMenuItem later uses to write the chosen item back. Right-click builds
' a context menu whose clicks return through AddedMenuClick, and inserted logic calls are tracked
' so that renames rewrite the text until Term detaches them.
Imports Util
Imports Models.Mdl
Imports Models.Mdl.Worker.Dt
Imports Models.Mdl.Behavior
Imports Models.Logics.Exp
Imports Models.CodeGen

Public Class TComMdlCodeEdit
    Inherits TComCodeEdit

    ''' <summary>
    ''' Menu keys for the items this class adds to the base text menu; AddedMenuClick dispatches on
    ''' them and sends any other key to the insert menu.
    ''' </summary>
    Private Const MNU_EDIT_MODE As String = "EditMode"
    Private Const MNU_VIEW_DEF As String = "Def"
    Private Const MNU_VIEW_HIGHLIGHT As String = "Highlighting"
    Private Const MNU_VIEW_MDLMGR As String = "ViewInMdlMgr"
    ''' <summary>
    ''' Insert menu whose items are copied under the "Insert" entry on each right-click; while it is
    ''' Nothing that submenu stays empty.
    ''' </summary>
    Private WithEvents m_mnuInsertMenu As CComMnuInsert
    Private WithEvents m_oSelectionMenu As CComMnuGrpSelection
    ''' <summary>
    ''' Input/output flag of the last variable inserted through InsertDtWithIo, reused when a menu
    ''' choice inserts a further variable in SetSelectionMenuItem.
    ''' </summary>
    Private m_bIsInput As Boolean = False
    ''' <summary>
    ''' Logic elements inserted by InsertLogic whose DtUpdate event is wired to pMdlDtUpdate; Term
    ''' empties it and detaches each handler.
    ''' </summary>
    Private m_lstInsertMdlList As CList = New CList()
    Private m_sHighlightText As String = ""
    ''' <summary>
    ''' Filled on right-click from the highlighted word, or from CMainCtrl.SearchMdlTitleByCode when
    ''' DscnView is on.
    ''' </summary>
    Private m_sHighlightTitle As String = ""
    ''' <summary>
    ''' Lock flag toggled by the edit-mode menu item, which appears only when m_bHasEditModeFixMode
    ''' is set.
    ''' </summary>
    Private m_bEditModeFixMode As Boolean = False
    Private m_bHasEditModeFixMode As Boolean = False
    ''' <summary>
    ''' Drag payload cached by pChkDragDt so pNotifyDrag can act on it later; Nothing means the base
    ''' class handles the drag.
    ''' </summary>
    Private m_oDragData As Object = Nothing
    Private m_bDscnView As Boolean = False

    ''' <summary>請求していた挿入属性メニューデータを挿入します。</summary>
    ''' <remarks></remarks>
    Public Event InsertMenuShow(ByVal v_txtSender As TComCodeEdit, ByVal v_mnuParentMenu As CComMnu)

    ''' <summary>編集モードのロック状態変更イベントを処理します。</summary>
    Public Event EditModeFixModeChanged(ByVal v_txtSender As TComCodeEdit, ByVal v_bFixed As Boolean)

    ''' <summary>txtData内の属性定義表示の属性名を、アルファベットか日本語で表示するかどうか取得または設定します。</summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property DscnView() As Boolean
        Get
            Return m_bDscnView
        End Get
        Set(ByVal value As Boolean)
            m_bDscnView = value
        End Set
    End Property

    Public Property EditModeFixMode() As Boolean
        Get
            Return m_bEditModeFixMode
        End Get
        Set(ByVal value As Boolean)
            m_bEditModeFixMode = value
            ' Raised on every set, even when the value does not change, so listeners must tolerate
            ' repeats.
            RaiseEvent EditModeFixModeChanged(Me, value)
        End Set
    End Property

    Public Property HasEditModeFixMode() As Boolean
        Get
            Return m_bHasEditModeFixMode
        End Get
        Set(ByVal value As Boolean)
            m_bHasEditModeFixMode = value
        End Set
    End Property

    ''' <summary>内部要素を初期化します。</summary>
    ''' <remarks></remarks>
    Public Overrides Sub Term()
        With m_lstInsertMdlList
            Dim oInfo As CNode

            ' Removes from the front until the list is empty, detaching each handler so later
            ' renames no longer rewrite this editor's text.
            While .Count > 0
                oInfo = .Remove(0)
                RemoveHandler oInfo.DtUpdate, AddressOf pMdlDtUpdate
            End While
        End With
        ' Base cleanup runs last, after every handler here is detached.
        MyBase.Term()
    End Sub

    ''' <summary>
    ''' 入力または出力と関連づけされた変数をテキスト編集域に挿入します。
    ''' </summary>
    ''' <param name="v_oDtWithIo">入出力区分情報が付加された変数情報</param>
    ''' <remarks></remarks>
    Public Sub InsertDtMdl(ByVal v_oDtWithIo As CComDtMdlWithIo)
        '最後にカーソルがあった位置に文字を挿入
        With v_oDtWithIo
            InsertDtWithIo(.Dt, .IsInput)
        End With
    End Sub

    ''' <summary>
    ''' 入力または出力と関連づけされた変数をテキスト編集域に挿入します。
    ''' </summary>
    ''' <param name="v_recDt">変数情報</param>
    ''' <param name="v_bIsInput">入出力区分(True:入力,False:出力)</param>
    ''' <remarks></remarks>
    Public Sub InsertDtWithIo(ByVal v_recDt As CDtBase, ByVal v_bIsInput As Boolean)
        Dim sStr As String
        Dim sTarget As String

        '表示している要素の入力または出力を設定
        m_bIsInput = v_bIsInput

        '最後にカーソルがあった位置に文字を挿入
        sStr = pMakeInsertCode(v_recDt)

        '挿入する要素のタイプを取得
        sTarget = ""
        ' Groups get a trailing dot and the group member menu. For other variables, when
        ' ChkPrevChar reports the operator set the bare name is inserted; otherwise a comparison
        ' (input) or assignment (output) is appended and the constant menu opens.
        If v_recDt.IsGrp Then
            sStr &= "."
            sTarget = "grp"
        Else
            ' Example: Speed with AryCnt 3 as input and ChkPrevChar False gives "Speed[N] == ",
            ' then the cnst menu keyed on "Speed".
            If Not ChkPrevChar("=><+-*/") Then
                If v_recDt.IsEvent Then
                    If v_bIsInput Then
                        ' Input events are inserted by name alone, without the [N] suffix, and
                        ' open no menu.
                        sStr = v_recDt.Nm
                    Else
                        sStr = v_recDt.Nm & " = "
                        sTarget = "cnst"
                    End If
                Else
                    If v_bIsInput Then
                        sStr &= " == "
                    Else
                        sStr &= " = "
                    End If
                    sTarget = "cnst"
                End If
            End If
        End If

        'オブジェクトの表示
        If sTarget.Length > 0 Then
            ' The menu path inserts nothing when read-only, while the plain path calls InsertText
            ' either way.
            pInsertAndViewMenu(sStr, sTarget, v_recDt.Nm)
        Else
            InsertText(sStr)
        End If
    End Sub

    ''' <summary>変数をテキスト編集域に挿入します。</summary>
    ''' <param name="v_recDt">対象の変数情報</param>
    ''' <remarks></remarks>
    Public Sub InsertDt(ByVal v_recDt As CDtBase)
        Dim sStr As String

        '挿入する文字を取得
        sStr = pMakeInsertCode(v_recDt)
        '最後にカーソルがあった位置に文字を挿入
        If v_recDt.IsGrp Then
            pInsertAndViewMenu(sStr & ".", "grp", v_recDt.Nm)
        Else
            ' Non-group variables go straight to txtData with no operator and no menu, unlike
            ' InsertDtWithIo.
            txtData.InsertText(sStr)
        End If
    End Sub

    ''' <summary>このテキストボックスで使用する選択メニューを設定します。</summary>
    ''' <param name="v_oSelectionMenu">対象の選択メニュー</param>
    ''' <remarks></remarks>
    Public Sub SetSelectionMenu(ByVal v_oSelectionMenu As CComMnuGrpSelection)
        m_oSelectionMenu = v_oSelectionMenu
    End Sub

    ''' <summary>モデル要素をテキスト編集域に挿入します。</summary>
    ''' <param name="v_mdlData">対象のモデル要素</param>
    ''' <remarks></remarks>
    Public Sub InsertMdlElm(ByVal v_mdlData As CBaseElm)
        InsertText(v_mdlData.Nm)
    End Sub

    Public Sub InsertLogic(ByVal v_recLogic As CBehavior)
        Dim sStr As String

        '最後にカーソルがあった位置に文字を挿入
        sStr = CComFmt.Com2.GetFncCallOprt(v_recLogic) & ";"
        txtData.InsertText(sStr)
        ' Tracked so that a rename made in the edit form opened below rewrites the call text
        ' through pMdlDtUpdate.
        m_lstInsertMdlList.Add(v_recLogic, Nothing)
        AddHandler v_recLogic.DtUpdate, AddressOf pMdlDtUpdate

        ' The form opens only after the insert and the subscription, so a rename made there
        ' already reaches this editor.
        v_recLogic.ViewEditForm()
    End Sub

    ''' <summary>標準要素をテキスト編集域に挿入します。</summary>
    ''' <param name="v_recStdElm">対象の標準要素</param>
    ''' <remarks></remarks>
    Public Sub InsertStdElm(ByVal v_recStdElm As CLogicState.CStateGrp)
        Dim sStr As String

        ' When state positions exist, the std search target is set to this group before the menu
        ' opens so that it lists that group's states; otherwise only the variable name is
        ' inserted.
        If v_recStdElm.StatePosList.Count > 0 Then
            CType(m_oSelectionMenu.GetTarget("std"), CComStdStateSearch).SetStdElm(v_recStdElm)
            sStr = v_recStdElm.StateVarNmForMdl & " == "
            pInsertAndViewMenu(sStr, "std", v_recStdElm.StateVarNmForMdl)
        Else
            sStr = v_recStdElm.StateVarNmForMdl
            txtData.InsertText(sStr)
        End If
    End Sub

    Public Overrides Sub SetTextWithScrollPos(ByVal v_sText As String)
        MyBase.SetTextWithScrollPos(v_sText)
        ' Reapplies the stored highlight to the new text.
        UpdateHighlightText()
    End Sub

    ''' <summary>編集モードを設定します。</summary>
    ''' <param name="v_bReadonly">Trueの場合は読み込み専用モードに設定します。</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetReadonly(ByVal v_bReadonly As Boolean)
        MyBase.SetReadonly(v_bReadonly)
        ' The read-only state decides between title and raw text in UpdateHighlightText, so the
        ' highlight is refreshed after switching.
        UpdateHighlightText()
    End Sub

    ''' <summary>
    ''' テキスト中のv_sTargetで設定されたテキストを強調表示します。
    ''' </summary>
    ''' <param name="v_sTarget">対象のテキスト</param>
    ''' <remarks></remarks>
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        ' m_sHighlightText is shown in edit mode and m_sHighlightTitle in read-only mode. The base's
        ' UpdateHighlightText shows its own selected text, never set here, so the target is shown
        ' directly.
        m_sHighlightText = v_sTarget
        txtData.HighlightText(v_sTarget)
    End Sub

    ''' <summary>
    ''' テキスト中のv_sTargetで設定されたテキストを、強調表示用タイトル付きで強調表示します。
    ''' </summary>
    ''' <param name="v_sText">対象のテキスト</param>
    ''' <param name="v_sTitle">強調表示用タイトル</param>
    ''' <remarks></remarks>
    Public Sub HighlightTextAndTitle(ByVal v_sText As String, ByVal v_sTitle As String)
        ' Stores both so a later call to the UpdateHighlightText override, such as after
        ' SetReadonly, shows the one that matches the mode.
        m_sHighlightText = v_sText
        m_sHighlightTitle = v_sTitle
        MyBase.UpdateHighlightText()
    End Sub

    Public Overrides Sub UpdateHighlightText()
        ' In read-only mode the title may be the DscnView model title rather than the code word.
        If Me.txtData.IsReadonly Then
            txtData.HighlightText(m_sHighlightTitle)
        Else
            txtData.HighlightText(m_sHighlightText)
        End If
    End Sub

    Public Sub SetInsertMenu(ByVal v_mnuInsert As CComMnuInsert)
        m_mnuInsertMenu = v_mnuInsert
    End Sub

    ''' <summary>要素選択後に発生するイベントを処理します。</summary>
    ''' <param name="v_oInfo">選択された要素</param>
    ''' <remarks></remarks>
    Public Sub ElmSelected(ByVal v_oInfo As Object)
    End Sub

    Protected Overrides Function pChkDragDt(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        ' The result is cached for pNotifyDrag; a model payload accepts the drag outright,
        ' otherwise the base decides.
        m_oDragData = pGetDataType(e)
        If IsNothing(m_oDragData) Then
            Return MyBase.pChkDragDt(e)
        Else
            Return True
        End If
    End Function

    Protected Overrides Sub pNotifyDrag(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim oDtDragData As CComDtMdlWithIo
        Dim oMdlDragData As CBaseElm

        If IsNothing(m_oDragData) Then
            MyBase.pNotifyDrag(e)
        Else
            ' This is an exact type comparison. Only CComDtMdlWithIo itself goes through
            ' InsertDtWithIo with its operator and menu, and every other cached object is cast to
            ' CBaseElm and inserted by name.
            If m_oDragData.GetType.Equals(GetType(CComDtMdlWithIo)) Then
                oDtDragData = CType(m_oDragData, CComDtMdlWithIo)
                Me.InsertDtWithIo(oDtDragData.Dt, oDtDragData.IsInput)
            Else
                oMdlDragData = CType(m_oDragData, CBaseElm)
                Me.txtData.InsertText(oMdlDragData.Nm)
            End If
        End If
    End Sub

    Private Function pGetDataType(ByVal e As System.Windows.Forms.DragEventArgs) As Object
        ' A data-with-direction payload wins; otherwise CComAp.ChkDragMdl decides, and a Nothing
        ' from it leaves the drag to the base.
        If e.Data.GetDataPresent(GetType(CComDtMdlWithIo)) Then
            Return e.Data.GetData(GetType(CComDtMdlWithIo))
        Else
            Return CComAp.ChkDragMdl(e)
        End If
    End Function

    Private Function pMakeInsertCode(ByVal v_recDt As CDtBase) As String
        Dim sStr As String

        'オブジェクトの表示
        sStr = v_recDt.Nm
        ' Array variables get a literal [N] index placeholder, so Temp with AryCnt 4 gives
        ' "Temp[N]" and with AryCnt 0 gives "Temp".
        If v_recDt.AryCnt > 0 Then
            sStr &= "[N]"
        End If
        Return sStr
    End Function

    ''' <summary>テキスト領域に文字列を挿入し、関連する属性選択メニューを表示します。</summary>
    ''' <param name="v_sStr">挿入する文字列</param>
    ''' <param name="v_sTarget">挿入する属性のタイプ</param>
    ''' <param name="v_sKeyWord">検索キーワード</param>
    ''' <remarks></remarks>
    Private Sub pInsertAndViewMenu(ByVal v_sStr As String, ByVal v_sTarget As String, ByVal v_sKeyWord As String)
        Dim oTarget As CComMnuGrpSelection.Search

        '読み込み専用の場合はなにもせずに終了する
        If Me.txtData.IsReadonly Then
            Return
        End If

        '最後にカーソルがあった位置に文字を挿入
        InsertText(v_sStr)

        With m_oSelectionMenu
            ' GetTarget maps the key ("grp", "cnst", "std") to a search; on Nothing the text stays
            ' inserted without a menu.
            oTarget = .GetTarget(v_sTarget)
            '必要な場合はメニューのセットアップを行う
            If oTarget IsNot Nothing Then
                ' The menu opens only when MakeMenu reports that it built entries for the keyword.
                If .MakeMenu(oTarget, v_sKeyWord) Then
                    pViewSelectionMenu(oTarget, v_sKeyWord, True)
                End If
            End If
        End With
    End Sub

    Private Sub pMdlDtUpdate(ByVal v_recInf As CNode)
        With Me.txtData
            ' Reacts only to a rename, rewriting the whole text with every match of the old name
            ' replaced through CSrchRep.ReplaceWord.
            If v_recInf.BefNm <> v_recInf.Nm Then
                .Text = CSrchRep.ReplaceWord(.Text, v_recInf.BefNm, v_recInf.Nm)
            End If
        End With
    End Sub

    ''' <summary>テキスト範囲選択用の要素を取得します。</summary>
    ''' <returns></returns>
    ''' <remarks>変数の場合は関数を返します。</remarks>
    Protected Function pGetSearchNm(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByRef r_sFromSearchNm As String) As String
        Dim sTarget As String
        Dim iSearchFromIdx As Integer

        r_sFromSearchNm = ""

        sTarget = ""
        iSearchFromIdx = 0
        With v_txtTextBox
            ' Searches for the word ending at the character before the caret; iSearchFromIdx is
            ' filled by the search and becomes the start of the text returned in r_sFromSearchNm.
            sTarget = CSrchRep.SearchAnyWord(.Text, .SelectionStart - 1, CSrchRep.ESearchFrom.SEARCH_ON_WORD, True, iSearchFromIdx)

            r_sFromSearchNm = CSrchRep.SubStr(.Text, iSearchFromIdx, .SelectionStart - 1)
        End With

        '[]で結んだ内容は含めない
        If sTarget.EndsWith("]") Then
            If sTarget.IndexOf("[") >= 0 Then
                sTarget = sTarget.Substring(0, sTarget.IndexOf("["))
            End If
        End If
        Return sTarget
    End Function

    Private Sub TComMdlCodeEdit_AddedMenuClick(ByVal v_txtSender As TComCodeEdit, ByVal v_sMenuKey As String) Handles MyBase.AddedMenuClick
        Dim oInfo As CBaseElm

        ' SubInfo is the element set by the right-click handler, and it is passed on to the insert
        ' menu for custom keys.
        oInfo = CType(m_mnuTextMenu.SubInfo, CBaseElm)
        Select Case v_sMenuKey
            Case MNU_VIEW_DEF
                oInfo.ViewEditForm()
            Case MNU_VIEW_HIGHLIGHT
                Me.UpdateHighlightText()
                ' Refreshes the local highlight, then asks CMainCtrl to highlight the same word
                ' elsewhere.
                CMainCtrl.HighlightString(m_sHighlightText)
            Case MNU_VIEW_MDLMGR
                CMainCtrl.SelectMdlInMdlMgr(oInfo.GetElmInMdlMgrForm)
            Case MNU_EDIT_MODE
                ' Toggled through the property so that EditModeFixModeChanged fires.
                If Me.EditModeFixMode Then
                    Me.EditModeFixMode = False
                Else
                    Me.EditModeFixMode = True
                End If
            Case Else
                If m_mnuInsertMenu IsNot Nothing Then
                    m_mnuInsertMenu.RaiseEventFromOutside(v_sMenuKey, oInfo)
                End If
        End Select
        ' Highlights are cleared after every click, so the next right-click recomputes them.
        m_sHighlightText = ""
        m_sHighlightTitle = ""
    End Sub

    Private Sub TComMdlCodeEdit_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not IsNothing(CMainCtrl.MainFrm) Then
            ' Clears the main form's current-text reference when this editor is disposed; the
            ' Enter handler below sets it.
            CMainCtrl.MainFrm.SetCurText(Nothing)
        End If
    End Sub

    Private Sub TComMdlCodeEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        If Not IsNothing(CMainCtrl.MainFrm) Then
            CMainCtrl.MainFrm.SetCurText(Me)
        End If
    End Sub

    Private Sub TComCodeEdit_KeyPress(ByVal v_txtTextBox As RichTextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim sTarget As String
        Dim sKeyWord As String
        Dim cSwitchChar As Char
        Dim iSearchPos As Integer

        '最初の文字の場合は処理を行わない
        If v_txtTextBox.SelectionStart = 0 Then
            Return
        End If

        'スイッチング用の文字を取得
        iSearchPos = 0
        With v_txtTextBox
            iSearchPos = .SelectionStart - 1
            cSwitchChar = .Text.Chars(iSearchPos)
        End With

        '選択メニューを操作する必要があるかどうかチェック
        If Not m_oSelectionMenu.ChkSwitch(e.KeyChar, cSwitchChar) Then
            Return
        End If

        sTarget = ""

        'キーワードの検索
        sKeyWord = pGetSearchNm(v_txtTextBox, sTarget)

        'KeyUpイベントで処理するため、キーワードを記録
        m_sKeyWord = sKeyWord

        'メニュー項目の追加を行う
        m_oTarget = m_oSelectionMenu.ChkKeyWordAndMakeMenu(sKeyWord, sTarget, e.KeyChar, cSwitchChar)
    End Sub

    Private Sub TComCodeEdit_KeyUp(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Dim oTarget As CComMnuGrpSelection.Search
        Dim sText As String
        Dim sKeyWord As String
        Dim sIndent As String
        Dim iPrevPos As Integer
        Dim cPrevChar As Char

        'KeyPressに対応するKeyUp処理（メニュー選択中）
        If m_oTarget IsNot Nothing Then
            oTarget = m_oTarget
            sKeyWord = m_sKeyWord

            ' Cleared first so that the pending target is handled exactly once, whichever branch
            ' runs.
            m_oTarget = Nothing
            m_sKeyWord = ""

            '選択可能なオブジェクトが存在しなければ、処理終了
            If oTarget.NoMenu Then
                '変換文字列を取得
                sText = oTarget.GetInsertText("", Nothing)
                If sText.Length > 0 Then
                    iPrevPos = v_txtTextBox.SelectionStart - 1
                    sIndent = pGetIndent(v_txtTextBox.Text, iPrevPos)
                    sText = CSrchRep.AddIndent(sText, sIndent, True)
                    ' InsertToSamePos selects InsertTextSamePos instead of the normal insert.
                    If oTarget.InsertToSamePos Then
                        InsertTextSamePos(sText)
                    Else
                        InsertText(sText)
                    End If
                End If
            Else
                '選択メニューオプションのセットアップ及び表示を行う
                pViewSelectionMenu(oTarget, sKeyWord, False)
            End If

            'KeyPress以外に対応するKeyUp処理
        ElseIf e.KeyData = Keys.Enter Then
            With v_txtTextBox
                ' Auto-indent after Enter needs two characters before the caret. When the caret
                ' follows a line feed, the previous line's indent is copied, plus one tab blank if
                ' that line ends with "{"; "  if (a) {" then Enter starts the new line with two
                ' spaces plus CComAp.GetTabBlank.
                If .SelectionStart >= 2 Then
                    If .Text(.SelectionStart - 1) = vbLf Then
                        cPrevChar = .Text(.SelectionStart - 2)
                        sIndent = pGetIndent(.Text, .SelectionStart - 2)
                        If cPrevChar = "{" Then
                            sIndent &= CComAp.GetTabBlank
                        End If
                        InsertText(sIndent)
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub pViewSelectionMenu(ByVal v_oSearch As CComMnuGrpSelection.Search, ByVal v_sKeyWord As String, ByVal v_bIsDirectDisplay As Boolean)
        Dim pt As System.Drawing.Point

        ' Caret index and length are kept for SetSelectionMenuItem, which replaces this range with
        ' the chosen item.
        m_iCaretIdx = GetCaretIdx()
        m_iSelectionLen = GetSelection().Length

        If v_oSearch.ReplaceKeyWord Then
            ' Widens the range back over the keyword and one more character, so caret 10 with
            ' keyword "abc" gives index 6 and length 4.
            m_iCaretIdx -= v_sKeyWord.Length + 1
            m_iSelectionLen = v_sKeyWord.Length + 1
        End If

        pt = GetCaretPos()

        'メニュー生成
        m_oSelectionMenu.ShowMenu(v_oSearch, Me, pt)
    End Sub

    ''' <summary>
    ''' Completion state shared across handlers: KeyPress sets m_oTarget and m_sKeyWord, KeyUp
    ''' clears them, and pViewSelectionMenu sets the caret index and length; -1 means no menu has
    ''' been shown yet.
    ''' </summary>
    Private m_iCaretIdx As Integer = -1
    Private m_oTarget As CComMnuGrpSelection.Search = Nothing
    Private m_iSelectionLen As Integer = -1
    Private m_sKeyWord As String = ""

    Public Sub SetSelectionMenuItem(ByVal v_sMenuItem As String, ByVal v_oTag As Object, ByVal v_oSearch As CComMnuGrpSelection.Search)
        Dim sText As String

        ' Data-menu searches treat the tag as a CDtBase and insert it with the last direction,
        ' which can open the next menu; other searches replace the recorded range with
        ' GetInsertText.
        If v_oSearch.HasSelectedDataMenu Then
            InsertDtWithIo(CType(v_oTag, CDtBase), m_bIsInput)
        Else
            'テキストにメニュー選択したオブジェクト名を置き換える
            sText = v_oSearch.GetInsertText(v_sMenuItem, v_oTag)
            txtData.InsertText(sText, m_iCaretIdx, m_iSelectionLen)
        End If
    End Sub

    Public Sub New()
        InitializeComponent()

        ' The code font comes from the application config and is set as both base and current
        ' font.
        txtData.SetTextBaseFont(CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.TXT_CODE))
        txtData.SetTextFont(txtData.GetTextBaseFont())

        Dim oWordRes As CComWordRes
        Dim oFrmWordRes As CComFrmWordRes

        oWordRes = CComWordRes.Inst
        oFrmWordRes = CComFrmWordRes.Inst
        With m_mnuTextMenu
            ' A fresh ContextMenuStrip is attached to the text box before the items are added.
            txtData.SetContextMenu(New System.Windows.Forms.ContextMenuStrip())
            .HasCopyPaste = True
            .HasCut = True
            .HasUndoRedo = True
            .HasDelete = False
            .HasSearch = True
            ' The edit-mode item has no title here; right-click sets it from the lock state.
            .AddMenu("", "", MNU_EDIT_MODE)
            .AddMenu("", oFrmWordRes.VIEW_DEF, MNU_VIEW_DEF)
            .AddMenu("", oFrmWordRes.HIGHLIGHT_VIEW, MNU_VIEW_HIGHLIGHT)
            ' The Insert entry raises no event, and its children are rebuilt from m_mnuInsertMenu
            ' on each right-click.
            .AddNoEventMenu("", oWordRes.INSERT, "Insert")
        End With
    End Sub

    Private Sub TComMdlCodeEdit_RightClick(ByVal v_oSender As TComRchTxtDef, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.RightClick
        Dim idx As Integer
        Dim sText As String
        Dim oElm As CBaseElm
        Dim oFrmWordRes As CComFrmWordRes

        ' m_bNoRightClickMenu suppresses the whole menu.
        If Not m_bNoRightClickMenu Then
            sText = Me.txtData.Text

            m_sHighlightTitle = ""

            '選択箇所を取得
            m_sHighlightText = Me.GetSelection()

            '選択済みかどうかチェック
            If m_sHighlightText.Length = 0 Then
                '未選択なら、カーソルのある場所より対象の単語を取得
                idx = txtData.GetIndexFromPos(e.Location)
                ' Without a selection, the word under the mouse is used; with neither, the
                ' highlight is empty and the title stays empty.
                m_sHighlightText = CSrchRep.SearchAnyWord(sText, idx, CSrchRep.ESearchFrom.SEARCH_ON_WORD, False)
            End If

            '使われている変数名かどうかチェック
            oElm = Nothing
            If m_sHighlightText.Length > 0 Then
                m_sHighlightTitle = m_sHighlightText
                ' With DscnView the title is the model title found for the code word, used when
                ' highlighting in read-only mode.
                If m_bDscnView Then
                    m_sHighlightTitle = CMainCtrl.SearchMdlTitleByCode(m_sHighlightText)
                End If
            End If

            'メニュー表示
            oFrmWordRes = CComFrmWordRes.Inst
            With m_mnuTextMenu
                If txtData.IsReadonly Then
                    .MenuChecked(CComMnu.EMenu.EDIT) = True
                Else
                    .MenuChecked(CComMnu.EMenu.EDIT) = False
                End If

                ' The lock item shows only for editors with a fix mode, and its title offers the
                ' opposite of the current state.
                If m_bHasEditModeFixMode Then
                    .MenuVisible(MNU_EDIT_MODE) = True
                    If m_bEditModeFixMode Then
                        .MenuTitle(MNU_EDIT_MODE) = oFrmWordRes.EDIT_MODE_UNLOCK
                    Else
                        .MenuTitle(MNU_EDIT_MODE) = oFrmWordRes.EDIT_MODE_LOCK
                    End If
                Else
                    .MenuVisible(MNU_EDIT_MODE) = False
                End If

                '検索メニュー項目用のメニュー構築
                .MenuChecked(CComMnu.EMenu.SEARCH) = False
                .MenuEnable(MNU_VIEW_HIGHLIGHT) = True
                .MenuEnable(CComMnu.EMenu.SEARCH) = True

                ' Without an element, the definition item is hidden and the model-manager item
                ' removed; highlight and search are also disabled when no word was found.
                If IsNothing(oElm) Then
                    .MenuVisible(MNU_VIEW_DEF) = False
                    .RemoveMenu(MNU_VIEW_MDLMGR)
                    If m_sHighlightText.Length = 0 Then
                        .MenuEnable(MNU_VIEW_HIGHLIGHT) = False
                        .MenuEnable(CComMnu.EMenu.SEARCH) = False
                    End If
                Else
                    .MenuVisible(MNU_VIEW_DEF) = True
                    If .HasMenu(MNU_VIEW_MDLMGR) = False Then
                        .AddMenu(oFrmWordRes.VIEW_IN_MDLMGR, MNU_VIEW_MDLMGR)
                    End If
                End If

                'メニュー中の挿入メニューの取り扱い
                If txtData.IsReadonly Then
                    ' Read-only disables Insert. Otherwise the Insert children are cleared and
                    ' rebuilt from the current insert menu, listeners receive InsertMenuShow, and
                    ' the insert menu is bound to this editor.
                    .MenuEnable(CComMnu.EMenu.PASTE) = False
                    .MenuEnable("Insert") = False
                Else
                    .MenuEnable(CComMnu.EMenu.PASTE) = True
                    .MenuEnable("Insert") = True
                    .RemoveUnderParent("Insert")
                    If Not m_mnuInsertMenu Is Nothing Then
                        .AddMenuFromMenu("Insert", m_mnuInsertMenu)
                        RaiseEvent InsertMenuShow(Me, m_mnuTextMenu)
                        m_mnuInsertMenu.SetTargetText(Me)
                    End If
                End If
                ' Undo, redo and paste availability are then taken from the text box state.
                .MenuEnable(CComMnu.EMenu.UNDO) = txtData.CanUndo
                .MenuEnable(CComMnu.EMenu.REDO) = txtData.CanRedo
                .MenuEnable(CComMnu.EMenu.PASTE) = txtData.CanPaste

                ' SubInfo carries the element to AddedMenuClick.
                .SubInfo = oElm
                .ShowMenu(v_oSender, e.X, e.Y)
            End With
        End If
    End Sub
End Class
