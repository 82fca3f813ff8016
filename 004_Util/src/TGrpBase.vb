''' <summary>
''' Base of the group boxes (Models.TComGrpDef): a plain GroupBox.
''' </summary>
Public Class TGrpBase
    Inherits System.Windows.Forms.GroupBox

End Class
