' Holds an ordered list of sentences as one logic element and forwards the tree passes, code
' output and name lookup to each member in list order.
Imports Util

Namespace CodeElm
    Public Class CSentenceGrp
        Inherits CLogic

        Public SentenceList As New CList

        Public Overrides Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
            For Each oSentence As CBase In SentenceList
                oSentence.SetFuncLink(v_oGrobal)
            Next
        End Sub

        Public Overrides Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)
            MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
            For Each oSentence As CBase In SentenceList
                oSentence.SetParentBlock(Me, v_oParentBlock)
            Next
        End Sub

        ''' <summary>
        ''' Only members whose ElmKind is LOGIC are visited in these two passes; other members are
        ''' skipped.
        ''' </summary>
        Overrides Sub GetFuncCallElm(ByVal v_lstElms As CList)
            For Each oBase As CBase In SentenceList
                If oBase.ElmKind = EElmKind.LOGIC Then
                    CType(oBase, CLogic).GetFuncCallElm(v_lstElms)
                End If
            Next
        End Sub

        Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As CList)
            For Each oBase As CBase In SentenceList
                If oBase.ElmKind = EElmKind.LOGIC Then
                    CType(oBase, CLogic).SetClassNmToMethodCall(v_lstListOfVars)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each member becomes one line ending with CRLF, including the last one.
        ''' </summary>
        Public Overrides Function GetCode() As String
            Dim sCode As String = ""
            For Each oSentence As CBase In Me.SentenceList
                Dim sLine As String = oSentence.GetCodeWithComment()
                sCode += sLine + vbCrLf
            Next
            Return sCode
        End Function

        ''' <summary>
        ''' Returns the first match in list order, or Nothing when no member has one.
        ''' </summary>
        Public Overrides Function GetElmByName(ByVal v_sElmName As String) As CBlockFunc
            For Each oSentence As CBase In SentenceList
                Dim oFunc As CBlockFunc = oSentence.GetElmByName(v_sElmName)
                If oFunc IsNot Nothing Then
                    Return oFunc
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Only the logic kind is set here; ElmKind comes from the CLogic constructor, which runs
        ''' implicitly first.
        ''' </summary>
        Public Sub New()
            LogicKind = ELogicKind.SENTENCE_GRP
        End Sub
    End Class
End Namespace
