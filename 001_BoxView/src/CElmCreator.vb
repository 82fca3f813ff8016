''' <summary>
''' Factory for diagram elements. Blocks and arrows are plain new instances, and both memo kinds are
''' boxes flagged IsMemo, so they differ only when a subclass overrides them. CanAddThisItem accepts
''' every item unless overridden.
''' </summary>
Public Class CElmCreator

    Public Overridable Function GetNewBlock() As CElmBox
        Return New CElmBox
    End Function

    Public Overridable Function GetNewArrow() As CElmLine
        Return New CElmLine
    End Function

    Public Overridable Function GetNewMemo() As CElmBox
        Dim oBox As New CElmBox
        oBox.IsMemo = True
        Return oBox
    End Function

    Public Overridable Function GetNewRelMemo() As CElmBox
        Dim oBox As New CElmBox
        oBox.IsMemo = True
        Return oBox
    End Function

    Public Overridable Function CanAddThisItem(ByVal v_oItem As CElm) As Boolean
        Return True
    End Function
End Class
