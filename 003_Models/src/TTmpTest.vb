''' <summary>
''' Control placed on the FTmpTest layout form; it adds nothing to TComCtrlDef.
''' </summary>
Public Class TTmpTest

End Class
