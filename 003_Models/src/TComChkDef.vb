''' <summary>
''' Check box. Its value is "1" when checked and "0" when not.
''' </summary>
Public Class TComChkDef

    '*******************************************************************************
    '
    '   Event
    '
    '*******************************************************************************
    Public Event CheckedChanged(ByVal v_oChkDef As TComChkDef, ByVal e As EventArgs)

    '*******************************************************************************
    '
    '   Property
    '
    '*******************************************************************************
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return chkBase.Text
        End Get
        Set(ByVal value As String)
            chkBase.Text = value
        End Set
    End Property

    Public Overrides Property Val() As String
        Get
            If chkBase.Checked Then
                Return "1"
            End If
            Return "0"
        End Get
        Set(ByVal value As String)
            ' Any string other than exactly "1" unchecks the box, so "0", "", "True" or "true" all
            ' set it off and read back as "0".
            chkBase.Checked = (value = "1")
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return chkBase.Checked
        End Get
        Set(ByVal value As Boolean)
            chkBase.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' When switched on, the width follows the check box and its caption, as in TComLblDef.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return chkBase.AutoSize
        End Get
        Set(ByVal value As Boolean)
            chkBase.AutoSize = value
            If value Then
                ' Only the outer width follows the inner check box; the height stays as laid out.
                Width = chkBase.Width
            End If
        End Set
    End Property

    '*******************************************************************************
    '
    '   Method
    '
    '*******************************************************************************
    ''' <summary>
    ''' A read-only check box still shows its state but no longer changes on a click.
    ''' </summary>
    Public Sub SetReadonly(ByVal v_bReadonly As Boolean)
        ' AutoCheck only stops a click from toggling the box, so Val and Checked can still change
        ' its state from code.
        chkBase.AutoCheck = Not v_bReadonly
    End Sub

    Private Sub chkBase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBase.CheckedChanged
        ' The event is relayed with this control as sender rather than the inner check box, and it
        ' fires for every change of Checked, whether from a click or from Val or Checked.
        RaiseEvent CheckedChanged(Me, e)
    End Sub

    Private Sub chkBase_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBase.SizeChanged
        ' When the caption changes the size of an auto-sized inner box, the outer width is kept in
        ' step with it.
        If AutoSize Then
            Width = chkBase.Width
        End If
    End Sub

    Private Sub TComChkDef_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The outer size drives the inner box only without AutoSize, and the inner width drives
        ' the outer only with it, so these two handlers never pass the size back and forth.
        If Not AutoSize Then
            chkBase.Size = Size
        End If
    End Sub

End Class
