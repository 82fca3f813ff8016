''' <summary>
''' Base of the inner list of Models.TComLstDef: a plain ListBox.
''' </summary>
Public Class TLstBase
    Inherits System.Windows.Forms.ListBox

End Class
