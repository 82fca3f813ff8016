' Holds the model-file extension constants and a routine that rewrites each assignment to a named
' variable in C source into text built from a template. The template's word "value" is filled with
' the expression that was assigned.
Imports Util

Public Class ClsMdlCom

    '=========================================================
    '定数
    Public Const MDL_FILE_EXT As String = ".mdl"
    Public Const MDL_FILE_OPT_EXT As String = ".opt"

    '=========================================================
    '設定を関数に置き換える
    Public Shared Function ReplaceSettingToFunction(ByVal v_sCode As String, _
        ByVal v_sVarNm As String, ByVal v_sDtFncOut As String, ByVal v_sRepStr As String) As String

        Dim sWorkCodeBase As String = v_sCode
        Dim iSrchPos As Integer = 0
        Do
            ' Each pass looks for the variable from iSrchPos onward. The loop ends when no
            ' occurrence is left.
            iSrchPos = CSrchRep.SearchWordOnCCode(sWorkCodeBase, v_sVarNm, iSrchPos, False)
            If iSrchPos < 0 Then Exit Do

            '=代入文の開始(の代入文)
            Dim iEqSt As Integer = sWorkCodeBase.IndexOf("=", iSrchPos + v_sVarNm.Length)
            iEqSt += 1
            '=代入文の終了(の代入文)
            Dim iEqEd As Integer = sWorkCodeBase.IndexOf(";", iSrchPos + v_sVarNm.Length)
            iEqEd -= 1

            Dim sVal As String = ""
            If iEqSt <= iEqEd Then
                sVal = CSrchRep.SubStr(sWorkCodeBase, iEqSt, iEqEd).Trim()
            End If

            ' The first "=" and the first ";" after the name mark the value, and everything from
            ' the name up to the character before ";" is replaced, so ";" stays. For example, "x =
            ' 5;" with template "SetX(value)" becomes "SetX(5);".
            Dim sRepPart As String = v_sDtFncOut.Replace("value", sVal)
            sWorkCodeBase = CSrchRep.ReplaceByIdx(sWorkCodeBase, iSrchPos, iEqEd, sRepPart)

            ' Moving past the inserted text keeps a template that repeats the variable name from
            ' being matched again.
            iSrchPos += sRepPart.Length
        Loop

        Return sWorkCodeBase
    End Function

End Class
