' Wraps a WinForms TreeView named trvTreeView inside a control, filling it on resize, and turns
' its mouse, key, check and label-edit notifications into this class's own events, each passing
' the control and the affected CTreeViewNode. Label edits travel through a shared Canceled object:
' the event handler sets its flag, and the edit is then rejected on the inner tree. User check
' changes reach the overridable pAfterCheck hook and, when DoNestedChk is on, the node's own
' propagation routines. Derived classes build nodes through pAddTreeNode and pMakeTreeNode and
' locate them with pSearchNode, which matches on the object stored in LinkObj.
Option Explicit On

Imports System.Windows.Forms
Imports Util

''' <summary>
''' Subclasses use the protected add, make and search helpers, so they rely on every node in
''' trvTreeView being a CTreeViewNode.
''' </summary>
Public Class TComTreeView
    Inherits TComCtrlDef
    '-- キャンセル通知用クラス
    Public Class Canceled
        ''' <summary>
        ''' Passed by reference to the edit event handlers, so a handler that sets this to True
        ''' makes the raising method cancel the label edit.
        ''' </summary>
        Public Canceld As Boolean = False    'キャンセルされたかどうか
        ''' <summary>
        ''' Set before NodeEditAft is raised to the label the user typed, or to the node's current
        ''' text when the tree supplied no new label.
        ''' </summary>
        Public ModText As String = ""        '修正後テキスト
    End Class
#Region "イベント"
    '*********************
    '* ノードクリック時 *
    '*********************
    Public Event NodeClick( _
      ByVal v_trvTreeView As TComTreeView, _
      ByVal v_oNode As CTreeViewNode, _
      ByVal v_iX As Integer, _
      ByVal v_iY As Integer _
  )
    '************************
    '* ノードダブルクリック *
    '************************
    Public Event NodeDoubleClick( _
      ByVal v_trvTreeView As TComTreeView, _
      ByVal v_oNode As CTreeViewNode, _
      ByVal v_iX As Integer, _
      ByVal v_iY As Integer _
  )
    '********************
    '* 右クリックされた *
    '********************
    Public Event NodeRightClick( _
      ByVal v_trvTreeView As TComTreeView, _
      ByVal v_oNode As CTreeViewNode, _
      ByVal v_iX As Integer, _
      ByVal v_iY As Integer _
   )
    '***************************
    '* Enterキーが押されたとき *
    '***************************
    Public Event EnterClick(ByVal v_trvTreeView As TComTreeView, ByVal v_oNode As CTreeViewNode)

    '**********************
    '* クリップボードコピー *
    '**********************
    Public Event KeyCtrlC(ByVal v_trvTreeView As TComTreeView, ByVal v_oNode As CTreeViewNode)
    '**********************
    '* クリップボード貼付 *
    '**********************
    Public Event KeyCtrlV(ByVal v_trvTreeView As TComTreeView, ByVal v_oNode As CTreeViewNode)

    '**************************
    '* ノード編集時のイベント *
    '**************************
    '-- 編集ブレーク前
    Public Event NodeEditBef(ByVal v_trvTreeView As TComTreeView, ByVal v_oNode As CTreeViewNode, ByVal v_oCanceled As Canceled)
    '-- 編集ブレーク後
    Public Event NodeEditAft(ByVal v_trvTreeView As TComTreeView, ByVal v_oNode As CTreeViewNode, ByVal v_oCanceled As Canceled)

#End Region

    '-- 子要素をすべて展開
    Public Sub ExpandAll()
        trvTreeView.ExpandAll()
    End Sub
    '-- チェックマークをすべて外す
    Public Sub ClearChk()
        pClearChk(trvTreeView.Nodes)
    End Sub

    '-- チェックボックス有のノードを捜す
    Public Function HasChkElm() As Boolean
        Return pSearchChkElm(trvTreeView.Nodes, True)
    End Function

    '-- チェックボックス無のノードを捜す
    Public Function HasUnchkElm() As Boolean
        Return pSearchChkElm(trvTreeView.Nodes, False)
    End Function

#Region "アクセサ"
    Public ReadOnly Property Nodes() As TreeNodeCollection
        Get
            Return trvTreeView.Nodes
        End Get
    End Property

    ''' <summary>
    ''' Returns only the first top-level node, even if more exist, and Nothing for an empty tree.
    ''' </summary>
    Public ReadOnly Property RootNode() As CTreeViewNode
        Get
            Dim colNodes As TreeNodeCollection = trvTreeView.Nodes
            If colNodes.Count > 0 Then
                RootNode = colNodes(0)
            Else
                RootNode = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Off by default; while it is off, user check changes reach pAfterCheck only, with no
    ''' propagation to related nodes.
    ''' </summary>
    Dim m_bDoNestedChk As Boolean = False
    Public Property DoNestedChk() As Boolean
        Get
            Return m_bDoNestedChk
        End Get
        Set(ByVal value As Boolean)
            m_bDoNestedChk = value
        End Set
    End Property
#End Region

#Region "ノード追加処理系"
    '-- ノード追加
    Protected Function pAddTreeNode(ByVal v_oNodes As TreeNodeCollection, ByVal v_sName As String, ByVal v_sTitle As String) As CTreeViewNode
        ' The three-argument call fills the five-argument overload with no link object or tag, so
        ' v_sName becomes the node key.
        Return pAddTreeNode(v_oNodes, Nothing, v_sName, v_sTitle, Nothing)
    End Function
    '-- ノード追加
    Protected Function pAddTreeNode(ByVal v_oNodes As TreeNodeCollection, ByVal v_oNodeInfo As Object, ByVal v_sTitle As String, ByVal v_oTag As Object) As CTreeViewNode

        Dim oNewNode As CTreeViewNode

        ' This overload passes no name, so the node's Name keeps its default.
        oNewNode = pMakeTreeNode(v_oNodeInfo, Nothing, v_sTitle, v_oTag)
        v_oNodes.Add(oNewNode)

        Return oNewNode

    End Function


    '-- ノード追加
    Protected Function pAddTreeNode(ByVal v_oNodes As TreeNodeCollection, ByVal v_oNodeInfo As Object, ByVal v_sName As String, ByVal v_sTitle As String, ByVal v_oTag As Object) As CTreeViewNode

        Dim oNewNode As CTreeViewNode

        oNewNode = pMakeTreeNode(v_oNodeInfo, v_sName, v_sTitle, v_oTag)
        v_oNodes.Add(oNewNode)

        Return oNewNode

    End Function

    ''' <summary>
    ''' Empty hook for subclasses, called for user-made check changes before any nested propagation.
    ''' </summary>
    Protected Overridable Sub pAfterCheck(ByVal v_trNode As CTreeViewNode)
    End Sub

#End Region

    '-- ノードを作成する
    Protected Function pMakeTreeNode(ByVal v_oNodeInfo As Object, ByVal v_sName As String, ByVal v_sTitle As String, ByVal v_oTag As Object) As CTreeViewNode
        Dim oRetNode As CTreeViewNode = New CTreeViewNode
        With oRetNode
            .Text = v_sTitle
            .LinkObj = v_oNodeInfo
            .Tag = v_oTag
            ' A name of Nothing leaves Name untouched instead of overwriting it.
            If Not IsNothing(v_sName) Then
                .Name = v_sName
            End If

        End With
        Return oRetNode
    End Function

    Protected Function pSearchNode(ByVal v_oNodeInfo As Object) As CTreeViewNode
        Return pSearchNodeSub(v_oNodeInfo, trvTreeView.Nodes)
    End Function
    ''' <summary>
    ''' Depth-first, pre-order search: each node is tested before its children, and the first match
    ''' wins. For roots A, whose child is A1, and B, a search for B's object tests A, then A1, then
    ''' B. A search for Nothing returns the first node whose LinkObj is Nothing.
    ''' </summary>
    Private Function pSearchNodeSub(ByVal v_oNodeInfo As Object, ByVal v_colTreeNodes As TreeNodeCollection) As CTreeViewNode
        Dim i As Integer
        Dim trNode As CTreeViewNode
        Dim colNodes As TreeNodeCollection
        colNodes = v_colTreeNodes

        For i = 0 To colNodes.Count - 1
            trNode = colNodes(i)
            If IsNothing(v_oNodeInfo) Then
                If IsNothing(trNode.LinkObj) Then
                    Return trNode
                End If
            Else
                ' The match uses the search object's own Equals, so any override on that type
                ' decides what counts as the same node.
                If v_oNodeInfo.Equals(trNode.LinkObj) Then
                    Return trNode
                End If
            End If

            trNode = pSearchNodeSub(v_oNodeInfo, trNode.Nodes)  '入れ子
            If Not IsNothing(trNode) Then
                Return trNode
            End If
        Next

        colNodes = Nothing
        Return Nothing

    End Function

    ''' <summary>
    ''' Only walks the top-level nodes here and leaves any deeper search to each node's
    ''' SearchChkElm. It stops at the first True, and an empty tree gives False.
    ''' </summary>
    Private Function pSearchChkElm(ByVal v_colTreeNodes As TreeNodeCollection, ByVal v_bChecked As Boolean) As Boolean
        Dim i As Integer
        Dim trNode As CTreeViewNode
        Dim colNodes As TreeNodeCollection
        colNodes = v_colTreeNodes

        For i = 0 To colNodes.Count - 1
            trNode = colNodes(i)
            If (True = trNode.SearchChkElm(v_bChecked)) Then
                Return True
            End If

        Next

        colNodes = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Recurses through every level and clears each node. Because these changes come from code,
    ''' AfterCheck reports them with action Unknown and skips the hook.
    ''' </summary>
    Private Sub pClearChk(ByVal v_colTreeNodes As TreeNodeCollection)
        Dim i As Integer
        Dim trNode As CTreeViewNode
        Dim colNodes As TreeNodeCollection
        colNodes = v_colTreeNodes

        For i = 0 To colNodes.Count - 1
            trNode = colNodes(i)
            trNode.Checked = False
            If trNode.Nodes.Count > 0 Then
                pClearChk(trNode.Nodes)
            End If
        Next

        colNodes = Nothing

    End Sub

    Private Sub TComTreeView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the inner tree covering the whole control whenever it is resized.
        trvTreeView.Width = Me.Width
        trvTreeView.Height = Me.Height
    End Sub

    Private Sub trvTreeView_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTreeView.AfterCheck
        ' Check changes made in code report TreeViewAction.Unknown, so changes made by ClearChk or
        ' by the nested routines below do not trigger this handling again.
        If e.Action <> TreeViewAction.Unknown Then
            pAfterCheck(e.Node)
            If Me.m_bDoNestedChk Then
                Dim trNode As CTreeViewNode = e.Node
                trNode.ChkChildren()
                ' A checked node only updates its children, while an unchecked node also calls
                ' ChkOffToRoot.
                If trNode.Checked = False Then
                    trNode.ChkOffToRoot()
                End If
            End If
        End If
    End Sub

    '-- ラベルを編集後
    Private Sub trvTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles trvTreeView.AfterLabelEdit

        Dim oCanceled As New Canceled

        ' The tree gives a Label of Nothing when the user cancels the edit or leaves the text
        ' unchanged, so the existing text is used instead.
        If Not e.Label Is Nothing Then
            oCanceled.ModText = e.Label
        Else
            oCanceled.ModText = e.Node.Text
        End If
        RaiseEvent NodeEditAft(Me, e.Node, oCanceled)
        ' Only the cancel flag is acted on here, and setting CancelEdit keeps the node's previous
        ' text.
        If (oCanceled.Canceld = True) Then
            e.CancelEdit = True
        End If
    End Sub

    '-- ラベルを編集する前にブレークしたい
    Private Sub trvTreeView_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles trvTreeView.BeforeLabelEdit

        Dim oCanceled As New Canceled
        RaiseEvent NodeEditBef(Me, e.Node, oCanceled)
        If (oCanceled.Canceld = True) Then
            e.CancelEdit = True
        End If
    End Sub

    '-- キーダウン
    Private Sub trvTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvTreeView.KeyDown

        ' Keys are ignored unless a node is selected, so every key event carries a node.
        Dim oNode As CTreeViewNode = trvTreeView.SelectedNode

        If Not IsNothing(oNode) Then
            Select Case e.KeyCode
                Case Keys.Enter
                    RaiseEvent EnterClick(Me, oNode)
                Case Keys.C
                    ' Plain C or V without Ctrl raises nothing.
                    If e.Control = True Then
                        RaiseEvent KeyCtrlC(Me, oNode)
                    End If
                Case Keys.V
                    If e.Control = True Then
                        RaiseEvent KeyCtrlV(Me, oNode)
                    End If
                Case Else
            End Select
        End If

    End Sub

    '以下、スルー設定
    Public Sub SetNodeSelected(ByVal v_oNode As CTreeViewNode)
        trvTreeView.SelectedNode = v_oNode
    End Sub

    Private Sub trvTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvTreeView.NodeMouseClick
        If (e.Button <> MouseButtons.Right) Then
            RaiseEvent NodeClick(Me, e.Node, e.X, e.Y)
        Else
            ' WinForms does not move the selection on a right-click, so selecting first lets
            ' NodeRightClick handlers read SelectedNode as the clicked node.
            e.Node.TreeView.SelectedNode = e.Node   '右クリ時にノードを選択する必要がある
            RaiseEvent NodeRightClick(Me, e.Node, e.X, e.Y)
        End If
    End Sub

    Private Sub trvTreeView_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvTreeView.NodeMouseDoubleClick

        RaiseEvent NodeDoubleClick(Me, e.Node, e.X, e.Y)

    End Sub


    Sub New()
        MyBase.New()

        ' この呼び出しは「Windows フォーム デザイナ」で必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        trvTreeView.HideSelection = False

    End Sub

End Class
