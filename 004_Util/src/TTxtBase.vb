''' <summary>
''' A composite text input control that wraps an inner text box, txtData, forwarding its key, drag,
''' text-change and right-click events and exposing its text, colors, alignment, length limit,
''' read-only and multiline settings through wrapper properties. StrKind tunes casing, alignment and
''' IME mode on the inner box. When SelectAtFocus is on, Enter and the first mouse click after
''' entering select the whole text; m_bEntered tracks that first click and Leave resets it.
''' Insertion helpers rebuild the text and reposition the caret. A double-click selects a run of
''' letters, digits and underscores. A highlight set by HighlightAndFocus lasts until the next text
''' change.
''' </summary>
Public Class TTxtBase

#Region "定数/変数"

    ' 文字列種別
    Public Enum EStrKind
        ''' <summary>
        ''' Of these kinds, only KIND_NUM and KIND_NUM_INT make StrKind right-align the text, and
        ''' only KIND_CODE_NM_L forces upper case.
        ''' </summary>
        KIND_NUM                                                ' 数値 -9.3 | 1234
        KIND_NUM_INT                                            ' 数値 整数
        KIND_NUM_INT_M                                          ' 数値 整数 負数許可
        KIND_NUM_DEC                                            ' 数値 小数
        KIND_NUM_DEC_M                                          ' 数値 小数 負数許可
        KIND_CODE                                               ' コード
        KIND_CODE_NM                                            ' コード(日/英字)
        KIND_CODE_NM_L                                          ' コード(日/英字 大文字のみ)
        KIND_ANY_J                                              ' 任意(全角)
        KIND_ANY_E                                              ' 任意(半角)
    End Enum

    ' 文字列種別
    Private m_eStrKind As EStrKind = EStrKind.KIND_ANY_J
    ' フォーカス取得時に文字列を選択
    Private m_bSelectAtFocus As Boolean = False
    ' 選択操作済フラグ
    Private m_bEntered As Boolean = False

#End Region

#Region "イベント"

    '-------------------------------------------------------------
    ' コンポーネントのイベントを外部に知らせるイベントを定義
    '-------------------------------------------------------------
    Event KeyPress(ByVal v_txtTextBox As TextBox, ByVal e As KeyPressEventArgs)
    Event KeyUp(ByVal v_txtTextBox As TextBox, ByVal e As KeyEventArgs)
    Event DragEnter(ByVal v_txtTextBox As TextBox, ByVal e As DragEventArgs)
    Event DragDrop(ByVal v_txtTextBox As TextBox, ByVal e As DragEventArgs)
    ''' <summary>
    ''' Unlike the key and drag events, this one passes the wrapper control itself rather than the
    ''' inner text box.
    ''' </summary>
    Event TextChanged(ByVal v_oSender As TTxtBase)
    ''' <summary>
    ''' Raised from the inner box's MouseDown, and only for the right button.
    ''' </summary>
    Event RightClick(ByVal e As MouseEventArgs)

#End Region


    '-------------------------------------------------------------
    ' コンポーネントのイベントを外部に知らせる(伝搬)ための
    ' ルーティングイベントを設定
    '-------------------------------------------------------------
    Private Sub txtData_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtData.KeyPress
        ' Handlers receive the inner text box, not the original sender object, as their first
        ' argument.
        RaiseEvent KeyPress(txtData, e)
    End Sub
    Private Sub txtData_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyUp
        RaiseEvent KeyUp(txtData, e)
    End Sub
    Private Sub txtData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.Enter
        ' フォーカス取得時に文字列を選択
        If m_bSelectAtFocus Then
            ' This covers keyboard focus. The MouseClick handler repeats the select-all once per
            ' focus visit, for entry by mouse.
            txtData.SelectAll()
        End If
    End Sub
    Private Sub txtData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.Leave
        ' 選択操作済フラグを戻す
        m_bEntered = False
    End Sub
    Private Sub txtData_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragEnter
        RaiseEvent DragEnter(txtData, e)
        ' Set after RaiseEvent, so it replaces any Effect a DragEnter handler chose, and drags
        ' over the box are always offered as Move.
        e.Effect = DragDropEffects.Move
    End Sub
    Private Sub txtData_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragDrop
        RaiseEvent DragDrop(txtData, e)
    End Sub


    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        txtData.WordWrap = False
        ' Goes through the TextAlign property, which maps A_LEFT to HorizontalAlignment.Left on
        ' the inner box.
        TextAlign = ETextAlign.A_LEFT

    End Sub


    Private Sub CtlComTxtDef_Resize(ByVal v_oSender As Object, ByVal v_earEventArgs As System.EventArgs) Handles Me.Resize
        ' Keeps the inner text box filling the whole control on every resize.
        txtData.Width = Width
        txtData.Height = Height
    End Sub

    ''' <summary>
    ''' These attributes show Text in the designer and serialize it, so a design-time value is
    ''' written through to the inner box.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return txtData.Text
        End Get
        Set(ByVal Value As String)
            txtData.Text = Value
        End Set
    End Property

    Public Property TextBackColor() As Color
        Get
            Return txtData.BackColor
        End Get
        Set(ByVal Value As Color)
            txtData.BackColor = Value
        End Set
    End Property

    Public Enum ETextAlign
        A_LEFT
        A_RIGHT
    End Enum
    Public Property TextAlign() As ETextAlign
        Get
            ' Any alignment other than Left, including Center set directly on the inner box, reads
            ' back as A_RIGHT.
            If txtData.TextAlign = HorizontalAlignment.Left Then
                Return ETextAlign.A_LEFT
            Else
                Return ETextAlign.A_RIGHT
            End If
        End Get
        Set(ByVal Value As ETextAlign)
            If Value = ETextAlign.A_LEFT Then
                txtData.TextAlign = HorizontalAlignment.Left
            Else
                txtData.TextAlign = HorizontalAlignment.Right
            End If
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return txtData.MaxLength()
        End Get
        Set(ByVal Value As Integer)
            txtData.MaxLength() = Value
        End Set
    End Property
    Public Property IsReadonly() As Boolean
        Get
            Return txtData.ReadOnly()
        End Get
        Set(ByVal Value As Boolean)
            txtData.ReadOnly() = Value
            ' The background follows the read-only state and overwrites any earlier TextBackColor:
            ' Window when editable, Control when read-only.
            If Not Value Then
                txtData.BackColor = SystemColors.Window
            Else
                txtData.BackColor = SystemColors.Control
            End If
        End Set
    End Property
    Public Property MultiLine() As Boolean
        Get
            Return txtData.Multiline
        End Get
        Set(ByVal Value As Boolean)
            txtData.Multiline = Value
            With txtData
                ' Dropping is allowed only in multiline mode. Switching to single line also
                ' removes scrollbars, while switching to multiline leaves ScrollBars as they were.
                If txtData.Multiline Then
                    .AllowDrop = True
                Else
                    .ScrollBars = ScrollBars.None
                    .AllowDrop = False
                End If
            End With
        End Set
    End Property

    Public Property TabAccept() As Boolean
        Get
            Return txtData.AcceptsTab
        End Get
        Set(ByVal Value As Boolean)
            txtData.AcceptsTab = Value
        End Set
    End Property

    Public Property StrKind() As EStrKind
        Get
            Return m_eStrKind
        End Get
        Set(ByVal Value As EStrKind)
            m_eStrKind = Value
            ' KIND_CODE_NM_L upper-cases typed input, and every other kind resets casing to
            ' Normal.
            If m_eStrKind = EStrKind.KIND_CODE_NM_L Then
                txtData.CharacterCasing() = CharacterCasing.Upper
            Else
                txtData.CharacterCasing() = CharacterCasing.Normal
            End If
            ' Choosing a different kind later does not restore left alignment.
            If m_eStrKind = EStrKind.KIND_NUM Or m_eStrKind = EStrKind.KIND_NUM_INT Then
                Me.TextAlign = ETextAlign.A_RIGHT
            End If
            ' The IME is on for KIND_ANY_J and off for KIND_ANY_E. For every numeric and code kind
            ' it is disabled.
            Select Case m_eStrKind
                Case EStrKind.KIND_ANY_J
                    txtData.ImeMode() = ImeMode.On
                Case EStrKind.KIND_ANY_E
                    txtData.ImeMode() = ImeMode.Off
                Case Else
                    ' 日本語入力制御
                    txtData.ImeMode() = ImeMode.Disable
            End Select
        End Set
    End Property
    Public Property SelectAtFocus() As Boolean
        Get
            Return m_bSelectAtFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bSelectAtFocus = Value
        End Set
    End Property
    Public Property SelectKeep() As Boolean
        Get
            ' SelectKeep is the inverse of HideSelection: True keeps the selection visible after
            ' focus leaves the box.
            Return Not txtData.HideSelection()
        End Get
        Set(ByVal Value As Boolean)
            txtData.HideSelection() = Not Value
        End Set
    End Property

#Region "外部向け関数"

    ' フォント取得
    Public Function GetTextFont() As System.Drawing.Font
        Return txtData.Font
    End Function
    ' フォント設定
    Public Sub SetTextFont(ByVal value As Font)
        txtData.Font() = value
    End Sub
    ' 文字列選択
    Public Sub SetSelection(ByVal v_iStartIdx As Integer, ByVal v_iLength As Integer)
        ' The start is set before the length, so the length counts from the new start.
        txtData.SelectionStart() = v_iStartIdx
        txtData.SelectionLength() = v_iLength
    End Sub
    ' クリップボードに移動(＝切り取り)
    Public Sub CutCurSelection()
        txtData.Cut()
    End Sub
    ' クリップボードにコピー
    Public Sub CopyCurSelection()
        txtData.Copy()
    End Sub
    ' クリップボードから貼り付け
    Public Sub PasteToCurSelection()
        txtData.Paste()
    End Sub
    ' IME状態取得
    Public Function GetIme() As ImeMode
        Return txtData.ImeMode()
    End Function
    ' 選択文字列取得
    Public Function GetSelection() As String
        Return txtData.SelectedText
    End Function
    ' カーソル位置取得
    Public Function GetCaretIdx() As Integer
        Return txtData.SelectionStart
    End Function
    ' 座標に対応する文字インデックス取得
    Public Function GetIndexFromPos(ByVal v_pntPos As System.Drawing.Point) As Integer
        Return txtData.GetCharIndexFromPosition(v_pntPos)
    End Function
    ' 文字列挿入
    Public Sub InsertText(ByVal v_sText As String)
        With txtData
            ' Uses the current selection, so selected text is replaced, or the text is inserted at
            ' the caret when nothing is selected.
            InsertText(v_sText, .SelectionStart(), .SelectionLength())
        End With
    End Sub
    ' 指定された位置に文字列挿入
    Public Sub InsertText(ByVal v_sText As String, _
                          ByVal v_iStart As Integer, _
                          ByVal v_iLen As Integer)
        ' A read-only box gets no change: no text edit, no focus and no caret move.
        If txtData.ReadOnly() Then Exit Sub

        With txtData
            ' iEnd is inclusive. For example, start 2 with length 3 gives iEnd 4, covering
            ' characters 2 through 4.
            Dim iEnd As Integer = v_iStart + v_iLen - 1
            If v_iLen > 0 Then
                .Text = CSrchRep.ReplaceByIdx(.Text, v_iStart, iEnd, v_sText)
            Else
                ' With zero length this is a pure insertion: "abcd", start 2 and "XY" give
                ' "abXYcd". v_iStart must lie between 0 and Text.Length, or Substring throws.
                .Text = .Text.Substring(0, v_iStart) + v_sText + .Text.Substring(v_iStart)
            End If
            ' Assigning Text resets the caret, so focus and caret are placed afterwards, just past
            ' the inserted text: 2 + 2 = 4 in the example above.
            .Focus()
            .SelectionLength() = 0
            .SelectionStart() = v_iStart + v_sText.Length()
            .ScrollToCaret()
        End With
    End Sub
    ' カーソル位置は動かさず文字列挿入
    Public Sub InsertTextSamePos(ByVal v_sText As String)
        ' The caret is saved before the insertion and restored after it, so it ends in front of
        ' the inserted text rather than after it.
        Dim iCurPos As Integer = txtData.SelectionStart()
        InsertText(v_sText)

        txtData.SelectionStart() = iCurPos
    End Sub
    ' 属性設定(最大文字数とIME状態)
    Public Sub SetTextAttr(ByVal v_txtText As TextBox)
        ' Copies the length limit and IME mode so that another TextBox accepts input the same way.
        v_txtText.MaxLength() = txtData.MaxLength
        v_txtText.ImeMode() = txtData.ImeMode()
    End Sub
    ' カーソル位置を取得
    Public Function GetCaretPos() As System.Drawing.Point
        With txtData
            Dim iPos As Integer = .SelectionStart()

            ' A caret at the very end has no character under it, so the code steps back to the
            ' last one: for "abc" with the caret at 3, it uses index 2, the position of 'c'.
            If .Text.Length() = iPos Then iPos = iPos - 1
            Return .GetPositionFromCharIndex(iPos)
        End With
    End Function

    Public Sub SetContextMenu(ByVal v_oMenu As ContextMenuStrip)
        txtData.ContextMenuStrip() = v_oMenu
    End Sub
    Public Function ChkTxt(ByVal v_sStr As String) As Boolean

        ' Assigning the text raises TextChanged, which clears any highlight before the check runs.
        txtData.Text() = v_sStr
        Return pChkText()
    End Function
    Public Function ChkTxt() As Boolean
        Return pChkText()
    End Function
    Public Overrides Sub HighlightAndFocus()
        txtData.Focus()
        ' The pHighlighted flag lets ClearHighlight restore the default colors only after a
        ' highlight was actually applied.
        txtData.BackColor() = pHighBgClr
        txtData.ForeColor() = pHighFrClr
        pHighlighted = True
    End Sub
    Public Overrides Sub ClearHighlight()
        ' Without an active highlight the colors are left alone, so a text change does not reset a
        ' read-only background.
        If pHighlighted Then
            txtData.BackColor() = pDefBgClr
            txtData.ForeColor() = pDefFrClr
            pHighlighted = False
        End If
    End Sub

#End Region


    '----------------------------------------------------------------------
    ' 内部関数
    '----------------------------------------------------------------------

    Private Sub txtData_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData.TextChanged
        ' Any edit removes the highlight before the change is forwarded to listeners.
        Call ClearHighlight()
        RaiseEvent TextChanged(Me)
    End Sub

    Private Sub txtData_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtData.Validating
        Call pChkText()
    End Sub
    Private Function pChkText() As Boolean
        Dim sStr As String = txtData.Text
        Dim iPos As Integer = 0

        If sStr.Length() = 0 Then Return True

        If txtData.ReadOnly() Then Return True

        Return True

    End Function

    Private Sub txtData_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseClick
        ' フォーカス取得時に文字列を選択
        If m_bSelectAtFocus AndAlso Not m_bEntered Then
            txtData.SelectAll()
            m_bEntered = True
        End If
    End Sub

    Private Sub txtData_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent RightClick(e)
        End If
    End Sub

    Private Sub txtData_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseDoubleClick
        Dim iIdx As Integer
        Dim iStart As Integer
        Dim iEnd As Integer


        With txtData
            ' Scans outward from the clicked index over letters, digits and underscores to find
            ' the word to select.
            iIdx = .GetCharIndexFromPosition(e.Location())

            iStart = iIdx
            While True
                If Not (iStart > 0) Then
                    Exit While
                End If

                ' Steps left until a character outside the word set is found, then moves back onto
                ' the word. Otherwise it stops at index 0.
                iStart -= 1

                Dim cStart As Char = .Text.Chars(iStart)
                If Not Char.IsLetterOrDigit(cStart) AndAlso cStart <> "_" Then
                    iStart += 1
                    Exit While
                End If
            End While


            iEnd = iIdx
            While True
                ' Stops at the last index, Text.Length - 1, so Chars is never read past the end.
                If Not (iEnd < .Text.Length() - 1) Then
                    Exit While
                End If

                iEnd += 1

                Dim cEnd As Char = .Text.Chars(iEnd)
                If Not Char.IsLetterOrDigit(cEnd) AndAlso cEnd <> "_" Then
                    iEnd -= 1
                    Exit While
                End If
            End While

            .SelectionStart() = iStart
            ' For example, with "ab_c d" and a double-click at index 1, iStart ends at 0 and iEnd
            ' at 3, so length 3 - 0 + 1 = 4 selects "ab_c".
            .SelectionLength() = iEnd - iStart + 1
        End With

        Exit Sub
    End Sub

End Class
