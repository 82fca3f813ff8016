' A multi-line text control that remembers one search term, highlights it in the inner text box
' and runs its own right-click menu. A right-click stores the current selection as that term,
' enables menu items from the selection and the undo, redo and paste state, and shows the menu at
' the mouse. Menu clicks then either turn off read-only and raise ReadonlyChanged, highlight and
' search the stored term, or go to the default handler. Clicks on added items are passed on as
' AddedMenuClick with this control as sender. pGetIndent is a helper that reads the leading spaces
' of a line.
Public Partial Class TComCodeEdit
    Inherits TComTxtMlt

#Region "定数定義"
#End Region

#Region "列挙定義"
#End Region

#Region "構造体定義"
#End Region

#Region "クラス定義"
#End Region

#Region "メンバー定数定義"
#End Region

#Region "メンバー変数定義"
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Txt.Multi")
#End Region

#Region "プロバティー定義"
    Protected WithEvents m_mnuTextMenu As New CComMnu()
    ''' <summary>
    ''' The stored term. SelectedText, HighlightText and each right-click overwrite it, and
    ''' UpdateHighlightText and the search item read it.
    ''' </summary>
    Private m_sSelectedText As String = ""
    ''' <summary>
    ''' When True, a right-click shows no menu and leaves the stored term unchanged.
    ''' </summary>
    Protected m_bNoRightClickMenu As Boolean = False

#End Region

#Region "公開イベント定義"
    Public Event AddedMenuClick(ByVal v_txtSender As TComCodeEdit, ByVal v_sMenuKey As String)
    Public Event ReadonlyChanged(ByVal v_txtSender As TComCodeEdit, ByVal v_bReadonly As Boolean)

#End Region

#Region "低レベルアクセス"
#End Region

#Region "公開メソッド定義"
    Public Property NoRightClick() As Boolean
        Get
            Return m_bNoRightClickMenu
        End Get
        Set(ByVal v_bNoRightClick As Boolean)
            m_bNoRightClickMenu = v_bNoRightClick
        End Set
    End Property
    Public Property SelectedText() As String
        Get
            Return m_sSelectedText
        End Get
        Set(ByVal v_sSelected As String)
            m_sSelectedText = v_sSelected
            ' Setting the term re-applies the highlight at once.
            UpdateHighlightText()
        End Set
    End Property
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        m_sSelectedText = v_sTarget
        UpdateHighlightText()
    End Sub
    Public Overridable Sub UpdateHighlightText()
        txtData.HighlightText(m_sSelectedText)
    End Sub
    ''' <summary>
    ''' Lets outside code raise the same event that an added menu item raises.
    ''' </summary>
    Public Sub RaiseAddedEvent(ByVal v_sMenuKey As String)
        RaiseEvent AddedMenuClick(Me, v_sMenuKey)
    End Sub
#End Region

#Region "メッセージ処理定義"
#End Region

#Region "非公開メソッド定義"
    ''' <summary>
    ''' The menu's tag is dropped, and this control is added as the sender.
    ''' </summary>
    Private Sub m_mnuTextMenu_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuTextMenu.AddedMenuClick
        RaiseEvent AddedMenuClick(Me, v_sMenuKey)
    End Sub

    Private Sub m_mnuTextMenu_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuTextMenu.MenuClick
        Select Case v_eMenuKey
            Case CComMnu.EMenu.EDIT
                'read only解除
                txtData.IsReadonly = False
                RaiseEvent ReadonlyChanged(Me, txtData.IsReadonly)
            Case CComMnu.EMenu.SEARCH
                ' Highlights the term before it is searched, so the found text is marked.
                UpdateHighlightText()
                CMainCtrl.SearchString(m_sSelectedText)
            Case Else
                ' Every other menu key goes to the default handler of the base class.
                pDefMenuOprt(v_eMenuKey)
        End Select
    End Sub

    Private Sub TComCodeEdit_RightClick(ByVal v_oSender As TComRchTxtDef, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.RightClick

        If m_bNoRightClickMenu = False Then
            Dim sTextVal As String = txtData.Text
            ' The selection is taken at right-click time, so a later Search uses this text even if
            ' the selection changes.
            m_sSelectedText = GetSelection()

            With m_mnuTextMenu
                .MenuEnable(CComMnu.EMenu.SEARCH) = Not String.IsNullOrEmpty(m_sSelectedText)

                If txtData.IsReadonly Then
                    .MenuEnable(CComMnu.EMenu.PASTE) = False
                Else
                    .MenuEnable(CComMnu.EMenu.PASTE) = True
                End If

                .MenuEnable(CComMnu.EMenu.UNDO) = txtData.CanUndo()
                .MenuEnable(CComMnu.EMenu.REDO) = txtData.CanRedo()
                .MenuEnable(CComMnu.EMenu.PASTE) = txtData.CanPaste()

                ' The position is the mouse point relative to the control that was clicked.
                .ShowMenu(v_oSender, e.X, e.Y)
            End With
        End If


    End Sub

    ''' <summary>
    ''' Finds the start of the line that holds v_iStartPos and returns its leading spaces. For
    ''' example, "ab" &amp; vbLf &amp; "  cd" with start 5 finds the line feed at 2 and reads from
    ''' 3, returning two spaces. Only spaces count, so a tab ends the indent. v_iStartPos must lie
    ''' inside the string, or LastIndexOf throws.
    ''' </summary>
    Protected Function pGetIndent(ByVal v_sCode As String, ByVal v_iStartPos As Integer) As String
        Dim iLastPos As Integer = v_sCode.LastIndexOf(vbLf, v_iStartPos)

        If iLastPos < 0 Then
            ' With no earlier line feed, the line starts at index 0.
            iLastPos = 0
        Else
            iLastPos += 1
        End If

        Dim sIndent As String = ""
        For ix As Integer = iLastPos To v_sCode.Length - 1
            If v_sCode(ix) = " " Then
                sIndent &= " "

            Else
                Exit For
            End If
        Next
        Return sIndent
    End Function
#End Region

#Region "実装処理"
#End Region

#Region "拡張処理"
#End Region

#Region "独自処理"
#End Region

#Region "デバッグコード"
#End Region

#Region "イベント処理"
#End Region

#Region "初期化"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナには必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        With m_mnuTextMenu
            txtData.SetContextMenu(New System.Windows.Forms.ContextMenuStrip())
            ' Turns on copy, paste, cut, undo, redo and search, and leaves delete out. The
            ' right-click handler then enables these items one by one.
            .HasCopyPaste = True
            .HasCut = True
            .HasUndoRedo = True
            .HasDelete = False
            .HasSearch = True
        End With
    End Sub
#End Region

End Class
