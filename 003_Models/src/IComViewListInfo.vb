' List entries expose name, kind and message strings plus a ViewTarget action.
Imports Util

''' <summary>
''' 一覧に表示する要素のインタフェース
''' </summary>
''' <remarks></remarks>
Public Interface IComViewListInfo

    Property Nm() As String
    Property Kind() As String
    Property Msg() As String
    Sub ViewTarget()

End Interface
