' Provides the factory that the box view uses to create its blocks, arrows, memos and relation
' memos. Each public Get method delegates to a protected overridable pGet method, so a subclass
' can swap the concrete item type. The item classes only set default display properties in their
' constructors. GetNewArrow also creates a relation memo and attaches it to the arrow before
' returning it.
Imports System.Drawing
Imports BoxView

Public Class CComBoxviewMakeItem
    Inherits CElmCreator


    Public Overrides Function GetNewBlock() As CElmBox
        Return pGetNewBlock()
    End Function

    Public Overrides Function GetNewArrow() As CElmLine
        ' The relation memo comes from GetNewRelMemo rather than directly from pGetNewRelMemo, so
        ' a subclass override of either one also applies to the memo attached to the arrow.
        Dim oElm As CComBoxviewItemArrow = pGetNewArrow()

        Dim oRelMemo As CElmBox = GetNewRelMemo()
        oElm.AddRelMemo(oRelMemo)

        Return oElm
    End Function

    Public Overrides Function GetNewMemo() As CElmBox
        Return pGetNewMemo()
    End Function

    Public Overrides Function GetNewRelMemo() As CElmBox
        Return pGetNewRelMemo()
    End Function

    Protected Overridable Function pGetNewBlock() As CComBoxviewItemBox
        Return New CComBoxviewItemBox
    End Function

    Protected Overridable Function pGetNewArrow() As CComBoxviewItemArrow
        Return New CComBoxviewItemArrow
    End Function

    Protected Overridable Function pGetNewMemo() As CComBoxviewItemMemo
        Return New CComBoxviewItemMemo
    End Function

    Protected Overridable Function pGetNewRelMemo() As CComBoxviewItemRelMemo
        Return New CComBoxviewItemRelMemo
    End Function

End Class

Public Class CComBoxviewItemBox : Inherits CElmBox

    Public Sub New()
    End Sub

End Class

Public Class CComBoxviewItemArrow : Inherits CElmLine
    Public Sub New()
        ' The arrow starts with MakeByClick set to False.
        MakeByClick = False
    End Sub
End Class

Public Class CComBoxviewItemMemo : Inherits CComBoxviewItemBox
    ''' <summary>
    ''' A memo keeps a frame and a white background and is flagged with IsMemo, unlike the relation
    ''' memo below.
    ''' </summary>
    Public Sub New()
        Shape = CElmBox.ShapeMode.RECTANGLE
        NoBg = False
        NoFrame = False
        BgColor = Color.White
        IsMemo = True
    End Sub

End Class

Public Class CComBoxviewItemRelMemo : Inherits CElmBox
    ''' <summary>
    ''' A relation memo draws neither a background nor a frame, so only its content shows next to
    ''' its arrow.
    ''' </summary>
    Public Sub New()
        Shape = ShapeMode.RECTANGLE
        NoBg = True
        NoFrame = True
    End Sub

End Class
