' Wraps a rich text box (txtData) as a composite control. Calls for text, selection, undo and
' highlight are forwarded to txtData, and its key, mouse, text and right-click events are raised
' again as this control's own events. Text is kept inside with LF line breaks and handed out with
' CRLF. The constructor sets up a default context menu (m_mnuDef), whose paste entry is refreshed
' on each right-click and whose clicks go back to txtData through pDefMenuOprt. A flag set on
' every text change lets TextChangedLeave fire once when focus leaves after an edit.
Partial Public Class TComRchTxtDef
    Inherits TComCtrlDef

#Region "    宣言"

    'イベント用
    Public Event KeyDown(ByVal v_oSender As Models.TComRchTxtDef, _
                         ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyPress(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, _
                          ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event KeyUp(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, _
                       ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextChanged(ByVal v_oSender As Models.TComRchTxtDef)
    Public Event TextChangedLeave(ByVal v_oSender As Models.TComRchTxtDef)
    Public Event RightClick(ByVal v_oSender As Models.TComRchTxtDef, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' The point is e.Location from txtData's double-click, so it is relative to the inner box, not
    ''' to this control.
    ''' </summary>
    Public Event DblClick(ByVal v_oSender As Models.TComRchTxtDef, ByVal v_pntPos As System.Drawing.Point)

#End Region

#Region "    プロパティ"

    '内容
    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility( _
     System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            ' The inner box holds LF-only breaks, and converting them back gives callers CRLF line
            ' endings: stored "a" LF "b" comes back as "a" CRLF "b".
            Return txtData.Text.Replace(vbLf, vbCrLf)
        End Get
        Set(ByVal v_sText As String)
            Dim sSetTxt As String
            sSetTxt = v_sText
            If sSetTxt Is Nothing Then

                'Nothingは空文字列に
                sSetTxt = ""
            End If
            ' The length is checked before CRLF is reduced to LF, so each CRLF pair counts as two
            ' characters toward MaxLength.
            If sSetTxt.Length > txtData.MaxLength Then

                '最大値より大きい場合, 丸める
                sSetTxt = v_sText.Substring(0, txtData.MaxLength)
            End If
            ' Converting to LF here stores the text in the form that the getter expands again.
            txtData.Text = sSetTxt.Replace(vbCrLf, vbLf)
        End Set
    End Property

    '固定テキストであるか
    Public ReadOnly Property IsReadonly() As Boolean
        Get
            Return txtData.IsReadonly
        End Get
    End Property
    'タブ受付
    Public Property TabAccept() As Boolean
        Get
            Return txtData.TabAccept
        End Get
        Set(ByVal value As Boolean)
            txtData.TabAccept = value
        End Set
    End Property

    'Enterによる移動許可
    Public Property EnterToLeave() As Boolean
        Get
            Return m_bEnterToLeave
        End Get
        Set(ByVal value As Boolean)
            m_bEnterToLeave = value
        End Set
    End Property

    '標準メニュー使用可否
    Public Property NoDefMenu() As Boolean
        Get
            Return m_bNoDefMenu
        End Get
        Set(ByVal value As Boolean)
            m_bNoDefMenu = value
        End Set
    End Property

#End Region

#Region "    コンストラクタ"

    Public Sub New()

        InitializeComponent()
        ' The default menu offers cut, copy/paste and undo/redo but no delete or edit entries, and
        ' pDefMenuOprt acts on those enabled entries.
        With m_mnuDef
            .HasDelete = False
            .HasEdit = False
            .HasCut = True
            .HasCopyPaste = True
            .HasUndoRedo = True
        End With
    End Sub

#End Region

#Region "    終了"

    ''' <summary>
    ''' The order is base cleanup first, then the inner box's own Term, then disposing it, after
    ''' which txtData must not be used.
    ''' </summary>
    Public Overrides Sub Term()

        MyBase.Term()
        txtData.Term()

        txtData.Dispose()

    End Sub

#End Region

#Region "    スタイル"

    Public Overrides Function GetTextFont() As System.Drawing.Font
        Return txtData.GetTextFont()
    End Function

    Public Overrides Sub SetTextFont(ByVal value As System.Drawing.Font)
        txtData.SetTextFont(value)
    End Sub

#End Region

#Region "    編集"

    Public Overridable Sub SetReadonly(ByVal v_bReadonly As Boolean)

        txtData.IsReadonly = v_bReadonly
    End Sub

    Public Sub SetContextMenu(ByVal v_oMenu As ContextMenuStrip)

        txtData.SetContextMenu(v_oMenu)

        ' A menu supplied by the caller takes over, so the default menu is no longer shown on
        ' right-click.
        m_bNoDefMenu = True
    End Sub


#End Region

#Region "    チェック"

    ''' <summary>
    ''' This checks the raw stored text, so any character, whitespace included, counts as set.
    ''' </summary>
    Public Overrides Function IsSet() As Boolean

        If txtData.Text.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds no checks of its own, so the result is the base class's.
    ''' </summary>
    Public Overrides Function ChkValid() As Boolean

        If Not MyBase.ChkValid() Then
            Return False
        End If
        Return True
    End Function

    Public Overloads Function ChkTxt(ByVal v_sStr As String) As Boolean

        Return txtData.ChkTxt(v_sStr)
    End Function

    Public Overloads Function ChkTxt() As Boolean

        Return txtData.ChkTxt()
    End Function

    Public Function GetIme() As System.Windows.Forms.ImeMode

        Return txtData.GetIme()
    End Function

#End Region

#Region "    オペレーション"

    Public Overloads Sub InsertText(ByVal v_sText As String)

        txtData.InsertText(v_sText)
    End Sub

    Public Overloads Sub InsertText(ByVal v_sText As String, ByVal v_iStart As Integer, ByVal v_iLen As Integer)

        txtData.InsertText(v_sText, v_iStart, v_iLen)
    End Sub

    Public Sub InsertTextSamePos(ByVal v_sText As String)

        txtData.InsertTextSamePos(v_sText)
    End Sub

    Public Sub SetSelection(ByVal v_iStartIdx As Integer, ByVal v_iLength As Integer)

        txtData.SetSelection(v_iStartIdx, v_iLength)
    End Sub

    Public Function GetSelection() As String

        Return txtData.GetSelection()
    End Function

    Public Function GetCaretIdx() As Integer

        Return txtData.GetCaretIdx()
    End Function

    Public Function GetCaretPos() As System.Drawing.Point

        Return txtData.GetCaretPos()
    End Function

    Public Function ChkPrevChar(ByVal v_sChkChar As String) As Boolean
        Return txtData.ChkPrevChar(v_sChkChar)
    End Function

    Public Overrides Sub HighlightAndFocus()

        txtData.HighlightAndFocus()
    End Sub

    Public Overrides Sub ClearHighlight()

        txtData.ClearHighlight()
    End Sub

    Public Sub Undo()

        txtData.Undo()
    End Sub

    Public Sub Redo()

        txtData.Redo()
    End Sub

    Public Function CanUndo() As Boolean
        Return txtData.CanUndo()
    End Function

    Public Function CanRedo() As Boolean
        Return txtData.CanRedo()
    End Function

    Public Overridable Sub SetTextWithScrollPos(ByVal v_sText As String)

        txtData.SetTextWithScrollPos(v_sText)
    End Sub

#End Region

#Region "    内部処理"

    ''' <summary>
    ''' Resizability can be changed only from this class and derived classes.
    ''' </summary>
    Protected Property WidthResizable() As Boolean
        Get
            Return m_bWidhtResizable
        End Get
        Set(ByVal value As Boolean)
            m_bWidhtResizable = value
        End Set
    End Property

    Protected Property HeightResizable() As Boolean
        Get
            Return m_bHeightResizable
        End Get
        Set(ByVal value As Boolean)
            m_bHeightResizable = value
        End Set
    End Property

#End Region

#Region "    イベント"
#Region "     予約"

    Private Sub CtlComTxtDef_Resize(ByVal v_oSender As Object, _
                                    ByVal v_earEventArgs As System.EventArgs) _
                                    Handles Me.Resize

        ' Both flags start True, so by default txtData fills this control, and a derived class can
        ' clear a flag to keep that dimension fixed.
        If m_bWidhtResizable Then

            txtData.Width = Me.Width
        End If
        If m_bHeightResizable Then

            txtData.Height = Me.Height
        End If
    End Sub

#End Region

#Region "     制御 [txtData]"

    Private Sub txtData_DragEnter(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragEnter

        ' Only string payloads are accepted, and other data leaves Effect at its default, so the
        ' drop is refused.
        If pChkDragDt(e) Then

            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub txtData_DragDrop(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragDrop

        pNotifyDrag(e)
    End Sub

    Private Sub txtData_KeyDown(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyDown

        ' With EnterToLeave on, Enter is swallowed and treated as leaving the control, and KeyDown
        ' is not raised for it. OnLeave raises this control's Leave, not txtData's, so
        ' txtData_Leave and TextChangedLeave do not run on this path.
        If m_bEnterToLeave Then
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                Me.OnLeave(New EventArgs)
                Exit Sub

            End If
        End If
        ' KeyDown passes this control as sender, while KeyPress and KeyUp pass the inner
        ' RichTextBox.
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub txtData_KeyPress(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtData.KeyPress

        RaiseEvent KeyPress(v_txtTextBox, e)
    End Sub

    Private Sub txtData_KeyUp(ByVal v_txtTextBox As System.Windows.Forms.RichTextBox, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyUp

        RaiseEvent KeyUp(v_txtTextBox, e)
    End Sub

    Private Sub txtData_TextChanged(ByVal v_oSender As Util.TRchTxtBase) Handles txtData.TextChanged

        RaiseEvent TextChanged(Me)
        ' The flag stays set until txtData loses focus, so many edits lead to a single
        ' TextChangedLeave.
        m_bTextChanged = True
    End Sub

    Private Sub txtData_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseDoubleClick

        RaiseEvent DblClick(Me, e.Location)
    End Sub


    Private Sub txtData_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtData.Leave

        ' Raised once for each loss of focus that follows at least one text change; resetting the
        ' flag keeps a later leave with no new edits silent.
        If m_bTextChanged Then

            RaiseEvent TextChangedLeave(Me)
            m_bTextChanged = False
        End If
    End Sub

    Private Sub txtData_RightClick(ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.RightClick

        ' The paste entry is refreshed on every right-click from txtData.CanPaste. The menu is
        ' shown only when no caller menu was set, but RightClick is raised either way.
        With m_mnuDef

            'メニュー設定
            .MenuEnable(CComMnu.EMenu.PASTE) = txtData.CanPaste()


            'メニュー表示
            If Not m_bNoDefMenu Then
                .ShowMenu(txtData, e.X, e.Y)
            End If
        End With
        'イベント発生
        RaiseEvent RightClick(Me, e)
    End Sub

#End Region

#Region "     制御 [m_mnuDef]"

    Private Sub m_mnuDef_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuDef.MenuClick

        ' Menu clicks come back here and are carried out on txtData.
        pDefMenuOprt(v_eMenuKey)
    End Sub

#End Region
#End Region


#Region "    プライベート"

    ''' <summary>
    ''' Overridable so derived controls can accept other drag formats, while the base accepts
    ''' strings only.
    ''' </summary>
    Protected Overridable Function pChkDragDt(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean

        If e.Data.GetDataPresent(GetType(String)) Then

            'データ読込
            Return True
        Else

            Return False
        End If
    End Function

    ''' <summary>
    ''' The base inserts the dropped string into txtData through InsertText and ignores an empty
    ''' string.
    ''' </summary>
    Protected Overridable Sub pNotifyDrag(ByVal e As System.Windows.Forms.DragEventArgs)

        Dim sPath As String
        sPath = CStr(e.Data.GetData(GetType(String)))

        If sPath.Length > 0 Then
            txtData.InsertText(sPath)
        End If
    End Sub

    Protected Sub pDefMenuOprt(ByVal v_eMenuKey As CComMnu.EMenu)

        ' Keys other than COPY, CUT, PASTE, UNDO and REDO fall to Case Else and do nothing.
        Select Case v_eMenuKey
            Case CComMnu.EMenu.COPY
                txtData.CopyCurSelection()
            Case CComMnu.EMenu.CUT
                txtData.CutCurSelection()
            Case CComMnu.EMenu.PASTE
                txtData.PasteToCurSelection()
            Case CComMnu.EMenu.UNDO
                txtData.Undo()
            Case CComMnu.EMenu.REDO
                txtData.Redo()
            Case Else
        End Select
    End Sub

#End Region

#Region "    フィールド"

    '大きさ可変制御
    Private m_bWidhtResizable As Boolean = True
    Private m_bHeightResizable As Boolean = True

    ''' <summary>
    ''' Set by txtData_TextChanged and cleared by txtData_Leave after it raises TextChangedLeave.
    ''' </summary>
    Private m_bTextChanged As Boolean = False
    Private m_bEnterToLeave As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that m_mnuDef_MenuClick receives its MenuClick events.
    ''' </summary>
    Private WithEvents m_mnuDef As New CComMnu

    ''' <summary>
    ''' When True the default menu is not shown, and it is set by SetContextMenu or through
    ''' NoDefMenu.
    ''' </summary>
    Private m_bNoDefMenu As Boolean = False
#End Region

End Class
