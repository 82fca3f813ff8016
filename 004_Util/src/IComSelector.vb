''' <summary>
''' Contract for selector controls that hold titled data items: items are cleared and added, the
''' selection is read or set by index, key or data, and two Selected events report it.
''' </summary>
Public Interface IComSelector
    Event Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object)
    Event Selected2(ByVal v_oSender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object)
    Property NoEventByDataSet() As Boolean

    Property SelectedIndex() As Integer
    Property SelectedKey() As String
    Property SelectedData() As Object
    ReadOnly Property Count() As Integer

    Sub Clear()
    Sub AddBegin()
    Sub AddEnd()
    Sub AddData(ByVal v_oData As Object, ByVal v_sTitle As String)
End Interface
