' Provides three small in-memory structures: a tree of title/value pairs, a WinForms tree node
' that carries extra parameters and cascades check state, and an ordered list of value/title
' choices. CTreeNode builds its tree downward only: AddChild wraps data in a new child and returns
' it so callers can keep adding below it. CTreeViewNode walks its Nodes collection recursively to
' expand, propagate or search check marks, and walks up through Parent to clear them.
' CValSelection finds items by position, title or value using linear scans that return the first
' match.
Imports System.Windows.Forms

Public Class CTreeNode

    Private m_lstChildList As New CList
    ''' <summary>
    ''' Payload of this node; AddChild sets it on every child it creates.
    ''' </summary>
    Private m_oData As BaseInfo

    Public ReadOnly Property ChildCnt As Integer
        Get
            Return m_lstChildList.Count
        End Get
    End Property
    Public Property Data As BaseInfo
        Get
            Return m_oData
        End Get
        Set(ByVal value As BaseInfo)
            m_oData = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the given data in a new child appended after the existing children and returns that
    ''' child, so the caller can attach grandchildren to it; the BaseInfo is stored by reference, so
    ''' later edits to it show through Data.
    ''' </summary>
    Public Function AddChild(ByVal v_oData As BaseInfo) As CTreeNode
        Dim oNode As CTreeNode

        oNode = New CTreeNode
        oNode.Data = v_oData
        m_lstChildList.Add(oNode, Nothing)

        Return oNode
    End Function

    ''' <summary>
    ''' Builds a fresh BaseInfo from the title and value and delegates to the object overload, so
    ''' both overloads append children the same way.
    ''' </summary>
    Public Function AddChild(ByVal m_sTitle As String, ByVal m_sValue As String) As CTreeNode
        Dim oData As New BaseInfo

        oData.Title = m_sTitle
        oData.Value = m_sValue

        Return AddChild(oData)
    End Function

    ''' <summary>
    ''' Children are addressed by their position in the order they were added.
    ''' </summary>
    Public Function GetChild(ByVal v_iIdx As Integer) As CTreeNode
        Return m_lstChildList.Item(v_iIdx)
    End Function
    Public Function GetChildData(ByVal v_iIdx As Integer) As BaseInfo
        Return GetChild(v_iIdx).Data
    End Function

    ''' <summary>
    ''' Title/value pair held by each CTreeNode; both default to empty strings rather than Nothing.
    ''' </summary>
    Public Class BaseInfo
        Public Property Title As String = ""
        Public Property Value As String = ""
    End Class
End Class

Public Class CTreeViewNode
    Inherits TreeNode

    ''' <summary>
    ''' Parameter list owned by the node; it is created with the node and has no setter, so Params
    ''' is never Nothing.
    ''' </summary>
    Private m_lstParams As New CList
    Public ReadOnly Property Params As CList
        Get
            Return m_lstParams
        End Get
    End Property

    Private m_oLinkObj As Object = Nothing
    Public Property LinkObj As Object
        Get
            Return m_oLinkObj
        End Get
        Set(ByVal value As Object)
            m_oLinkObj = value
        End Set
    End Property

    Private m_bIsRoot As Boolean = False
    Public Property IsRoot As Boolean
        Get
            Return m_bIsRoot
        End Get
        Set(ByVal value As Boolean)
            m_bIsRoot = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up a direct child by its key (the TreeNode Name); deeper descendants are not searched,
    ''' and a missing key yields Nothing.
    ''' </summary>
    Public Function GetNode(ByVal v_sNm As String) As CTreeViewNode
        Return Me.Nodes(v_sNm)
    End Function

    ''' <summary>
    ''' Expands this node, then recurses with the level reduced by one per generation: level 0
    ''' expands only this node, level 1 also its children, and so on. Every child must be a
    ''' CTreeViewNode, or the For Each conversion throws.
    ''' </summary>
    Public Sub ExpandTo(ByVal v_iLevel As Integer)
        Me.Expand()
        If v_iLevel = 0 Then Return

        For Each oNode As CTreeViewNode In Me.Nodes
            oNode.ExpandTo(v_iLevel - 1)
        Next
    End Sub

    ''' <summary>
    ''' Copies this node's Checked value onto every descendant, depth first, so checking a parent
    ''' checks the whole subtree and unchecking clears it.
    ''' </summary>
    Public Sub ChkChildren()
        Dim oNode As CTreeViewNode

        With Me.Nodes
            For i As Integer = 0 To .Count - 1
                oNode = .Item(i)
                oNode.Checked = Me.Checked
                If oNode.Nodes.Count > 0 Then
                    oNode.ChkChildren()
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Unchecks this node and then each ancestor in turn up to the top node; every ancestor must be
    ''' a CTreeViewNode for the DirectCast to succeed.
    ''' </summary>
    Public Sub ChkOffToRoot()
        Me.Checked = False
        If IsNothing(Me.Parent) = False Then DirectCast(Me.Parent, CTreeViewNode).ChkOffToRoot()
    End Sub
    Public Function HasChkElm() As Boolean
        Return SearchChkElm(True)
    End Function
    Public Function HasUnchkElm() As Boolean
        Return SearchChkElm(False)
    End Function
    ''' <summary>
    ''' Depth-first search of this node and its subtree for any node whose Checked equals the
    ''' argument, stopping at the first hit. Because this node is tested first, HasChkElm on a
    ''' checked node returns True without visiting any children.
    ''' </summary>
    Public Function SearchChkElm(ByVal v_bChecked As Boolean) As Boolean
        If Me.Checked = v_bChecked Then Return True

        With Me.Nodes
            For i As Integer = 0 To .Count - 1
                If DirectCast(.Item(i), CTreeViewNode).SearchChkElm(v_bChecked) = True Then Return True
            Next
        End With
        Return False
    End Function

End Class

Public Class CValSelection

    Private m_oList As New CList

    Public ReadOnly Property Count As Integer
        Get
            Return m_oList.Count
        End Get
    End Property

    Public Sub AddItem(ByVal v_oVal As Object, ByVal v_sTitle As String)
        AddItem(New ValItem(v_oVal, v_sTitle))
    End Sub
    Public Sub AddItem(ByVal v_oValItem As ValItem)
        m_oList.Add(v_oValItem, Nothing)
    End Sub

    Public Function GetItem(ByVal v_iIdx As Integer) As ValItem
        Return DirectCast(m_oList.Item(v_iIdx), ValItem)
    End Function

    ''' <summary>
    ''' Linear scan for the first item whose title equals the argument exactly (ordinal,
    ''' case-sensitive String.Equals); returns Nothing when none match.
    ''' </summary>
    Public Function GetItem(ByVal v_sTitle As String) As ValItem
        Dim oItem As ValItem

        With m_oList
            For i As Integer = 0 To .Count - 1
                oItem = .Item(i)
                With oItem
                    If .Title.Equals(v_sTitle) = True Then Return oItem
                End With
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares with Object.Equals, so two Nothing values match, and boxed numbers match only when
    ''' both type and value agree, e.g. an Integer 1 does not match a Long 1.
    ''' </summary>
    Public Function GetItem(ByVal v_oVal As Object) As ValItem
        Dim oItem As ValItem

        With m_oList
            For i As Integer = 0 To .Count - 1
                oItem = .Item(i)
                With oItem
                    If Object.Equals(.Val, v_oVal) = True Then Return oItem
                End With
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when the title is absent and when the found item's value is itself
    ''' Nothing, so callers cannot tell these two cases apart.
    ''' </summary>
    Public Function GetVal(ByVal v_sTitle As String) As Object
        Dim oItem As ValItem = GetItem(v_sTitle)

        If IsNothing(oItem) Then Return Nothing
        Return oItem.Val
    End Function

    Public Class ValItem
        Public Property Title As String = ""
        Public Property Val As Object = Nothing

        Public Sub New(ByVal v_oVal As Object, ByVal v_sTitle As String)
            Val = v_oVal
            Title = v_sTitle
        End Sub
    End Class

End Class
