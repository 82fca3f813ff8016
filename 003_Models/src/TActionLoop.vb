' Loop action control that adds nothing to its conditional-processing base beyond its own
' component initialization.
Option Strict On

Imports CodeStruct

Public Class TActionLoop
    Inherits TActionCondProc

    Public Sub New()
        MyBase.New()
        Call Me.InitializeComponent()
    End Sub


End Class
