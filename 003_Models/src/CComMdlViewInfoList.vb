' Keeps an ordered list of view-list entries, either passed in directly or built from model
' elements, and returns them by position.
Imports Util

''' <summary>
''' Control数１個分の情報リスト
''' </summary>
''' <remarks></remarks>
Public Class CComMdlViewInfoList
    Private m_lstInfoList As New CList

    Public Sub New()

    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_lstInfoList.Count
        End Get
    End Property
    Public Sub Clear()
        m_lstInfoList.Clear()
    End Sub
    Public Overloads Sub AddInfo(ByVal v_oInfo As IComViewListInfo)
        m_lstInfoList.Add(v_oInfo)
    End Sub
    Public Overloads Sub AddInfo(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sMsg As String, ByVal v_mdlViewData As Mdl.CBaseElm)
        Dim info As New CComMdlViewInfo(v_mdlData, v_sMsg, v_mdlViewData)
        m_lstInfoList.Add(info)
    End Sub
    Public Function GetInfo(ByVal v_iIdx As Integer) As IComViewListInfo
        ' Only the upper bound is checked: an index at or past Count gives Nothing, while a
        ' negative index goes straight to the list.
        If v_iIdx >= m_lstInfoList.Count Then
            Return Nothing
        End If
        Return m_lstInfoList(v_iIdx)
    End Function

End Class
