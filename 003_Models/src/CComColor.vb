' Maps each EColor value to the matching System.Drawing.Color through a single Select Case. Every
' value except DEF has its own case; DEF falls through to the final return.
Option Explicit On

Public Class CComColor

    Public Enum EColor As Integer
        DEF
        BLUE
        RED
        GREEN
        YELLOW
        BLACK
        GRAY
        WHITE
    End Enum

    Public Shared Function Val(ByVal v_eMode As EColor) As System.Drawing.Color

        Select Case v_eMode
            Case EColor.RED
                Return System.Drawing.Color.Red
            Case EColor.BLUE
                Return System.Drawing.Color.Blue
            Case EColor.GREEN
                Return System.Drawing.Color.Green
            Case EColor.YELLOW
                Return System.Drawing.Color.Yellow
            Case EColor.BLACK
                Return System.Drawing.Color.Black
            Case EColor.GRAY
                Return System.Drawing.Color.Gray
            Case EColor.WHITE
                Return System.Drawing.Color.White
        End Select

        ' DEF lands here, and Nothing for a structure gives the default Color, which equals
        ' Color.Empty, not a visible color.
        Return Nothing
    End Function

End Class
