' Finds constant groups (CEnumBase) in this list, or single values inside them, by a value's full
' name or by its description. Each group keeps its values in ValList. Full-name searches first
' check that the group's Nm appears somewhere in the requested name, then ask ValList to confirm.
' Description searches ask every group's ValList directly. The two ...ByNmDscn functions choose
' between the search kinds with a Boolean flag, and every search walks the groups in list order,
' stops at the first hit and returns Nothing when nothing matches.
Option Explicit On 

Imports System.text

Namespace Mdl
    ''' <summary>
    ''' 列挙値配列はプロパティで持ち，この配列の中から全体検索・指定名称検索をする．
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CEnumBaseList
        Inherits CNodeList

        Dim m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.CnstGrp.Acs")

        ''' <summary>
        ''' 指定された名称のデータを取得する
        ''' </summary>
        ''' <param name="v_sNm">子リストの種類名称あるいは説明文</param>
        ''' <param name="v_bIsDscn">説明の場合 True</param>
        ''' <returns>条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchGrpByChildByNmDscn(ByVal v_sNm As String, ByVal v_bIsDscn As Boolean) As CBaseElm
            ' True sends the text to the description search and False to the full-name search;
            ' either way the caller gets the owning group, not the value.
            If v_bIsDscn Then
                Return SearchGrpByChildDscn(v_sNm)
            End If
            Return SearchGrpByChild(v_sNm)
        End Function

        ''' <summary>
        ''' 指定された名称と一致する子を持つオブジェクト定数を返す
        ''' </summary>
        ''' <param name="v_sFullNm">子リストの種類名称</param>
        ''' <returns>条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchGrpByChild(ByVal v_sFullNm As String) As Models.Mdl.CEnumBase
            For iIdx As Integer = 0 To Count - 1
                With CType(GetElm(iIdx), CEnumBase)
                    ' This is a quick pre-filter: the group's Nm only has to occur anywhere inside
                    ' the full name, so a group named "AB" passes for "XABY", and an empty Nm
                    ' passes for every name; ExistsByFullNm below is what actually decides.
                    If v_sFullNm.IndexOf(.Nm) >= 0 Then
                        If .ValList.ExistsByFullNm(v_sFullNm) Then
                            ' The first group in list order whose values hold the name is
                            ' returned; later groups that would also match are never examined.
                            Return CType(GetElm(iIdx), CEnumBase)
                        End If
                    End If
                End With
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' 指定された説明文と一致する子を持つオブジェクト定数を返す
        ''' </summary>
        ''' <param name="v_sDscn">説明文</param>
        ''' <returns>条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchGrpByChildDscn(ByVal v_sDscn As String) As Models.Mdl.CEnumBase
            For iIdx As Integer = 0 To Count - 1
                With CType(GetElm(iIdx), Models.Mdl.CEnumBase)
                    ' There is no name pre-filter here, so every group's ValList is asked for the
                    ' description until one answers.
                    Dim oVal As CEnumBase.ValInf = CType(.ValList.GetElmByDscn(v_sDscn), CEnumBase.ValInf)
                    If Not IsNothing(oVal) Then
                        Return CType(GetElm(iIdx), Models.Mdl.CEnumBase)
                    End If
                End With
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' 指定された名称のデータを取得する
        ''' </summary>
        ''' <param name="v_sNm">子リストの種類名称あるいは説明文</param>
        ''' <param name="v_bIsDscn">説明の場合 True</param>
        ''' <returns>条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchChildByNmDscn(ByVal v_sNm As String, ByVal v_bIsDscn As Boolean) As CEnumBase.ValInf
            ' This routes the same way as SearchGrpByChildByNmDscn but returns the matching value
            ' instead of its group.
            If v_bIsDscn Then
                Return SearchChildByDscn(v_sNm)
            End If
            Return SearchChild(v_sNm)
        End Function
        ''' <summary>
        ''' 指定された名称に一致するオブジェクト定数の子定数を返す
        ''' </summary>
        ''' <param name="v_sFullNm">子リストの種類名称</param>
        ''' <returns>条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchChild(ByVal v_sFullNm As String) As CEnumBase.ValInf
            For iIdx As Integer = 0 To Count - 1
                With CType(GetElm(iIdx), Models.Mdl.CEnumBase)
                    If v_sFullNm.IndexOf(.Nm) >= 0 Then
                        If .ValList.ExistsByFullNm(v_sFullNm) Then
                            ' The group is asked to resolve the value only after ExistsByFullNm
                            ' has confirmed it holds that full name.
                            Return CType(GetElm(iIdx), Models.Mdl.CEnumBase).GetValByFullNm(v_sFullNm)
                        End If
                    End If
                End With
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' 指定された説明文に一致するオブジェクト定数の子定数を返す
        ''' </summary>
        ''' <param name="v_sDscn">説明文</param>
        ''' <returns>  条件にあう要素があればそれを返す なければ Nothingを返す</returns>
        ''' <remarks></remarks>
        Public Function SearchChildByDscn(ByVal v_sDscn As String) As CEnumBase.ValInf
            For iIdx As Integer = 0 To Count - 1
                With CType(GetElm(iIdx), Models.Mdl.CEnumBase)
                    Dim oVal As CEnumBase.ValInf = CType(.ValList.GetElmByDscn(v_sDscn), CEnumBase.ValInf)
                    If Not IsNothing(oVal) Then
                        ' The value found is returned directly, whereas SearchGrpByChildDscn
                        ' returns the group that holds it.
                        Return oVal
                    End If
                End With
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' テーブル名
            m_sTblNm = "CNST_GRP"
            ' ID 頭文字
            m_sIdPrefix = "CNS"
        End Sub

        ''' <summary>
        ''' 未使用
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function pGetNewRec() As CBaseElm
            Return Nothing
        End Function
    End Class

End Namespace
