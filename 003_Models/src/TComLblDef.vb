' Wraps an inner Label, lblLabel, in a TComCtrlDef-based control, passing text, font, color and
' alignment settings on to that label and re-raising its mouse and focus events as this control's
' own events, with this control as sender. Two size handlers keep the control and the label in
' step: with AutoSize on, the control's width follows the label, and with it off, the label is
' stretched to the control's size. Horizontal and vertical alignment are kept in two fields and
' combined into one ContentAlignment whenever either one changes. HighlightText remembers the
' label's previous fore color so it can put it back when the search text stops matching.
Imports Util
Partial Public Class TComLblDef
    Inherits TComCtrlDef


    '*******************************************************************************
    '
    '   Field / Private Param
    '
    '*******************************************************************************
    'Logger
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Lbl.Def")


    ''' <summary>
    ''' Together with the vertical default below, this gives TopLeft, the same as the fallback in
    ''' pAjustTextPos.
    ''' </summary>
    Private m_eTextAlign As ETextAlign = ETextAlign.LEFT

    Private m_eTextAlignV As ETextAlignV = ETextAlignV.TOP

    ''' <summary>
    ''' Last fore color that was not the highlight color, put back when a highlight is removed.
    ''' </summary>
    Private m_clrDefColor As Color

    '*******************************************************************************
    '
    '   Enum
    '
    '*******************************************************************************
    Public Enum ETextAlign As Integer
        LEFT = 0
        RIGHT = 1
        CENTER = 2
    End Enum

    Public Enum ETextAlignV As Integer
        TOP = 0
        BOTTOM = 1
        CENTER = 2
    End Enum

    '*******************************************************************************
    '
    '   Event
    '
    '*******************************************************************************
    Public Event RightClick(v_oSender As TComCtrlDef, e As System.Windows.Forms.MouseEventArgs)
    Public Event LblClick(v_oSender As TComCtrlDef, e As System.Windows.Forms.MouseEventArgs)
    Public Event DblClick(v_oSender As TComCtrlDef)
    ''' <summary>
    ''' These Shadows events hide the base Control events of the same name. Handlers in this class
    ''' that use Handles Me.X therefore receive the versions raised here from the label handlers.
    ''' </summary>
    Public Shadows Event MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseLeave(sender As Object, e As System.EventArgs)
    Public Shadows Event MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event Enter(sender As Object, e As System.EventArgs)

    '*******************************************************************************
    '
    '   Property
    '
    '*******************************************************************************
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text As String
        Get
            ' Only the inner label holds the text, and the base Text is never set.
            Return lblLabel.Text
        End Get
        Set(value As String)
            lblLabel.Text = value
        End Set
    End Property


    Public Overrides Property AutoSize As Boolean
        Get
            Return lblLabel.AutoSize
        End Get
        Set(value As Boolean)
            lblLabel.AutoSize = value
            ' Turning AutoSize on copies the width at once. Turning it off keeps the current
            ' width, and the label is resized only on the control's next SizeChanged.
            If value Then
                Width = lblLabel.Width
            End If
        End Set
    End Property

    Public Property TextAlign As ETextAlign
        Get
            Return m_eTextAlign
        End Get
        Set(v_eAlign As ETextAlign)
            m_eTextAlign = v_eAlign
            pAjustTextPos()
        End Set
    End Property

    Public Property TextAlignV As ETextAlignV
        Get
            Return m_eTextAlignV
        End Get
        Set(v_eAlign As ETextAlignV)
            m_eTextAlignV = v_eAlign
            pAjustTextPos()
        End Set
    End Property


    Public Property FontBold As Boolean
        Get
            Return lblLabel.Font.Bold
        End Get
        Set(v_bBold As Boolean)
            With lblLabel
                If v_bBold Then
                    ' The font is replaced only when the bold state actually changes. The new
                    ' style is Bold or Regular alone, so italic or underline is dropped, for
                    ' example Italic becomes Bold.
                    If (Not .Font.Bold) Then
                        .Font = New System.Drawing.Font(.Font, FontStyle.Bold)
                    End If
                ElseIf .Font.Bold Then
                    .Font = New System.Drawing.Font(.Font, FontStyle.Regular)
                End If
            End With
        End Set
    End Property

    Public Function GetFontSize() As Integer
        ' Font.Size is a Single and is converted to Integer with rounding, so 9.75 returns 10.
        Return lblLabel.Font.Size()
    End Function

    Public Sub ChangeFontSize(v_iDiff As Integer)
        With lblLabel
            ' A negative v_iDiff shrinks the font, for example 9 with -2 gives 7. The result must
            ' stay above zero, or the Font constructor throws ArgumentException.
            .Font = New System.Drawing.Font(.Font.FontFamily, .Font.Size() + v_iDiff, .Font.Style)
        End With
    End Sub

    Public Overrides Sub SetForeColor(v_eColor As CComColor.EColor)
        MyBase.SetForeColor(v_eColor)
        ' The base handles the control itself, and the label is given the same resolved color so
        ' both match.
        lblLabel.ForeColor = CComColor.Val(v_eColor)
    End Sub

    Public Overrides Sub SetBgColor(v_eColor As CComColor.EColor)
        MyBase.SetBgColor(v_eColor)
        lblLabel.BackColor = CComColor.Val(v_eColor)
    End Sub

    Public Overrides Sub HighlightText(v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        With lblLabel
            ' The highlight color is never stored as the default, so a second highlight call
            ' cannot overwrite the color that will be restored.
            If .ForeColor <> Color.LightYellow Then
                m_clrDefColor = .ForeColor
            End If
            ' The search is case-sensitive. An empty v_sTarget returns index 0, so it highlights
            ' every label.
            If .Text.IndexOf(v_sTarget) >= 0 Then
                .ForeColor = Color.LightYellow
            ElseIf .ForeColor = Color.LightYellow Then
                .ForeColor = m_clrDefColor
            End If
        End With
    End Sub

    Private Sub lblLabel_Enter(sender As Object, e As System.EventArgs) Handles lblLabel.Enter
        RaiseEvent Enter(Me, e)
    End Sub

    Private Sub lblLabel_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseClick
        RaiseEvent LblClick(Me, e)
    End Sub

    Private Sub lblLabel_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDoubleClick
        RaiseEvent MouseDoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Because Enter is shadowed, this runs when lblLabel_Enter or lblLabel_MouseDown raises Enter,
    ''' and it moves focus to this control.
    ''' </summary>
    Private Sub TComLblDef_Enter(sender As Object, e As System.EventArgs) Handles Me.Enter
        Focus()
    End Sub

    ''' <summary>
    ''' This handles the shadowed MouseDoubleClick raised from the label's double-click, turning it
    ''' into DblClick.
    ''' </summary>
    Private Sub TComLblDef_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        RaiseEvent DblClick(Me)
    End Sub

    Private Sub TComLblDef_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' This handles the shadowed MouseDown raised by lblLabel_MouseDown. Only the right button
        ' produces RightClick, and other buttons raise nothing further here.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent RightClick(Me, e)
        End If
    End Sub

    Private Sub lblLabel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        ' Enter is raised before MouseDown, so focus moves to this control before MouseDown and
        ' RightClick handlers run.
        RaiseEvent Enter(Me, e)
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub lblLabel_MouseLeave(sender As Object, e As System.EventArgs) Handles lblLabel.MouseLeave
        RaiseEvent MouseLeave(Me, e)
    End Sub

    ''' <summary>
    ''' This handles the label's MouseMove despite its name, as does the MouseUp handler below.
    ''' </summary>
    Private Sub TComLblDef_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub TComLblDef_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub lblLabel_SizeChanged(sender As Object, e As System.EventArgs) Handles lblLabel.SizeChanged
        ' When the label resizes itself, for example after a text change with AutoSize on, only
        ' the width is copied and the control's height is left as it is.
        If AutoSize Then
            Width = lblLabel.Width
        End If
    End Sub

    Private Sub TBaseLbl_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        ' With AutoSize off, the label always fills the whole control.
        If Not AutoSize Then
            lblLabel.Size = Size
        End If
    End Sub


    Private Sub pAjustTextPos()
        Dim lc_eContents As System.Drawing.ContentAlignment = Drawing.ContentAlignment.TopLeft
        ' The vertical setting picks the row and the horizontal setting picks the column. A value
        ' outside either enum leaves TopLeft.
        Select Case m_eTextAlignV
            Case ETextAlignV.TOP
                Select Case m_eTextAlign
                    Case ETextAlign.LEFT
                        lc_eContents = Drawing.ContentAlignment.TopLeft
                    Case ETextAlign.RIGHT
                        lc_eContents = Drawing.ContentAlignment.TopRight
                    Case ETextAlign.CENTER
                        lc_eContents = Drawing.ContentAlignment.TopCenter
                End Select
            Case ETextAlignV.BOTTOM
                Select Case m_eTextAlign
                    Case ETextAlign.LEFT
                        lc_eContents = Drawing.ContentAlignment.BottomLeft
                    Case ETextAlign.RIGHT
                        lc_eContents = Drawing.ContentAlignment.BottomRight
                    Case ETextAlign.CENTER
                        lc_eContents = Drawing.ContentAlignment.BottomCenter
                End Select
            Case ETextAlignV.CENTER
                Select Case m_eTextAlign
                    Case ETextAlign.LEFT
                        lc_eContents = Drawing.ContentAlignment.MiddleLeft
                    Case ETextAlign.RIGHT
                        lc_eContents = Drawing.ContentAlignment.MiddleRight
                    Case ETextAlign.CENTER
                        lc_eContents = Drawing.ContentAlignment.MiddleCenter
                End Select
        End Select
        lblLabel.TextAlign = lc_eContents
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        lblLabel.AutoSize = False
        ' The label starts fixed-size and as large as the control, so AutoSize, which reads the
        ' label, starts as False.
        lblLabel.Size = Size

    End Sub

End Class
