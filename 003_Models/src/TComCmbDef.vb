' Wraps an inner list control, cmbList, as a selector: most members forward straight to it, and
' its Selected, InputChanged and KeyDown events are raised again from this control, so owners
' subscribe here. Filling goes through AddBegin, AddData and AddEnd, and between AddBegin and
' AddEnd the m_bIsAdding flag drops the Selected and Selected2 events, so a refill does not look
' like a user choice. Val reads and writes the selected data.
Imports Util
Imports Util.CLogMgr

Partial Public Class TComCmbDef
    Implements IComSelector

    Public Event Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements IComSelector.Selected
    Public Event Selected2(ByVal v_oSender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements IComSelector.Selected2
    ''' <summary>
    ''' InputChanged carries this wrapper as sender, not the inner list.
    ''' </summary>
    Public Event InputChanged(ByVal v_oSender As TComCtrlDef, ByVal v_sInput As String)

#Region "パブリックフィールド"
    Public Property NoEventByDataSet() As Boolean Implements IComSelector.NoEventByDataSet
        Get
            Return cmbList.NoEventByDataSet
        End Get
        Set(ByVal value As Boolean)
            cmbList.NoEventByDataSet = value
        End Set
    End Property

    Public Property HasBlankItem() As Boolean
        Get
            Return cmbList.HasBlankItem
        End Get
        Set(ByVal value As Boolean)
            cmbList.HasBlankItem = value
        End Set
    End Property

    Public Sub SetReadonly(ByVal v_bReadonly As Boolean)
        cmbList.IsReadonly = v_bReadonly
    End Sub
#End Region

#Region "パブリックフィールド(ICtlComDef)"
    Public Overrides Property Val() As String
        Get
            Return SelectedData
        End Get
        Set(ByVal value As String)
            SelectedData = value
        End Set
    End Property
#End Region

#Region "パブリックフィールド(IComSelector)"
    Public ReadOnly Property Count() As Integer Implements IComSelector.Count
        Get
            Return cmbList.Count
        End Get
    End Property

    'オーバーライド
    Public Overrides Function IsSet() As Boolean
        ' A negative index means nothing is selected; index 0 counts as set even if it holds a
        ' blank item.
        If SelectedIndex < 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' True only between AddBegin and AddEnd; cmbList_Selected reads it to drop events raised while
    ''' the list is being filled.
    ''' </summary>
    Private m_bIsAdding As Boolean = False

    Public Sub AddBegin() Implements IComSelector.AddBegin
        m_bIsAdding = True
        cmbList.AddBegin()
    End Sub

    Public Sub AddData(ByVal v_oData As Object, ByVal v_sTitle As String) Implements IComSelector.AddData
        cmbList.AddData(v_oData, v_sTitle)
    End Sub

    Public Sub AddEnd() Implements IComSelector.AddEnd
        cmbList.AddEnd()
        ' Cleared only after cmbList.AddEnd, so a Selected raised while the inner list finishes is
        ' still dropped.
        m_bIsAdding = False
    End Sub

    Public Sub Clear() Implements IComSelector.Clear
        cmbList.Clear()
    End Sub

    Public Sub Copy(ByVal v_cmbCopyTo As IComSelector)
        ' AddBegin runs before Clear so the target can hold back selection events for the whole
        ' clear-and-refill; items are copied in order as data plus title, and the target's old
        ' items are discarded.
        v_cmbCopyTo.AddBegin()
        v_cmbCopyTo.Clear()
        For ii As Integer = 0 To cmbList.Count - 1
            Dim oLi As TCmbBase.ListItem = cmbList.Item(ii)
            v_cmbCopyTo.AddData(oLi.Data, oLi.Title)
        Next
        v_cmbCopyTo.AddEnd()
    End Sub

    Default Public Property Item(ByVal v_iIdx As Integer) As Object
        Get
            Dim oLi As TCmbBase.ListItem = cmbList.Item(v_iIdx)
            ' An index with no list item reads as Nothing; the setter likewise ignores such an
            ' index instead of adding an item.
            If IsNothing(oLi) Then Return Nothing
            Return oLi.Data
        End Get
        Set(ByVal value As Object)
            Dim oLi As TCmbBase.ListItem = cmbList.Item(v_iIdx)
            If Not IsNothing(oLi) Then
                oLi.Data = value
            End If
        End Set
    End Property

    Public Property [SelectedData]() As Object Implements IComSelector.SelectedData
        Get
            Return cmbList.SelectedData
        End Get
        Set(ByVal value As Object)
            cmbList.SelectedData = value
        End Set
    End Property

    Public Property [SelectedIndex]() As Integer Implements IComSelector.SelectedIndex
        Get
            Return cmbList.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            cmbList.SelectedIndex = value
        End Set
    End Property

    Public Property [SelectedKey]() As String Implements IComSelector.SelectedKey
        Get
            Return cmbList.SelectedKey
        End Get
        Set(ByVal value As String)
            cmbList.SelectedKey = value
        End Set
    End Property

    Public Sub DropDown()
        cmbList.DropDown()
    End Sub
#End Region

#Region "パブリックフィールド(TCtrlBase)"
    Public Overrides Sub HighlightAndFocus()
        cmbList.HighlightAndFocus()
    End Sub

    Public Overrides Sub ClearHighlight()
        cmbList.ClearHighlight()
    End Sub
#End Region

#Region "プライベートフィールド"
    Private Sub TComCmbDef_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the inner list as wide as this control's client area on every resize.
        cmbList.Width = Me.ClientSize.Width
    End Sub

    Private Sub cmbList_InputChanged(ByVal v_sInput As String) Handles cmbList.InputChanged
        RaiseEvent InputChanged(Me, v_sInput)
    End Sub

    Private Sub cmbList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbList.KeyDown
        ' Routed through this control's own KeyDown so handlers on the wrapper see keys typed in
        ' the inner list.
        Me.OnKeyDown(e)
    End Sub

    Private Sub cmbList_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbList.Selected
        ' Outside a fill, both event forms fire: Selected first, then Selected2 with this control
        ' as sender.
        If m_bIsAdding Then Exit Sub
        RaiseEvent Selected(v_iIdx, v_oData)
        RaiseEvent Selected2(Me, v_iIdx, v_oData)
    End Sub
#End Region


End Class
