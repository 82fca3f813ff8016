' Builds a composite text-entry control that forwards its text, font, colour, read-only, caret and
' highlight members to an inner text box, txtData. It re-raises txtData's key, text-change and
' right-click events with this control as the sender. The KeyPress and KeyUp events pass the inner
' TextBox instead. Dropped strings are inserted into txtData. On Enter the control registers
' itself as the main window's current text field, and the shared s_oCurTxt records which instance
' that is so Disposed clears the registration only for its owner. A flag joins TextChanged and
' Leave so TextChangedLeave fires once per edited visit.
Imports TxtBase = Util.TTxtBase

Public Class TComTxtDef
    Inherits TComCtrlDef

#Region "Event"
    Public Event KeyPress(ByVal v_txtTextBox As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event KeyUp(ByVal v_txtTextBox As TextBox, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextChanged(ByVal v_oSender As TComTxtDef)
    Public Event TextChangedLeave(ByVal v_oSender As TComTxtDef)
    Public Event RightClick(ByVal v_oSender As TComTxtDef, ByVal e As System.Windows.Forms.MouseEventArgs)
#End Region 'Event

#Region "Property"
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Visible), _
            System.ComponentModel.Browsable(True)> _
    Overrides Property Text() As String
        Get
            Return txtData.Text
        End Get
        Set(ByVal value As String)
            ' Text longer than MaxLength is cut rather than rejected. For example, with MaxLength
            ' 5, assigning "abcdefg" stores "abcde".
            If value.Length > txtData.MaxLength Then _
                txtData.Text = value.Substring(0, txtData.MaxLength) _
            Else _
                txtData.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Val is an alias of Text, so it gets the same MaxLength truncation.
    ''' </summary>
    Overrides Property Val() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property
    Overrides Property TextBackColor() As System.Drawing.Color
        Get
            Return txtData.TextBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            txtData.TextBackColor = value
        End Set
    End Property
#End Region 'Property

#Region "Function"
    Overrides Function GetTextFont() As System.Drawing.Font
        Return txtData.GetTextFont
    End Function
    Overrides Sub SetTextFont(ByVal value As Font)
        txtData.SetTextFont(value)
    End Sub

    Sub SetReadonly(ByVal v_bReadonly As Boolean)
        txtData.IsReadonly = v_bReadonly
    End Sub
    Sub SetContextMenu(ByVal v_oMenu As ContextMenuStrip)
        txtData.SetContextMenu(v_oMenu)
    End Sub
    ''' <summary>
    ''' Any character counts as set, spaces included. Only an empty text gives False.
    ''' </summary>
    Overrides Function IsSet() As Boolean
        If txtData.Text.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Overrides Function ChkValid() As Boolean
        If Not MyBase.ChkValid() Then
            Return False
        End If
        Return True
    End Function
    Public Function GetCaretPos() As Point
        Return txtData.GetCaretPos()
    End Function
    Public Overrides Sub HighlightAndFocus()
        txtData.HighlightAndFocus()
    End Sub
    Public Overrides Sub ClearHighlight()
        txtData.ClearHighlight()
    End Sub
#End Region 'Function

#Region "Define"
    Dim m_bWidhtResizable As Boolean = True
    Dim m_bHeightResizable As Boolean = True
    Dim m_bTextChanged As Boolean = False
    ''' <summary>
    ''' Shared by every instance, it holds the instance that last registered with the main window on
    ''' Enter. Disposed compares against it so one control's disposal never clears another control's
    ''' registration.
    ''' </summary>
    Private Shared s_oCurTxt As TComTxtDef = Nothing
#End Region 'Define

#Region "Function"
    Protected Property WidthResizable() As Boolean
        Get
            Return m_bWidhtResizable
        End Get
        Set(ByVal Value As Boolean)
            m_bWidhtResizable = Value
        End Set
    End Property
    Protected Property HeightResizable() As Boolean
        Get
            Return m_bHeightResizable
        End Get
        Set(ByVal Value As Boolean)
            m_bHeightResizable = Value
        End Set
    End Property
    Public Function ChkTxt(ByVal v_sStr As String) As Boolean
        Return txtData.ChkTxt(v_sStr)
    End Function
    Public Function ChkTxt() As Boolean
        Return txtData.ChkTxt()
    End Function
    Public Function GetIme() As System.Windows.Forms.ImeMode
        Return txtData.GetIme
    End Function
#End Region 'Function

#Region "Control"
    ''' <summary>
    ''' This is an overridable hook that decides whether a drag is accepted. The base rule accepts
    ''' only data that can be read as a String.
    ''' </summary>
    Protected Overridable Function pChkDragDt(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        If e.Data.GetDataPresent(GetType(String)) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' This is the overridable drop action, reached only after the drop event. An empty dropped
    ''' string is ignored; otherwise the text goes through txtData.InsertText.
    ''' </summary>
    Protected Overridable Sub pNotifyDrag(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim v_sTmp As String = CStr(e.Data.GetData(GetType(String)))

        If v_sTmp.Length > 0 Then
            txtData.InsertText(v_sTmp)
        End If
    End Sub
#End Region 'Control

#Region "Event"
    Private Sub TComTxtDef_Disposed( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles Me.Disposed
        ' The main window's current field is cleared only when this control was the one
        ' registered.
        If Not IsNothing(CMainCtrl.MainFrm) AndAlso s_oCurTxt Is Me Then
            CMainCtrl.MainFrm.SetCurText(Nothing)
            ' Resetting the shared field as well keeps it in step with the main window. A later
            ' disposal of this same object then cannot match again.
            s_oCurTxt = Nothing
        End If
    End Sub
    Private Sub TComTxtDef_Enter( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles Me.Enter
        ' The main window and s_oCurTxt are updated together, and only when a main window exists.
        ' This keeps the Disposed check consistent with what the window holds.
        If Not IsNothing(CMainCtrl.MainFrm) Then
            CMainCtrl.MainFrm.SetCurText(Me)
            s_oCurTxt = Me
        End If
    End Sub
    Private Sub CtlComTxtDef_Resize(
                    ByVal v_oSender As Object, _
                    ByVal v_earEventArgs As System.EventArgs) Handles Me.Resize
        ' When width resizing is enabled, the inner text box is stretched to the outer control's
        ' width on every resize.
        If m_bWidhtResizable Then
            txtData.Width = Me.Width
        End If
        If m_bHeightResizable Then
        End If
    End Sub
    Private Sub txtData_DragEnter(ByVal v_txtTextBox As System.Windows.Forms.TextBox, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragEnter
        If pChkDragDt(e) Then
            ' Move is offered only when pChkDragDt accepts the data. Otherwise Effect is left as
            ' the event supplied it.
            e.Effect = System.Windows.Forms.DragDropEffects.Move
        End If
    End Sub
    Private Sub txtData_DragDrop(ByVal v_txtTextBox As System.Windows.Forms.TextBox, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtData.DragDrop
        pNotifyDrag(e)
    End Sub
    Private Sub txtData_KeyPress(ByVal v_txtTextBox As System.Windows.Forms.TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtData.KeyPress
        RaiseEvent KeyPress(v_txtTextBox, e)
    End Sub
    Private Sub txtData_KeyUp(ByVal v_txtTextBox As System.Windows.Forms.TextBox, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyUp
        RaiseEvent KeyUp(v_txtTextBox, e)
    End Sub
    Private Sub txtData_TextChanged(ByVal v_oSender As Util.TTxtBase) Handles txtData.TextChanged
        RaiseEvent TextChanged(Me)
        ' The flag is set after TextChanged is raised and stays set until txtData loses focus.
        m_bTextChanged = True
    End Sub
    Private Sub txtData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.Leave
        ' Several edits in one visit produce a single TextChangedLeave, because the flag is
        ' cleared here. For example, typing three characters and leaving raises it once, and
        ' leaving again with no edits raises nothing.
        If m_bTextChanged Then
            RaiseEvent TextChangedLeave(Me)
            m_bTextChanged = False
        End If
    End Sub
    Private Sub txtData_RightClick(ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.RightClick
        RaiseEvent RightClick(Me, e)
    End Sub
#End Region 'Event

    ''' <summary>
    ''' The designer builds txtData first, so the font and SelectAtFocus settings below can only be
    ''' applied after InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SetTextFont(CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.TXT_FIXED))
        txtData.SelectAtFocus = True
    End Sub

End Class
