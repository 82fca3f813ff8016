''' <summary>
''' Base of the labels placed on forms (FComModifier.lblHelp): a plain Label.
''' </summary>
Public Class TLblBase
    Inherits System.Windows.Forms.Label

End Class
