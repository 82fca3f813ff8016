''' <summary>
''' Builds an expression tree from nodes added one at a time and ranked by Priority, then evaluates
''' it bottom-up. AddNode hands each new node to the root, whose AddIfHighPriority walks down the
''' right edge until it meets a node of equal or higher priority, which becomes the newcomer's left
''' child. Oprt evaluates left, then right, then the node itself. SetInfo mirrors the same shape
''' into tree-view nodes.
''' </summary>
Public Class CBinTree

#Region "ノードクラス"
    Public MustInherit Class Node
        Private m_oNodeL As Node = Nothing
        Private m_oNodeR As Node = Nothing

        Private m_iPriority As Integer = -1

        Private m_sText As String

        Public MustOverride Function Oprt(ByVal v_oLeftRes, ByVal v_oRightRes)

        Protected Sub New()
        End Sub

        Public Property NodeL() As Node
            Get
                Return m_oNodeL
            End Get
            Set(value As Node)
                m_oNodeL = value
            End Set
        End Property

        Public Property NodeR() As Node
            Get
                Return m_oNodeR
            End Get
            Set(value As Node)
                m_oNodeR = value
            End Set
        End Property

        Public Property Priority() As Integer
            Get
                Return m_iPriority
            End Get
            Set(value As Integer)
                m_iPriority = value
            End Set
        End Property

        Public Overridable Property Text() As String
            Get
                Return m_sText
            End Get
            Set(value As String)
                m_sText = value
            End Set
        End Property

        ''' <summary>
        ''' False tells the caller to put the new node in this one's place, since this node is
        ''' already its left child. For a + b * c with operands at 9, + at 1 and * at 2, * displaces
        ''' b and becomes the right child of +, with b on its left. Equal priorities also return
        ''' False, so a - b - c groups as (a - b) - c.
        ''' </summary>
        Public Function AddIfHighPriority(v_oNode As Node) As Boolean
            If m_iPriority >= v_oNode.m_iPriority Then
                v_oNode.m_oNodeL = Me
                Return False
            Else
                If IsNothing(m_oNodeR) Then
                    m_oNodeR = v_oNode
                Else
                    If Not m_oNodeR.AddIfHighPriority(v_oNode) Then
                        v_oNode.m_oNodeL = m_oNodeR
                        m_oNodeR = v_oNode
                    End If
                End If
                Return True
            End If
        End Function

        '-------------------------------------------
        ' 演算処理
        '-------------------------------------------
        Public Function Oprt()
            Dim l_oLeftRes = Nothing
            If Not IsNothing(m_oNodeL) Then
                l_oLeftRes = m_oNodeL.Oprt()
            End If
            Dim l_oRightRes = Nothing
            If Not IsNothing(m_oNodeR) Then
                l_oRightRes = m_oNodeR.Oprt()
            End If

            ' Overload resolution by argument count selects the subclass's two-argument Oprt,
            ' which receives Nothing for any absent child.
            Oprt = Oprt(l_oLeftRes, l_oRightRes)

        End Function

        Public Sub SetInfo(v_ndRoot As CTreeViewNode)

            Dim l_oNode As New CTreeViewNode
            l_oNode.Text = Me.Text
            v_ndRoot.Nodes.Add(l_oNode)

            If Not IsNothing(Me.NodeL) Then
                Me.NodeL.SetInfo(l_oNode)
            End If
            If Not IsNothing(Me.NodeR) Then
                Me.NodeR.SetInfo(l_oNode)
            End If
        End Sub

    End Class

#End Region

#Region "変数"
    Private m_oRootNode As Node
#End Region

#Region "プロパティ"
    Public ReadOnly Property RootNode() As Node
        Get
            Return m_oRootNode
        End Get
    End Property
#End Region

#Region "メソッド"
    Public Sub AddNode(v_oNode As Node)
        If IsNothing(m_oRootNode) Then
            m_oRootNode = v_oNode
        Else
            ' False means the new node now holds the old root as its left child, so it becomes the
            ' root.
            If Not m_oRootNode.AddIfHighPriority(v_oNode) Then
                m_oRootNode = v_oNode
            End If
        End If
    End Sub

    Public Function Oprt()
        ' Needs at least one AddNode call first, since it goes through the root.
        Oprt = m_oRootNode.Oprt()
    End Function

#End Region

End Class
