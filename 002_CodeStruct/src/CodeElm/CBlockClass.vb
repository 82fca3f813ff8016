' Represents one class by reusing the file block's parsing. ParseCode copies the class name and
' attributes from the class fragment, then runs the inherited file parse on it, so the class's
' methods land in the inherited CodeElmList.
Imports Util


Namespace CodeElm
    Public Class CBlockClass
        Inherits CBlockFile

        Public ClassNm As String = ""
        Public ParentClassNm As String = ""

        Public PreAttr As String = ""
        Public PostAttr As String = ""

        Sub ParseCode(ByVal v_oTargetElm As CCodeFragmentClass)
            Me.ClassNm = v_oTargetElm.ClassNm
            Me.PreAttr = v_oTargetElm.PreAttr
            Me.PostAttr = v_oTargetElm.PostAttr

            ParseFileCode(v_oTargetElm)
        End Sub

        ''' <summary>
        ''' Unlike the file version, only methods are listed here and nested classes are left out.
        ''' </summary>
        Public Overrides Function GetOverviewCode() As String
            Dim oSb As New System.Text.StringBuilder

            For Each oFunc As CBlockFunc In Me.CodeElmList
                oSb.AppendLine(oFunc.Nm + "()")
            Next

            Return oSb.ToString
        End Function

        Public Sub New()
            MyBase.New()

            Me.ElmKind = EElmKind.CLAS
        End Sub

    End Class
End Namespace
