' Debug window that shows a tree of nodes. The caller fills nodes under RootNode() and then calls
' View, which expands the whole tree and shows the form. The root node, labelled ROOT, is created
' and attached in the constructor, and the tree view is kept 10 px smaller than the client area.
Imports Util

Partial Public Class FComDbgTree
    Inherits System.Windows.Forms.Form

    Private m_tndTreeRoot As New CTreeViewNode

    Public Sub View()
        trvTreeView.ExpandAll()
        Show()
    End Sub

    Public Function RootNode() As CTreeViewNode
        Return m_tndTreeRoot
    End Function

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_tndTreeRoot.Text = "ROOT"
        ' Nodes the caller adds to RootNode() appear in the tree because the root is attached
        ' here.
        trvTreeView.Nodes.Add(m_tndTreeRoot)
    End Sub

    '***********************************************************************
    ' PROCEDURE:
    '     FComDbgTree_Resize
    ' PURPOSE:
    '     リサイズ
    ' NOTES:
    '***********************************************************************
    Private Sub FComDbgTree_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        With trvTreeView
            .Width = Me.ClientSize.Width - 10
            .Height = Me.ClientSize.Height - 10
        End With
    End Sub
End Class
