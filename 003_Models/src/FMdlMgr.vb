'-----------------------------------------------------------------------
' システム   : Bond System
' サブシステム: Model
' プロセス名 : フォーム
' クラス名   : FMdlMgr
' 機能       : モデル管理画面 (ビヘイビアツリー)
'-----------------------------------------------------------------------
''' <summary>
''' Model manager: the MDI child that shows the behavior tree of a project's model controller.
''' Its data is the CPrjInfo (CMainCtrl.ViewForm(New FMdlMgr, CMainCtrl.CurPrj)); the tree's root
''' is the project, under it the folders, components and behaviors of BehaviorRoot.
''' </summary>
Public Class FMdlMgr
    Inherits FBase

#Region "定数定義"
    ''' <summary> Image key of the project root in CCtlr.MdlImageList </summary>
    Private Const IMG_KEY_PRJ As String = "project"

    ''' <summary>
    ''' Keys of the menu entries added in pLoadRes; m_mnuTree_AddedMenuClick and pShowMenu refer to
    ''' the entries by these strings, so each key must differ from the others.
    ''' </summary>
    Private Const MNU_ADD_FOLDER As String = "AddFolder"
    Private Const MNU_ADD_COMPONENT As String = "AddComponent"
    Private Const MNU_ADD_BEHAVIOR As String = "AddBehavior"
    Private Const MNU_OPTION As String = "Option"
#End Region

#Region "メンバ変数"
    ''' <summary> 表示対象のモデル制御 (閉じる時に Nothing にしてイベントを外す) </summary>
    Private WithEvents m_oMdlCtrl As Mdl.CCtlr

    ''' <summary> ツリーのコンテキストメニュー </summary>
    Private WithEvents m_mnuTree As New CComMnu

    ''' <summary> DtUpdate を監視している要素 </summary>
    Private m_lstWatchElm As New List(Of Mdl.CNode)
#End Region

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()

        'この呼び出しが、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
#End Region

#Region "プロパティー"
    ''' <summary>
    ''' Valid only after pSetDataInfoToForm has received a CPrjInfo; before that the cast has no
    ''' project to return.
    ''' </summary>
    Private ReadOnly Property pPrjInfo() As CPrjInfo
        Get
            Return CType(DataInfo, CPrjInfo)
        End Get
    End Property
#End Region

#Region "オーバーライド関数"
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        ' The menu is built once when resources load, and pShowMenu only changes which entries are
        ' shown or enabled. The three Add entries reuse one ADD_SOME message with the kind word
        ' filled in.
        With CComWordRes.Inst
            m_mnuTree.AddMenu(CMsgMgr.MakeMsg(.ADD_SOME(), .FOLDER(), "", ""), MNU_ADD_FOLDER)
            m_mnuTree.AddMenu(CMsgMgr.MakeMsg(.ADD_SOME(), .COMPONENT(), "", ""), MNU_ADD_COMPONENT)
            m_mnuTree.AddMenu(CMsgMgr.MakeMsg(.ADD_SOME(), .BEHAVIOR(), "", ""), MNU_ADD_BEHAVIOR)
            m_mnuTree.HasCopyPaste = True
            m_mnuTree.AddMenu(.OPTION_INFO(), MNU_OPTION)
        End With
    End Sub

    ''' <summary>
    ''' The base call stores DataInfo first, which pPrjInfo (used by the title and by pMakeTree)
    ''' relies on.
    ''' </summary>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        MyBase.pSetDataInfoToForm(v_oData)

        ' The controller is assigned before the tree is built: WithEvents hooks MdlUpdated, and
        ' the image list must be set so the nodes' ImageKey values resolve.
        m_oMdlCtrl = CType(v_oData, CPrjInfo).MdlCtrl()
        Icon = My.Resources.ResMdlIcon.project
        trvMdl.ImageList = m_oMdlCtrl.MdlImageList

        pUpdateFormTitle()
        pMakeTree()
    End Sub

    ''' <summary>
    ''' Every DtUpdate handler is detached and the WithEvents field cleared, so no model element or
    ''' controller keeps calling into a closed form.
    ''' </summary>
    Protected Overrides Sub pCloseForm()
        pRemoveWatch()
        m_oMdlCtrl = Nothing
        MyBase.pCloseForm()
    End Sub

    Protected Overrides Sub pUpdateFormTitle()
        pSetFormTitle(pPrjInfo.PrjNm)
    End Sub

    ''' <summary> 表示切替(名称/説明)に合わせてノードの表示を更新する </summary>
    Protected Overrides Sub pUpdateDscnTitle()
        ' Before any data is shown the tree is empty, so there is no root to retitle.
        If trvMdl.Nodes.Count = 0 Then
            Return
        End If
        ' The root shows the project name, not a node Title, so it is set apart and only its
        ' children are retitled from their Tags.
        trvMdl.Nodes(0).Text = pPrjInfo.PrjNm
        pUpdateNodeTitle(trvMdl.Nodes(0).Nodes)
    End Sub
#End Region

#Region "ツリー作成"
    ''' <summary>
    ''' Rebuilds the tree from BehaviorRoot, keeping the expanded nodes and the selection.
    ''' </summary>
    Private Sub pMakeTree()
        ' Expanded nodes and the selection are remembered by their Tag elements, because the
        ' TreeNode objects are discarded by Nodes.Clear below.
        Dim lstExpanded As New List(Of Object)
        Dim oSelElm As Object = Nothing

        pGetExpandedElm(trvMdl.Nodes, lstExpanded)
        If Not IsNothing(trvMdl.SelectedNode) Then
            oSelElm = trvMdl.SelectedNode.Tag
        End If

        ' Handlers added by the previous build are detached first. Otherwise each rebuild would
        ' add another DtUpdate handler to every element, and one update would rebuild the tree
        ' once per handler.
        pRemoveWatch()

        trvMdl.BeginUpdate()
        trvMdl.Nodes.Clear()

        Dim ndRoot As New TreeNode(pPrjInfo.PrjNm)
        With ndRoot
            .Tag = m_oMdlCtrl.BehaviorRoot
            .ImageKey = IMG_KEY_PRJ
            .SelectedImageKey = IMG_KEY_PRJ
        End With
        trvMdl.Nodes.Add(ndRoot)

        ' The root is always expanded, whatever its state was; only descendants are checked
        ' against lstExpanded.
        pAddChildNodes(ndRoot, m_oMdlCtrl.BehaviorRoot, lstExpanded)
        ndRoot.Expand()

        trvMdl.EndUpdate()

        ' After a rebuild triggered by a delete, the old selection is no longer in the tree and
        ' nothing gets selected.
        pSelectElm(oSelElm)
    End Sub

    ''' <summary>
    ''' The build is depth-first. Every descendant of BehaviorRoot, but not BehaviorRoot itself,
    ''' gets a DtUpdate handler and is listed in m_lstWatchElm so pRemoveWatch can detach it.
    ''' </summary>
    Private Sub pAddChildNodes(ByVal v_ndParent As TreeNode, ByVal v_elmParent As Mdl.CNode, ByVal v_lstExpanded As List(Of Object))
        For Each elm As Mdl.CNode In v_elmParent.ChildNodes
            Dim nd As New TreeNode(elm.Title)
            With nd
                .Tag = elm
                .ImageKey = elm.IconImageKey
                .SelectedImageKey = elm.IconImageKey
            End With
            v_ndParent.Nodes.Add(nd)

            '-- DtUpdate監視 (編集画面での更新を表示に反映する)
            AddHandler elm.DtUpdate, AddressOf pElmDtUpdate
            m_lstWatchElm.Add(elm)

            pAddChildNodes(nd, elm, v_lstExpanded)
            ' Expand is called after the children are added. A node with no children stays
            ' collapsed even if it was remembered as expanded.
            If v_lstExpanded.Contains(elm) Then
                nd.Expand()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The walk also descends into collapsed nodes, so an expanded folder inside a collapsed one is
    ''' remembered and reopened when its parent is.
    ''' </summary>
    Private Sub pGetExpandedElm(ByVal v_colNodes As TreeNodeCollection, ByVal v_lstExpanded As List(Of Object))
        For Each nd As TreeNode In v_colNodes
            If nd.IsExpanded Then
                v_lstExpanded.Add(nd.Tag)
            End If
            pGetExpandedElm(nd.Nodes, v_lstExpanded)
        Next
    End Sub

    ''' <summary>
    ''' Every node passed here must carry a Mdl.CNode Tag; the root is kept out by pUpdateDscnTitle.
    ''' </summary>
    Private Sub pUpdateNodeTitle(ByVal v_colNodes As TreeNodeCollection)
        For Each nd As TreeNode In v_colNodes
            nd.Text = CType(nd.Tag, Mdl.CNode).Title
            pUpdateNodeTitle(nd.Nodes)
        Next
    End Sub

    Private Sub pRemoveWatch()
        For Each elm As Mdl.CNode In m_lstWatchElm
            ' RemoveHandler with the same AddressOf matches the delegate added in pAddChildNodes
            ' for that element.
            RemoveHandler elm.DtUpdate, AddressOf pElmDtUpdate
        Next
        m_lstWatchElm.Clear()
    End Sub

    ''' <summary> 指定要素のノードを選択する (見つからなければ何もしない) </summary>
    Private Sub pSelectElm(ByVal v_oElm As Object)
        If IsNothing(v_oElm) Then
            Return
        End If
        Dim nd As TreeNode = pSearchNode(trvMdl.Nodes, v_oElm)
        If Not IsNothing(nd) Then
            trvMdl.SelectedNode = nd
            nd.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' The search is depth-first and compares Tags by reference. For root P with children A (child
    ''' A1) and B, searching for B visits P, A and A1 before B.
    ''' </summary>
    Private Function pSearchNode(ByVal v_colNodes As TreeNodeCollection, ByVal v_oElm As Object) As TreeNode
        For Each nd As TreeNode In v_colNodes
            If nd.Tag Is v_oElm Then
                Return nd
            End If
            Dim ndFound As TreeNode = pSearchNode(nd.Nodes, v_oElm)
            If Not IsNothing(ndFound) Then
                Return ndFound
            End If
        Next
        Return Nothing
    End Function

    Private Function pGetSelectedElm() As Mdl.CNode
        If IsNothing(trvMdl.SelectedNode) Then
            Return Nothing
        End If
        Return CType(trvMdl.SelectedNode.Tag, Mdl.CNode)
    End Function

    ''' <summary>
    ''' The root is recognised by reference to the controller's BehaviorRoot, the same object stored
    ''' in the root node's Tag.
    ''' </summary>
    Private Function pIsRoot(ByVal v_elm As Mdl.CNode) As Boolean
        Return v_elm Is m_oMdlCtrl.BehaviorRoot
    End Function
#End Region

#Region "モデル操作"
    Private Sub pAddFolder(ByVal v_elmTarget As Mdl.CNode)
        Dim elmNew As Mdl.CNode = CType(Mdl.CNode.GetNewRec(), Mdl.CNode)
        elmNew.IsFolderNode = True
        pAddNewElm(v_elmTarget, elmNew, "Node")
    End Sub

    Private Sub pAddComponent(ByVal v_elmTarget As Mdl.CNode)
        pAddNewElm(v_elmTarget, v_elmTarget.CreateElm("class"), "Component")
    End Sub

    Private Sub pAddBehavior(ByVal v_elmTarget As Mdl.CNode)
        pAddNewElm(v_elmTarget, v_elmTarget.CreateElm("behavior"), "Behavior")
    End Sub

    ''' <summary>
    ''' Named and initialised before it is added, as AddChildNode and AddBehaviorNode do. A name a
    ''' sibling has becomes "Nm_1", "Nm_2"... as a pasted one's does (SetCopyNm), since a
    ''' component's file, a folder's directory and a behavior's function are made from it.
    ''' </summary>
    Private Sub pAddNewElm(ByVal v_elmTarget As Mdl.CNode, ByVal v_elmNew As Mdl.CNode, ByVal v_sNm As String)
        v_elmNew.Nm = v_sNm
        v_elmNew.InitOprt()
        ' SetCopyNm receives the sibling list before AddChild, so the new element is not yet among
        ' the names it is compared with.
        v_elmTarget.ChildNodes.SetCopyNm(v_elmNew)
        v_elmTarget.AddChild(v_elmNew)
        pAddedOprt(v_elmNew)
    End Sub

    ''' <summary>
    ''' A new folder or component gets its path as a pasted one does (MakeCopyDataAndAddTo); a
    ''' behavior is kept in its component's file. The controller is told of the change.
    ''' </summary>
    Private Sub pAddedOprt(ByVal v_elmNew As Mdl.CNode)
        With v_elmNew
            ' A folder or component needs a path of its own; only a folder also needs its
            ' directory on disk.
            If Not .IsElementConts Then
                .ResetContsPath()
                If .IsFolderNode Then
                    .MakeDir()
                End If
            End If
        End With
        m_oMdlCtrl.ElmUpdated(v_elmNew)
        ' The node is searched only after ElmUpdated; if it is not in the tree by then, the
        ' selection stays as it is.
        pSelectElm(v_elmNew)
    End Sub

    Private Sub pDelElm(ByVal v_elmTarget As Mdl.CNode)
        ' The parent is read before deletion, since it is the element reported to the controller
        ' afterwards.
        Dim elmParent As Mdl.CNode = v_elmTarget.ParentNode
        ' When the user declines or the check fails, nothing is removed from disk either.
        If Not v_elmTarget.ChkAndDelWithMsg() Then
            Return
        End If

        ' The model store writes only the nodes still in the tree, so the folder or the file of a
        ' removed folder or component goes here. A behavior lives in its component's file.
        With CFileIo.Inst
            If v_elmTarget.IsFolderNode Then
                ' A folder whose directory was never made is skipped rather than deleted.
                If .DirExists(v_elmTarget.ContsPath) Then
                    .DelDir(v_elmTarget.ContsPath)
                End If
            ElseIf v_elmTarget.IsComponent Then
                .DelFileWithChk(v_elmTarget.ContsPath)
            End If
        End With

        m_oMdlCtrl.ElmUpdated(elmParent)
    End Sub

    Private Sub pCopyElm(ByVal v_elmTarget As Mdl.CNode)
        ' The element's parent must exist. pShowMenu hides Copy for the root, so the menu never
        ' brings BehaviorRoot here.
        Dim eParentKind As CComElmCopy.EParentKind = CComElmCopy.EParentKind.NODE
        If v_elmTarget.ParentNode.IsComponent Then
            eParentKind = CComElmCopy.EParentKind.COMPONENT
        End If

        With CMainCtrl.MdlCopyInfo
            .SetElmKind(pGetElmKind(v_elmTarget))
            ' IsCut is always False here, so a paste copies the element and leaves the source in
            ' place.
            .IsCut = False
            .SetElm(v_elmTarget, v_elmTarget.ParentNode, eParentKind)
        End With
    End Sub

    Private Sub pPasteElm(ByVal v_elmTarget As Mdl.CNode)
        If Not pCanPaste(v_elmTarget) Then
            Return
        End If

        ' pCanPaste has already checked that the stored kind fits the target.
        Dim elmCopy As Mdl.CNode = CType(CMainCtrl.MdlCopyInfo.GetElm(), Mdl.CNode)
        Dim elmNew As Mdl.CNode = elmCopy.MakeCopyDataAndAddTo(v_elmTarget)

        m_oMdlCtrl.ElmUpdated(elmNew)
        pSelectElm(elmNew)
    End Sub

    ''' <summary>
    ''' Folders and components go under a folder (or the project), behaviors under a component.
    ''' </summary>
    Private Function pCanPaste(ByVal v_elmTarget As Mdl.CNode) As Boolean
        With CMainCtrl.MdlCopyInfo
            ' For example, a copied behavior can go under a component but not under a folder, and
            ' nothing can be pasted under a behavior, so both checks fail and the result is False.
            If v_elmTarget.IsFolderNode Then
                Return .HasCopyInfo(CComElmCopy.EElmKind.NODE) OrElse
                       .HasCopyInfo(CComElmCopy.EElmKind.COMPONENT)
            ElseIf v_elmTarget.IsComponent Then
                Return .HasCopyInfo(CComElmCopy.EElmKind.BEHAVIOR)
            End If
        End With
        Return False
    End Function

    Private Function pGetElmKind(ByVal v_elm As Mdl.CNode) As CComElmCopy.EElmKind
        If v_elm.IsFolderNode Then
            Return CComElmCopy.EElmKind.NODE
        ElseIf v_elm.IsComponent Then
            Return CComElmCopy.EElmKind.COMPONENT
        End If
        ' Any element that is neither a folder nor a component counts as a behavior.
        Return CComElmCopy.EElmKind.BEHAVIOR
    End Function

    ''' <summary> 要素の編集画面 (フォルダには編集画面が無い) </summary>
    Private Sub pViewEditForm(ByVal v_elmTarget As Mdl.CNode)
        ' This also covers double-clicking the root, whose Tag is BehaviorRoot, when that root is
        ' a folder node.
        If v_elmTarget.IsFolderNode Then
            Return
        End If
        v_elmTarget.ViewEditForm()
    End Sub

    Private Sub pShowMenu(ByVal v_elmTarget As Mdl.CNode, ByVal v_iX As Integer, ByVal v_iY As Integer)
        ' The shared menu is reconfigured on every right-click. For a component, Add Behavior,
        ' Edit, Delete, Copy and Option are shown, and Paste is enabled only while a copied
        ' behavior is held. For the root, Delete, Copy and Option are hidden.
        Dim bIsRoot As Boolean = pIsRoot(v_elmTarget)

        With m_mnuTree
            .MenuVisible(MNU_ADD_FOLDER) = v_elmTarget.IsFolderNode
            .MenuVisible(MNU_ADD_COMPONENT) = v_elmTarget.IsFolderNode
            .MenuVisible(MNU_ADD_BEHAVIOR) = v_elmTarget.IsComponent
            .MenuVisible(CComMnu.EMenu.EDIT) = Not v_elmTarget.IsFolderNode
            .MenuVisible(CComMnu.EMenu.DELETE) = Not bIsRoot
            .MenuVisible(CComMnu.EMenu.COPY) = Not bIsRoot
            .MenuVisible(CComMnu.EMenu.PASTE) = Not v_elmTarget.IsElementConts
            .MenuEnable(CComMnu.EMenu.PASTE) = pCanPaste(v_elmTarget)
            .MenuVisible(MNU_OPTION) = Not bIsRoot
            .ShowMenu(trvMdl, v_iX, v_iY)
        End With
    End Sub
#End Region

#Region "イベント"
    ''' <summary> モデル更新通知 </summary>
    Private Sub m_oMdlCtrl_MdlUpdated(ByVal v_oMdlCtrl As Mdl.CCtlr) Handles m_oMdlCtrl.MdlUpdated
        ' Any model change rebuilds the whole tree; pMakeTree keeps what was expanded and
        ' selected.
        pMakeTree()
    End Sub

    ''' <summary> 要素の更新通知 (編集画面の OK など) </summary>
    Private Sub pElmDtUpdate(ByVal v_recInf As Mdl.CNode)
        ' The element passed in is not used; any watched element's update rebuilds the whole tree.
        pMakeTree()
    End Sub

    Private Sub trvMdl_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles trvMdl.NodeMouseClick
        ' Left clicks are left to the TreeView's own selection handling.
        If e.Button <> MouseButtons.Right Then
            Return
        End If
        ' A right-click does not move the selection by itself.
        trvMdl.SelectedNode = e.Node
        ' e.X and e.Y are in the TreeView's coordinates, which is why trvMdl is passed to ShowMenu
        ' as the owner.
        pShowMenu(CType(e.Node.Tag, Mdl.CNode), e.X, e.Y)
    End Sub

    Private Sub trvMdl_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles trvMdl.NodeMouseDoubleClick
        pViewEditForm(CType(e.Node.Tag, Mdl.CNode))
    End Sub

    Private Sub m_mnuTree_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuTree.MenuClick
        ' The menu acts on the selected node, which the right-click set before the menu opened.
        Dim elm As Mdl.CNode = pGetSelectedElm()
        If IsNothing(elm) Then
            Return
        End If

        Select Case v_eMenuKey
            Case CComMnu.EMenu.EDIT
                pViewEditForm(elm)
            Case CComMnu.EMenu.DELETE
                pDelElm(elm)
            Case CComMnu.EMenu.COPY
                pCopyElm(elm)
            Case CComMnu.EMenu.PASTE
                pPasteElm(elm)
        End Select
    End Sub

    Private Sub m_mnuTree_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuTree.AddedMenuClick
        Dim elm As Mdl.CNode = pGetSelectedElm()
        If IsNothing(elm) Then
            Return
        End If

        Select Case v_sMenuKey
            Case MNU_ADD_FOLDER
                pAddFolder(elm)
            Case MNU_ADD_COMPONENT
                pAddComponent(elm)
            Case MNU_ADD_BEHAVIOR
                pAddBehavior(elm)
            ' Option is hidden for the root, so it opens the effector only of an element below it.
            Case MNU_OPTION
                '-- ノードの処理オプション
                elm.Effector.ViewEditForm()
        End Select
    End Sub
#End Region

End Class
