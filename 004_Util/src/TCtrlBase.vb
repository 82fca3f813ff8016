''' <summary>
''' Common base of the input controls: highlighting of an item found by a search or a check, and the
''' input checks (IsSet, ChkValid) that subclasses override.
''' </summary>
Public Class TCtrlBase
    Inherits System.Windows.Forms.UserControl

    ' Colours for a highlighted control and the colours restored by ClearHighlight.
    Protected pHighlighted As Boolean = False
    Protected pHighBgClr As Color = Color.Yellow
    Protected pHighFrClr As Color = Color.Black
    Protected pDefBgClr As Color = SystemColors.Window
    Protected pDefFrClr As Color = SystemColors.WindowText

    Public Overridable Sub HighlightAndFocus()
        Focus()
        pHighlighted = True
    End Sub

    Public Overridable Sub ClearHighlight()
        pHighlighted = False
    End Sub

    ''' <summary>
    ''' True when the control holds an input; a control without input is always set.
    ''' </summary>
    Public Overridable Function IsSet() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' True when the input is valid.
    ''' </summary>
    Public Overridable Function ChkValid() As Boolean
        Return True
    End Function

End Class
