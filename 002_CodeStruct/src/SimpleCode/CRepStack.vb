' Combines several IReplace rewriters behind the same interface, so a stack of them can stand
' wherever a single one is expected.
Namespace SimpleCode
Public Class CRepStack
    Implements IReplace

    Dim m_lstRepStack As New Util.CList()

#Region "スタック操作"
    Public Sub Push(ByVal v_oRep As IReplace)
        '外部公開用スタック・Push
        m_lstRepStack.StackPush(v_oRep)
    End Sub

    Public Function Pop() As IReplace
        '外部公開用スタック・Pop
        Return m_lstRepStack.StackPop()
    End Function

    Public Sub PopAll()
        m_lstRepStack.Clear()
    End Sub
#End Region

#Region "置換"
    Public Overloads Function HasTarget() As Boolean _
        Implements IReplace.HasTarget

        '対象のすべての変数をコードから探し、
        '１つでも発見できたらTrue()を返す。
        For Each oRep As IReplace In m_lstRepStack
            If oRep.HasTarget() = True Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Overloads Function Replace(ByVal v_sCode As String) As String _
        Implements IReplace.Replace

        Dim sTgtCode As String = v_sCode

        'コードに含まれる、対象の変数を置換する。
        With m_lstRepStack
            ' Walks from the highest index down, and only entries whose HasTarget is True rewrite.
            ' Each works on the previous result, so the order of Push decides which rewrite sees
            ' the other's output.
            For nLoop As Integer = .Count - 1 To 0 Step -1
                Dim oRep As IReplace = .Item(nLoop)
                If oRep.HasTarget() Then
                    sTgtCode = oRep.Replace(sTgtCode)
                End If
            Next
        End With

        Return sTgtCode
    End Function
#End Region

#Region "検索"
    Public Overloads Function Exists(ByVal v_sCode As String) As Boolean _
      Implements IReplace.Exists
        '対象のすべての変数をコードから探し、
        '１つでも発見できたらTrue()を返す。
        For Each oRep As IReplace In m_lstRepStack
            If oRep.Exists(v_sCode) Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region
End Class
End Namespace
