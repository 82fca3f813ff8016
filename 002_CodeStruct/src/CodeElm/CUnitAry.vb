' CUnitAry models indexed access such as name[i][j]. Parse takes the name through the base Parse,
' then turns the child of each bracket fragment into an index expression with
' CUnitCalcExp.MakeLogic, stored in order in IdxList. The function-link, parent-block and
' call-collection passes are forwarded to every index unit.
Imports Util.CCommon

Namespace CodeElm

    ''' <summary>
    ''' 一個の引数(配列と同じ格好のもの）を表すクラス
    ''' </summary>
    ''' <remarks></remarks>
Public Class CUnitAry
    Inherits CUnit

#Region "変数"
    ''' <summary>
    ''' arg[1]の場合の arg部分
    ''' </summary>
    ''' <remarks></remarks>
    Public AryNm As String = ""
    ''' <summary>
    ''' arg[1]の場合の [1] の部分の名前
    ''' </summary>
    ''' <remarks></remarks>
    Public IdxList As New Util.CList


#End Region

#Region "名称検索"

    Public Overrides Sub GetFuncCallElm(v_lstElms As Util.CList)
        For Each oElm As CUnit In IdxList
            oElm.GetFuncCallElm(v_lstElms)
        Next
    End Sub

#End Region


#Region "関数リンク"

    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)
        For Each oUnit As CUnit In IdxList
            oUnit.SetFuncLink(v_oGrobal)
        Next
    End Sub
#End Region


#Region "初期設定"
    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

        For Each oElm As CUnit In IdxList
            oElm.SetParentBlock(Me, v_oParentBlock)
        Next

    End Sub
#End Region


#Region "継承メソッド"

    ''' <summary>
    ''' Example: AryNm "a" with indices i and j+1 rebuilds as "a[ i ][ j+1 ]". Index units use their
    ''' own GetCode, so their casts and operators are kept.
    ''' </summary>
    Public Overrides Function GetCode() As String
        Dim sAry As String = AryNm
        For Each oElmIdx As CUnit In IdxList
            Dim sElmIdx As String = oElmIdx.GetCode()
            sAry &= "[ " & sElmIdx & " ]"
        Next
        Return sAry
    End Function

    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment

        MyBase.Parse(v_oRootElm)

        ' AryNm copies the Code set by base Parse. For a "(" root, that Code also includes the
        ' first child's code.
        AryNm = Code

        Dim oIdxElm As CCodeFragment = v_oRootElm.ElmChild

        ' Collection stops at the first sibling without a child, so an empty "[]" ends the index
        ' list.
        Do While oIdxElm IsNot Nothing AndAlso oIdxElm.HasChild

            Dim oIdxElmChild As CCodeFragment = oIdxElm.ElmChild
            Dim oIdx As CUnit = CUnitCalcExp.MakeLogic(oIdxElmChild, oIdxElmChild.GetNextEnd)
            IdxList.Add(oIdx, Nothing)

            oIdxElm = oIdxElm.ElmNext
        Loop


        Return v_oRootElm.ElmNext


    End Function


#End Region


    ''' <summary>
    ''' The base constructor runs first, so ElmKind is LOGIC_UNIT before the kind is set to ARRAY.
    ''' </summary>
    Public Sub New()
        UnitKind = EUnitKind.ARRAY
    End Sub

End Class
End Namespace
