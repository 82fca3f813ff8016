' Represents a line that holds only a comment and is tagged with the COMMENT kind.
Namespace CodeElm

''' <summary>
''' コメントのみの行
''' </summary>
''' <remarks></remarks>
Public Class CComment
    Inherits CBase

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.COMMENT
    End Sub
#End Region '============================================================================================================

End Class

End Namespace
