Imports Util

''' <summary>
''' 置き換え用文字を保持できるインタフェース
''' </summary>
''' <remarks></remarks>
Public Interface ICtlComDef

    ''' <summary>
    ''' Designer labels set Val to the same text as Text.
    ''' </summary>
    Property Val() As String
End Interface
