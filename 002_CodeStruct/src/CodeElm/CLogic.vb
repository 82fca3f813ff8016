' Base for statement-level elements, tagged by LogicKind as a single sentence, a sentence group,
' an if or a loop. It lets callers treat a one-sentence group as that sentence and test whether
' the element is a switch.
Imports Util

Namespace CodeElm
    Public Class CLogic
        Inherits CBase

        Public Enum ELogicKind
            SENTENCE
            IF_LOGIC
            LOOP_LOGIC
            SENTENCE_GRP
        End Enum

        Public LogicKind As ELogicKind = ELogicKind.SENTENCE

        ''' <summary>
        ''' Only if and loop logic count as non-units; sentences and groups are units.
        ''' </summary>
        Function IsUnit() As Boolean
            Select Case LogicKind
                Case ELogicKind.IF_LOGIC, ELogicKind.LOOP_LOGIC
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' A group holding one sentence unwraps to that sentence; a larger group, or any other
        ''' kind, is returned as is.
        ''' </summary>
        Function GetGrpOrUnit() As CBase
            If Me.LogicKind = ELogicKind.SENTENCE_GRP Then
                Dim oGrp As CSentenceGrp = Me
                If oGrp.SentenceList.Count > 1 Then
                    Return Me
                Else
                    Return oGrp.SentenceList(0)
                End If
            End If

            Return Me
        End Function

        Function IsSwitchingLogic() As Boolean
            Dim oGrpOrUnit As CBase = Me.GetGrpOrUnit
            If oGrpOrUnit Is Nothing Then
                Return False
            End If

            If oGrpOrUnit.ElmKind = EElmKind.SWITCHING Then
                Return True
            End If
            Return False
        End Function

        Public Sub New()
            MyBase.New()
            ElmKind = EElmKind.LOGIC
        End Sub
    End Class
End Namespace
