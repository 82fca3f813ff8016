' Represents a line starting with "#" and splits it into a keyword and up to two targets. Parse
' always consumes exactly one fragment and returns the next.
Namespace CodeElm

''' <summary>
''' #でかき始めた行
''' </summary>
''' <remarks></remarks>
Public Class CDirective
    Inherits CBase

#Region "メンバ"
    Public Keyword As String = "" '識別語
    Public Target As String = "" '処理対象語
    Public SubTarget As String = "" '第二処理対象語
#End Region '============================================================================================================

    ''' <summary>
    ''' コード断片の分析
    ''' </summary>
    ''' <param name="v_oTargetElm">分析対象のコード断片</param>
    ''' <returns>v_oTargetElm以降の断片</returns>
    ''' <remarks></remarks>
    Public Overrides Function Parse(ByVal v_oTargetElm As CCodeFragment) As CCodeFragment

        Dim oElm As CCodeFragment = v_oTargetElm
        If v_oTargetElm.Code.StartsWith("#") Then

            ' For "#include" whose sub code list holds "a.h", Keyword becomes "include" and Target
            ' becomes "a.h"; a second sub code fills SubTarget.
            Me.Keyword = v_oTargetElm.Code.Substring(1)

            Dim lstSubCodes As Util.CList = v_oTargetElm.SubCodeList
            If lstSubCodes.Count > 0 Then
                Me.Target = lstSubCodes(0)
            End If

            If lstSubCodes.Count > 1 Then
                Me.SubTarget = lstSubCodes(1)
            End If
            lstSubCodes = Nothing
        Else
            '古い形式の処理
            Dim asCodeBuf() As String = v_oTargetElm.Code.Split(" "c)
            Me.Keyword = asCodeBuf(0)
            Me.Target = If(asCodeBuf.Length > 1, asCodeBuf(1), Me.Target)
            If Me.Target.IndexOf(";") > 0 Then
                Me.Target = Target.Replace(";", "")
            End If
        End If
        Return oElm.ElmNext
    End Function

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.DIRECTIVE
    End Sub
#End Region '============================================================================================================

End Class

End Namespace
