''' <summary>
''' Wraps a RichTextBox, txtData, as a user control that passes its key, drag, text and mouse events
''' outward and exposes its editing, selection, clipboard and undo operations. When CCommon.TAB_CNT
''' is positive, KeyDown intercepts Tab and Shift+Tab and turns them into blank indentation or
''' indent removal, and TextChanged passes any text containing a tab through
''' CCommon.ExchangeTabToBlanc. A search string set through HighlightText is painted yellow by
''' moving the selection over each occurrence, after which the caret returns to the start of the
''' line it was on. KeyDown and KeyPress share one guard flag, and double-click handling reads a
''' flag kept by MouseDown and MouseMove, so these handlers rely on the control's normal event
''' order.
''' </summary>
Public Class TRchTxtBase
#Region "外部公開関数"
    'イベント変数の定義
    Public Event KeyDown(ByVal v_txtTextBox As RichTextBox, ByVal e As KeyEventArgs)
    Public Event KeyPress(ByVal v_txtTextBox As RichTextBox, ByVal e As KeyPressEventArgs)
    Public Event KeyUp(ByVal v_txtTextBox As RichTextBox, ByVal e As KeyEventArgs)
    Public Event DragEnter(ByVal v_txtTextBox As RichTextBox, ByVal e As DragEventArgs)
    Public Event DragDrop(ByVal v_txtTextBox As RichTextBox, ByVal e As DragEventArgs)
    ''' <summary>
    ''' Unlike the key and drag events, which pass the inner RichTextBox, this one passes the
    ''' wrapper itself.
    ''' </summary>
    Public Event TextChanged(ByVal v_oSender As TRchTxtBase)
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Raised from MouseDown, only for the right button.
    ''' </summary>
    Public Event RightClick(ByVal e As System.Windows.Forms.MouseEventArgs)

    '列挙体の定義
    Public Enum EStrKind
        KIND_NUM
        KIND_NUM_INT
        KIND_NUM_INT_M
        KIND_NUM_DEC
        KIND_NUM_DEC_M
        KIND_CODE
        KIND_CODE_NM
        KIND_CODE_NM_L
        KIND_ANY_J             '全角
        KIND_ANY_E             '半角（英語）
    End Enum

    Public Enum EScrlBar
        NONE
        VARTICAL
        HORIZONTAL
        BOTH
    End Enum

    Public Enum ETextAlign
        A_LEFT
        A_RIGHT
    End Enum

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return txtData.Text
        End Get
        Set(ByVal value As String)
            txtData.Text = value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return txtData.MaxLength
        End Get
        Set(ByVal Value As Integer)
            txtData.MaxLength() = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this repaints the background, Control grey when read-only and Window white
    ''' otherwise. It then re-runs HighlightText, which resets every character's selection
    ''' background to the new BackColor and re-applies the search highlight.
    ''' </summary>
    Public Property IsReadonly() As Boolean
        Get
            Return txtData.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            txtData.ReadOnly = Value
            If Not Value Then
                txtData.BackColor = SystemColors.Window
            Else
                txtData.BackColor = SystemColors.Control
            End If
            HighlightText()
        End Set
    End Property

    Public Property MultiLine() As Boolean
        Get
            Return txtData.Multiline
        End Get
        Set(ByVal Value As Boolean)
            ' Turning multiline off also removes the scroll bars and disables drop. Turning it on
            ' enables drop but leaves ScrollBars as it was, so set ScrlBarKind after MultiLine.
            With txtData
                .Multiline = Value
                If txtData.Multiline = True Then
                    .AllowDrop = True
                Else
                    .ScrollBars() = RichTextBoxScrollBars.None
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

    Public Property ScrlBarKind() As EScrlBar
        Get
            ' The Forced scroll bar values of RichTextBoxScrollBars match no case here and read
            ' back as NONE.
            Select Case txtData.ScrollBars()
                Case RichTextBoxScrollBars.None
                    Return EScrlBar.NONE
                Case RichTextBoxScrollBars.Horizontal
                    Return EScrlBar.HORIZONTAL
                Case RichTextBoxScrollBars.Vertical
                    Return EScrlBar.VARTICAL
                Case RichTextBoxScrollBars.Both
                    Return EScrlBar.BOTH
            End Select
            Return EScrlBar.NONE
        End Get
        Set(ByVal Value As EScrlBar)
            ' On a single-line box any requested value becomes None, so a value set before
            ' MultiLine is switched on is lost.
            If Not MultiLine() Then
                txtData.ScrollBars() = RichTextBoxScrollBars.None
            Else
                With txtData
                    Select Case Value
                        Case EScrlBar.NONE
                            .ScrollBars() = RichTextBoxScrollBars.None
                        Case EScrlBar.HORIZONTAL
                            .ScrollBars() = RichTextBoxScrollBars.Horizontal
                        Case EScrlBar.VARTICAL
                            .ScrollBars() = RichTextBoxScrollBars.Vertical
                        Case EScrlBar.BOTH
                            .ScrollBars() = RichTextBoxScrollBars.Both
                    End Select
                End With
            End If
        End Set
    End Property

    Private m_eStrKind As EStrKind = EStrKind.KIND_ANY_J
    ''' <summary>
    ''' The kind only drives the IME. KIND_ANY_J turns the IME on, KIND_ANY_E turns it off, and
    ''' every numeric or code kind disables it so no composed input can be typed. The field
    ''' initializer does not run this setter, so the IME mode stays as the designer left it until
    ''' StrKind is assigned.
    ''' </summary>
    Public Property StrKind() As EStrKind
        Get
            Return m_eStrKind
        End Get
        Set(ByVal Value As EStrKind)
            m_eStrKind = Value
            Select Case m_eStrKind
                Case EStrKind.KIND_ANY_J
                    '=IME 
                    txtData.ImeMode() = ImeMode.On
                Case EStrKind.KIND_ANY_E
                    txtData.ImeMode() = ImeMode.Off
                Case Else
                    txtData.ImeMode() = ImeMode.Disable
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Inverts HideSelection: True keeps the selection visible while the box has no focus.
    ''' </summary>
    Public Property SelectKeep() As Boolean
        Get
            Return (Not txtData.HideSelection)
        End Get
        Set(ByVal Value As Boolean)
            txtData.HideSelection = (Not Value)
        End Set
    End Property

    ''' <summary>
    ''' Disposes only the inner box; the wrapper cannot edit anything afterwards.
    ''' </summary>
    Public Sub Term()
        txtData.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the font of the current selection, not the box's base font. A RichTextBox returns
    ''' Nothing when the selection mixes fonts.
    ''' </summary>
    Public Function GetTextFont() As Font
        Return txtData.SelectionFont
    End Function

    Public Sub SetTextFont(ByVal value As Font)
        txtData.SelectionFont = value
    End Sub

    Public Function GetTextBaseFont() As Font
        Return txtData.Font
    End Function

    Public Sub SetTextBaseFont(ByVal value As Font)
        txtData.Font = value
    End Sub

    Public Sub SetSelection(ByVal v_iStartIdx As Integer, ByVal v_iLength As Integer)
        txtData.SelectionStart = v_iStartIdx
        txtData.SelectionLength = v_iLength
    End Sub

    Public Sub CutCurSelection()
        txtData.Cut()
    End Sub

    Public Sub CopyCurSelection()
        txtData.Copy()
    End Sub

    Public Sub PasteToCurSelection()
        txtData.Paste()
    End Sub

    Public Function GetIme() As ImeMode
        Return txtData.ImeMode
    End Function

    Public Function GetSelection() As String
        Return txtData.SelectedText
    End Function

    Public Function GetCaretIdx() As Integer
        Return txtData.SelectionStart
    End Function

    Public Function GetIndexFromPos(ByVal v_pntPos As Point) As Integer
        Return txtData.GetCharIndexFromPosition(v_pntPos)
    End Function

    ''' <summary>
    ''' Replaces the current selection, or inserts at the caret when nothing is selected, and then
    ''' focuses the box. On a read-only box nothing changes.
    ''' </summary>
    Public Sub InsertText(ByVal v_sText As String)
        With txtData
            If .ReadOnly = False Then
                .SelectedText = v_sText
                .Focus()
            End If
        End With
    End Sub
    ''' <summary>
    ''' ReadOnly is checked before the range is selected, so on a read-only box the caller's
    ''' selection is left as it was.
    ''' </summary>
    Public Sub InsertText(ByVal v_sText As String, ByVal v_iStart As Integer, ByVal v_iLen As Integer)
        If txtData.ReadOnly = False Then
            With txtData
                .SelectionStart = v_iStart
                .SelectionLength = v_iLen
                InsertText(v_sText)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Puts the caret back at the start of the inserted text. For example, with the caret at 5,
    ''' inserting "ab" places the text at 5 and 6 and leaves the caret at 5 instead of 7.
    ''' </summary>
    Public Sub InsertTextSamePos(ByVal v_sText As String)
        Dim iStart As Integer = txtData.SelectionStart
        InsertText(v_sText)
        txtData.SelectionStart = iStart
    End Sub

    ''' <summary>
    ''' Copies the length limit and IME mode onto another TextBox, so an editor for the same value
    ''' follows the same input rules.
    ''' </summary>
    Public Sub SetTextAttr(ByVal v_txtText As TextBox)
        With v_txtText
            .MaxLength = txtData.MaxLength
            .ImeMode = txtData.ImeMode
        End With
    End Sub

    ''' <summary>
    ''' When the caret is past the last character, it measures the last character instead. With
    ''' "abc" and the caret at 3, the point returned is that of 'c'.
    ''' </summary>
    Public Function GetCaretPos() As Point
        With txtData
            Dim iPos As Integer = .SelectionStart
            If .Text.Length = iPos Then
                iPos = iPos - 1
            End If
            Return .GetPositionFromCharIndex(iPos)
        End With
    End Function

    ''' <summary>
    ''' Walks backwards from the character before the caret. Non-blank characters are tested until
    ''' the first blank, and a match returns True. After a blank, further blanks are skipped and
    ''' only the next non-blank character is tested. For "x(ab" with the caret at the end and "(" to
    ''' find, 'b' and 'a' fail and '(' returns True. For "( ab c", 'c' fails, the blank switches to
    ''' look-back, and 'b' fails, so the result is False. Reaching the start of the text returns
    ''' False.
    ''' </summary>
    Public Function ChkPrevChar(ByVal v_sChkChar As String) As Boolean
        With txtData

            Dim Str As String = .Text
            Dim iIdx As Integer = .SelectionStart - 1
            Dim bLookBack As Boolean = False

            Do While (iIdx >= 0)
                Dim chrCur As Char = Str(iIdx)
                Dim bJudge As Boolean
                If bLookBack Then
                    If Char.IsWhiteSpace(chrCur) Then
                        iIdx = iIdx - 1
                        Continue Do
                    End If
                    If v_sChkChar.IndexOf(chrCur) >= 0 Then
                        bJudge = True
                        Return bJudge
                    End If
                    bJudge = False
                    Return bJudge
                Else
                    If Char.IsWhiteSpace(chrCur) Then
                        bLookBack = True
                    Else
                        If v_sChkChar.IndexOf(chrCur) >= 0 Then
                            bJudge = True
                            Return bJudge
                        End If
                    End If
                End If
                iIdx = iIdx - 1
            Loop
        End With
        Return False
    End Function

    Public Sub SetContextMenu(ByVal v_oMenu As ContextMenuStrip)
        txtData.ContextMenuStrip() = v_oMenu
    End Sub

    Public Function ChkTxt(ByVal v_sStr As String) As Boolean
        ' Assigning Text raises TextChanged, so the highlight is cleared and tabs are expanded
        ' before the check runs.
        txtData.Text() = v_sStr
        Return pChkText()
    End Function

    Public Function ChkTxt() As Boolean
        Return pChkText()
    End Function

    ''' <summary>
    ''' The pHighlighted flag lets ClearHighlight restore the default colours only once. TextChanged
    ''' calls ClearHighlight, so any edit removes this highlight.
    ''' </summary>
    Public Overrides Sub HighlightAndFocus()

        txtData.Focus()
        txtData.BackColor() = pHighBgClr
        txtData.ForeColor() = pHighFrClr
        pHighlighted = True
    End Sub

    Public Overrides Sub ClearHighlight()

        If pHighlighted Then
            txtData.BackColor() = pDefBgClr
            txtData.ForeColor() = pDefFrClr
            pHighlighted = False
        End If
    End Sub

    Public Sub Undo()
        txtData.Undo()
    End Sub

    Public Sub Redo()
        txtData.Redo()
    End Sub

    Public Function CanUndo() As Boolean
        Return txtData.CanUndo
    End Function

    Public Function CanPaste() As Boolean
        Dim v_fmtText As DataFormats.Format = DataFormats.GetFormat(DataFormats.Text)
        Dim v_fmtUTF16 As DataFormats.Format = DataFormats.GetFormat(DataFormats.UnicodeText)

        ' Either plain text or Unicode text on the clipboard counts as pasteable.
        If txtData.CanPaste(v_fmtText) Or txtData.CanPaste(v_fmtUTF16) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CanRedo() As Boolean
        Return txtData.CanRedo
    End Function

    Public Sub SetTextWithScrollPos(ByVal v_sText As String)

        With txtData
            If v_sText.Length = 0 Then
                txtData.Text() = ""
                Exit Sub
            End If

            .SuspendLayout()

            Dim iTopCaretIdx As Integer = .SelectionStart
            Dim iTopLineIdx As Integer = .GetLineFromCharIndex(iTopCaretIdx)
            Dim iViewTopLineNo As Integer = pGetViewTopLineNo()

            .Text = v_sText
            iTopCaretIdx = .GetFirstCharIndexFromLine(iTopLineIdx)
            If (iTopCaretIdx >= 0 And iTopCaretIdx < .Text.Length) Then
                .SelectionStart = iTopCaretIdx
            Else
                If (.Text.Length > 0) Then .SelectionStart = .Text.Length - 1
            End If

            .ResumeLayout()
        End With
    End Sub

    Private m_sHighlightText As String = ""
    ''' <summary>
    ''' Repaints only when the search term changes, so repeated calls with the same term skip the
    ''' whole-text pass. An empty term removes the yellow marks.
    ''' </summary>
    Public Sub HighlightText(ByVal v_sText As String)

        If (v_sText <> m_sHighlightText) Then
            m_sHighlightText = v_sText
            HighlightText()
        End If
    End Sub
    ''' <summary>
    ''' Painting works by moving the selection, so any user selection is lost and only the caret's
    ''' line is restored afterwards.
    ''' </summary>
    Public Sub HighlightText()

        With txtData
            If (.Text.Length = 0) Then Exit Sub

            .SuspendLayout()

            Dim iTopCaretIdx As Integer = .SelectionStart
            Dim iTopLineIdx As Integer = .GetLineFromCharIndex(iTopCaretIdx)
            Dim iViewTopLineNo As Integer = pGetViewTopLineNo()

            'ｸﾘｱ
            .SelectionStart = 0
            ' Resets every character's background to the box colour before marking matches.
            .SelectionLength = .TextLength()
            .SelectionBackColor() = .BackColor

            '検索文字あれば、色付
            If (m_sHighlightText.Length() > 0 AndAlso .Text().IndexOf(m_sHighlightText) >= 0) Then
                Dim iIdx As Integer = -1
                ' Each search restarts one character after the previous match, so matches may
                ' overlap. "aa" in "aaa" marks positions 0 and 1.
                iIdx = .Text.IndexOf(m_sHighlightText, (iIdx + 1))
                Do While (iIdx >= 0)
                    .SelectionStart = iIdx
                    .SelectionLength = m_sHighlightText.Length()
                    .SelectionBackColor() = Color.Yellow()
                    iIdx = .Text.IndexOf(m_sHighlightText, (iIdx + 1))
                Loop
            End If

            iTopCaretIdx = .GetFirstCharIndexFromLine(iTopLineIdx)
            If (iTopCaretIdx >= 0 And iTopCaretIdx < .Text.Length) Then
                .SelectionStart = iTopCaretIdx
            Else
                .SelectionStart = .Text.Length - 1
            End If
            .SelectionLength = 0
            .ResumeLayout()
        End With
    End Sub

    ''' <summary>
    ''' The character at client point (1,1) is the first visible one, so this gives the index of the
    ''' top visible line.
    ''' </summary>
    Private Function pGetViewTopLineNo() As Integer

        With txtData
            Dim iTopIdx As Integer = .GetCharIndexFromPosition(New Point(1, 1))
            Return .GetLineFromCharIndex(iTopIdx)
        End With
    End Function

    Private Sub pScrollToTargetLine(ByVal v_iTargetLine As Integer)

        With txtData
            Dim iTopCaretIdx As Integer = .GetFirstCharIndexFromLine(v_iTargetLine)
            If (iTopCaretIdx >= 0 And iTopCaretIdx < .Text.Length) Then
                .SelectionStart = iTopCaretIdx
            Else
                '一番下へ
                If (.Text.Length > 0) Then .SelectionStart = .Text().Length - 1
            End If
        End With
    End Sub

    Private m_iCurLineIdx As Integer = -1
    Private Sub pSetCurColor()
        With txtData
            Dim iCaretIdx As Integer = .SelectionStart
            Dim iLineIdx As Integer = .GetLineFromCharIndex(iCaretIdx)

            If iLineIdx = m_iCurLineIdx Then Exit Sub
            If m_iCurLineIdx >= 0 Then
                'e.(1,1)は入ってこない
                Dim iTopIdx As Integer = pGetViewTopLineNo()
                pSetLineColor(m_iCurLineIdx, txtData.BackColor)
            End If
            pSetLineColor(iLineIdx, Color.LightYellow)
            m_iCurLineIdx = iLineIdx

            'e.(1,1)は入ってこない
            Dim iStart As Integer = .GetCharIndexFromPosition(New Point(1, 1))
            .SelectionStart = iCaretIdx
        End With
    End Sub

    Private Sub pSetLineColor(ByVal v_iLine As Integer, ByVal v_oColor As Color)

        With txtData
            Dim iStart As Integer = .GetFirstCharIndexFromLine(v_iLine)
            If iStart < 0 Then iStart = 0
            Dim iEnd As Integer = .GetFirstCharIndexFromLine(v_iLine + 1)
            If iEnd < 0 Then iEnd = iStart
            Dim iLen As Integer = iEnd - iStart
            If iLen < 1 Then
                iLen = .TextLength() - iStart
            End If
            .SuspendLayout()
            .SelectionStart = iStart
            .SelectionLength = iLen

            .SelectionBackColor() = v_oColor

            .SelectionLength() = 0

            .ResumeLayout(False)
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Set when KeyDown consumes Tab or Shift+Tab. The following KeyPress for the same key is then
    ''' marked handled, so no real tab character is inserted, and that KeyPress clears the flag.
    ''' </summary>
    Private m_bKeyEventGuard As Boolean = False

    ''' <summary>
    ''' Consumed keys are not forwarded to KeyDown listeners.
    ''' </summary>
    Private Sub txtData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyDown

        If pKeyChk(e) Then
            m_bKeyEventGuard = True
        Else
            RaiseEvent KeyDown(txtData, e)
        End If
    End Sub

    Private Sub txtData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtData.KeyPress

        If m_bKeyEventGuard Then
            e.Handled = True
            m_bKeyEventGuard = False
        Else
            RaiseEvent KeyPress(txtData, e)
        End If
    End Sub

    Private Sub txtData_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyUp
        RaiseEvent KeyUp(txtData, e)
    End Sub

    ''' <summary>
    ''' Matches KeyData exactly, so only plain Tab and Shift+Tab are taken; combinations such as
    ''' Ctrl+Tab pass through. With TAB_CNT at zero or below, Tab follows AcceptsTab as usual.
    ''' </summary>
    Private Function pKeyChk(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean

        If (CCommon.TAB_CNT > 0) Then
            '{Tab}押下時にスペースに
            Select Case (e.KeyData())
                Case Keys.Tab
                    pChangeTab()
                    Return True
                Case (Keys.Shift Or Keys.Tab)
                    pRemoveIndent()
                    Return True
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Passes the selected text, TAB_CNT and LF as the line separator to CSrchRep.RemoveIndent. The
    ''' text is replaced only when the result's length differs from the selection's. The new block
    ''' is then reselected, so Shift+Tab can be pressed again on it.
    ''' </summary>
    Private Sub pRemoveIndent()
        With txtData
            Dim strTmp As String = CSrchRep.RemoveIndent(.SelectedText(), CCommon.TAB_CNT, vbLf)

            If (strTmp.Length <> .SelectionLength()) Then
                Dim iStart As Integer = .SelectionStart
                InsertText(strTmp)

                .SelectionStart() = iStart
                .SelectionLength() = strTmp.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' The column is the selection start minus the first index of its line. CCommon.MakeTabBlanc
    ''' builds the blanks from that column and TAB_CNT. With a selection, the blanks are passed to
    ''' CSrchRep.AddIndent, the result replaces the selection and is reselected. Without one, the
    ''' blanks are inserted at the caret.
    ''' </summary>
    Private Sub pChangeTab()

        With txtData
            Dim iStart As Integer = .SelectionStart
            Dim iLine As Integer = .GetLineFromCharIndex(.SelectionStart)
            '現在位置までの桁数（段落全体のインデント量）を調べる
            Dim iLineHead As Integer = .GetFirstCharIndexFromLine(iLine)

            Dim strTmp As String = CCommon.MakeTabBlanc(.SelectionStart - iLineHead, CCommon.TAB_CNT)

            If .SelectionLength > 0 Then
                Dim strSplit As String = CSrchRep.AddIndent(.SelectedText, strTmp)
                InsertText(strSplit)

                .SelectionStart = iStart
                .SelectionLength = strSplit.Length
            Else
                InsertText(strTmp)
            End If
        End With
    End Sub

    Private Sub pChangeTab(ByVal v_iTabIdx As Integer)

        With txtData
            .SelectionStart() = v_iTabIdx
            .SelectionLength() = 1

            pChangeTab()
        End With
    End Sub

    ''' <summary>
    ''' Assigning Text here raises TextChanged again, so this method runs nested inside its own
    ''' caller. The caret keeps its numeric index rather than its character. With "\tx" and the
    ''' caret at 2, if the tab became four blanks, the caret would sit among the blanks.
    ''' </summary>
    Private Sub pChangeTabWholeText()

        With txtData
            If (.Text.IndexOf(vbTab) >= 0) Then
                Dim strReplace As String = CCommon.ExchangeTabToBlanc(.Text(), CCommon.TAB_CNT, vbLf)
                If (.Text.Length() <> strReplace.Length()) Then
                    Dim iCaret As Integer = .SelectionStart()
                    .Text() = strReplace
                    .SelectionStart() = iCaret
                End If
            End If
        End With
    End Sub

    Private Sub txtData_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragEnter
        RaiseEvent DragEnter(txtData, e)

        ' Move is set after the listeners have run, so it overrides any effect they chose.
        e.Effect = DragDropEffects.Move
    End Sub
    Private Sub txtData_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragDrop
        RaiseEvent DragDrop(txtData, e)
    End Sub

    ''' <summary>
    ''' Keeps the inner box filling the whole control.
    ''' </summary>
    Private Sub CtlComTxtDef_Resize(ByVal v_oSender As Object, ByVal v_earEventArgs As EventArgs) Handles MyBase.Resize
        With txtData
            .Width = Me.Width
            .Height = Me.Height
        End With
    End Sub

    ''' <summary>
    ''' Order: drop the focus highlight, expand tabs, then notify listeners with the final text.
    ''' </summary>
    Private Sub txtData_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.TextChanged
        ClearHighlight()
        If (CCommon.TAB_CNT > 0) Then pChangeTabWholeText()
        RaiseEvent TextChanged(Me)
    End Sub

    Private Sub txtData_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtData.Validating
        pChkText()
    End Sub

    Private Function pChkText() As Boolean
        With txtData
            If .Text.Length = 0 Then
                Return True
            End If
            If .ReadOnly Then
            End If
            Return True
        End With
    End Function

    ''' <summary>
    ''' Reset on every MouseDown and set when the mouse moves with the left button held.
    ''' Double-click handling acts only when no drag happened since the last press.
    ''' </summary>
    Private m_bSelectingMoved As Boolean = False
    Private Sub txtData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseDown
        m_bSelectingMoved = False
        If (e.Button() = Windows.Forms.MouseButtons.Right) Then
            RaiseEvent RightClick(e)
        End If
    End Sub
    Private Sub txtData_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseMove

        If (e.Button = Windows.Forms.MouseButtons.Left) Then m_bSelectingMoved = True
    End Sub

    Private Sub txtData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseClick
    End Sub

    ''' <summary>
    ''' Acts only if the box already selected something on the double-click. It then takes the
    ''' character under the pointer: a word character goes to ClsCodeStr.GetWordCode, a symbol goes
    ''' to GetSymbolCode, and the selection is set from the values left in iStart and iLen. The
    ''' MouseDoubleClick event is raised with the wrapper as sender, and not after a drag.
    ''' </summary>
    Private Sub txtData_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.MouseDoubleClick
        If (m_bSelectingMoved = False) Then
            Dim sString As String = txtData.Text
            If (sString.Length() > 0) Then
                Dim iStart As Integer = -1
                Dim iLen As Integer = -1
                Dim iIdx As Integer
                Dim chrCur As Char
                With txtData
                    iStart = .SelectionStart
                    iLen = .SelectionLength
                    If (iLen > 0) Then
                        iIdx = txtData.GetCharIndexFromPosition(e.Location)
                        chrCur = sString(iIdx)
                        If ClsCodeStr.IsWordChar(chrCur) Then
                            '単語
                            ClsCodeStr.GetWordCode(sString, iIdx, iStart, iLen)
                        Else
                            If ClsCodeStr.IsSymbolChar(chrCur) Then
                                '記号
                                ClsCodeStr.GetSymbolCode(sString, iIdx, iStart, iLen)
                            End If
                        End If
                        With txtData
                            .SelectionStart() = iStart
                            .SelectionLength() = iLen
                        End With
                    End If
                End With
            End If
            RaiseEvent MouseDoubleClick(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' WordWrap is turned off so long lines scroll sideways, and line indexes used for the caret
    ''' and highlighting follow the text's own line breaks.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化を追加します。
        With txtData
            .WordWrap() = False
            .LanguageOption() = RichTextBoxLanguageOptions.UIFonts
        End With
    End Sub

#End Region
End Class
