' Checkbox tree control that moves a code generation selection between a CPrjGenMdl and the
' checked state of tree nodes. SetTreeMdl must run first, because it stores the model controller
' and the root caption that later calls use. SetGenMdl pushes a selection into the tree,
' rebuilding the child nodes only when the selection kind changes or the root has no children.
' GetGenMdl reads checks back into a supplied model, taking elements from each checked node's
' LinkObj, while pSetChk reaches tree nodes through each model node's WorkRef. ChangeViewMode
' converts the current selection to another kind and then redisplays it.
Imports Util

Public Class TPrjCodeGenTree
	Inherits TComTreeView

	''' <summary>
	''' Set by SetTreeMdl and passed on to the tree builders and to ExchangeInfo, so SetTreeMdl has
	''' to run before SetGenMdl or ChangeViewMode.
	''' </summary>
	Private m_oMdlCtrl As Mdl.CCtlr
	''' <summary>
	''' Replaced on each SetGenMdl call; ChangeViewMode changes this same object, so the instance
	''' the caller passed in sees the converted selection.
	''' </summary>
	Private m_oCurGenInfo As CPrjGenMdl		'現在設定されている生成対象情報
	''' <summary>
	''' Root caption without any ID suffix; stays empty until SetTreeMdl sets it.
	''' </summary>
	Private m_sDefRootNm As String = ""             '生成モデルのデフォルト名
	''' <summary>
	''' Starts at MODEL, so the first SetGenMdl with a FEATURE selection always rebuilds; GetGenMdl
	''' writes this value into the model it fills.
	''' </summary>
	Private m_eCurViewMode As CPrjGenMdl.ESelectKind = CPrjGenMdl.ESelectKind.MODEL       '現在表示されている選択モード

	Public Property CurGenInfo() As CPrjGenMdl
		Get
			Return Me.m_oCurGenInfo
		End Get
        Set(ByVal value As CPrjGenMdl)
            Me.m_oCurGenInfo = value
        End Set
    End Property

	'***********************************************************
	'	名前	：SetTreeMdl
	'	機能	：ツリーにモデルを設定する
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Public Sub SetTreeMdl(ByVal v_oMdlCtrl As Mdl.CCtlr)
		Me.m_oMdlCtrl = v_oMdlCtrl
		Me.m_sDefRootNm = CMainWordRes.Inst.GEN_MODEL
		' Creates the root node keyed Root, under which every later lookup and rebuild works.
		Call pAddTreeNode(Me.trvTreeView.Nodes, "Root", Me.m_sDefRootNm)
	End Sub

	'***********************************************************
	'	名前	：GetGenMdl
	'	機能	：ツリーの選択状態をモデルに取得する
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Public Sub GetGenMdl(ByVal v_oGenMdl As CPrjGenMdl)
		' A Nothing model is ignored rather than filled.
		If IsNothing(v_oGenMdl) Then
			Exit Sub
		End If

		Dim ndRoot As CTreeViewNode = Me.RootNode
		With v_oGenMdl

			'選択情報クリア
			.SelectKind = Me.m_eCurViewMode
			.Clear()

			'全指定の確認
			If Me.HasUnchkElm() = False Then
				' With no unchecked node, IsFull alone stands for the selection, and the lists
				' stay as Clear left them.
				.IsFull = True
				Exit Sub
			End If

			.IsFull = False
            .Framework = ndRoot.GetNode("FW").Checked
            ' FW counts only by its own checkbox, whereas PF uses HasChkElm rather than its own
            ' Checked state.
            .GenPf = ndRoot.GetNode("PF").HasChkElm

            ' Only the lists of the displayed kind are filled; the other kind's lists stay empty.
            Select Case Me.m_eCurViewMode
            Case CPrjGenMdl.ESelectKind.MODEL
                Me.pGetChkElm(ndRoot.GetNode("Logic"), .LogicList)
                Me.pGetChkElm(ndRoot.GetNode("FeModule"), .FeModuleList)
                Me.pGetChkElm(ndRoot.GetNode("Task"), .TaskList)
                Dim ndPf As CTreeViewNode = ndRoot.GetNode("PF")
                ' Platform lists come from the children of the PF node, one level below the root.
                Me.pGetChkElm(ndPf.GetNode("Port"), .PfPortList)
                Me.pGetChkElm(ndPf.GetNode("Tmr"), .PfTmrList)
                Me.pGetChkElm(ndPf.GetNode("Int"), .PfIntList)
                Me.pGetChkElm(ndPf.GetNode("Module"), .PfModuleList)
                .DtAndVal = ndRoot.GetNode("DT").Checked
                .PfMain = ndPf.GetNode("Main").Checked

            Case CPrjGenMdl.ESelectKind.FEATURE
                Me.pGetChkElm(ndRoot.GetNode("Feature"), .FeatureList)
                ' In FEATURE mode the Task node is read as a single flag, whereas in MODEL mode
                ' its children fill TaskList.
                .GenTask = ndRoot.GetNode("Task").Checked
            End Select

        End With
	End Sub

	'***********************************************************
	'	名前	：SetGenMdl
	'	機能	：モデルの情報をツリーに設定する
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Public Sub SetGenMdl(ByVal v_oGenMdl As CPrjGenMdl)
		' Existing checks are dropped first, because the steps below only ever tick nodes and
		' would otherwise keep ticks from an earlier selection.
		Call Me.ClearChk()
		Me.m_oCurGenInfo = v_oGenMdl

		'ツリーの一部初期化
		If Me.m_eCurViewMode <> v_oGenMdl.SelectKind _
		Or Me.RootNode.Nodes.Count = 0 Then
			Me.RootNode.Nodes.Clear()

			Select Case v_oGenMdl.SelectKind
				Case CPrjGenMdl.ESelectKind.MODEL
					' モデルから生成
					Call Me.pSetTreeByModel(Me.m_oMdlCtrl, Me.RootNode)
				Case CPrjGenMdl.ESelectKind.FEATURE
					'開発完了資料から生成
					Call Me.pSetTreeByFeature(Me.m_oMdlCtrl, Me.RootNode)
			End Select
		End If

		' Stored after the rebuild test, since that test compares against the previous kind.
		Me.m_eCurViewMode = v_oGenMdl.SelectKind
		With v_oGenMdl
			' Example: with a default name of Gen and an Id of A1 the root reads Gen (A1); an
			' empty Id leaves just Gen.
			If .Id.Length > 0 Then
				Me.RootNode.Text = Me.m_sDefRootNm & " (" & .Id & ")"
			Else
				Me.RootNode.Text = Me.m_sDefRootNm
			End If
			' A full selection ticks the root and all its descendants, then returns before the
			' per-list steps below.
			If .IsFull Then
				Me.RootNode.Checked = True
				Me.RootNode.ChkChildren()
				Me.ExpandAll()
				Exit Sub
			End If

            ' Set before the mode split, so the FW flag applies to both kinds.
            Me.RootNode.GetNode("FW").Checked = .Framework

            Dim ndPf As CTreeViewNode = Me.RootNode.GetNode("PF")
            Select Case Me.m_eCurViewMode
            Case CPrjGenMdl.ESelectKind.MODEL
                Call Me.pSetChk(.LogicList)
                Call Me.pSetChk(.FeModuleList)
                Call Me.pSetChk(.TaskList)
                Call Me.pSetChk(.PfPortList)
                Call Me.pSetChk(.PfTmrList)
                Call Me.pSetChk(.PfIntList)
                Call Me.pSetChk(.PfModuleList)
                Me.RootNode.GetNode("DT").Checked = .DtAndVal
                ndPf.GetNode("Main").Checked = .PfMain

            Case CPrjGenMdl.ESelectKind.FEATURE
                Call Me.pSetChk(.FeatureList)
                Me.RootNode.GetNode("Task").Checked = .GenTask
                ' GenPf drives the PF node's own check only in FEATURE mode; in MODEL mode PF is
                ' shown through its child lists.
                ndPf.Checked = .GenPf
            End Select
        End With

		Call Me.ExpandAll()
	End Sub

	'***********************************************************
	'	名前	：ChangeViewMode
	'	機能	：選択モードを変更する
	'	戻り値	：なし
	'	備考	：変更前の情報を事前に変更後の情報に移送する
	'***********************************************************
	Public Sub ChangeViewMode(ByVal v_eMode As CPrjGenMdl.ESelectKind)
		' ExchangeInfo runs while SelectKind still holds the old kind; once the kind is switched,
		' SetGenMdl sees a different kind and rebuilds the tree. CurGenInfo must already be set.
		Me.CurGenInfo.ExchangeInfo(v_eMode, Me.m_oMdlCtrl)
		Me.CurGenInfo.SelectKind = v_eMode
		Me.SetGenMdl(Me.CurGenInfo)
	End Sub

	'***********************************************************
	'	名前	：pSetTreeByModel
	'	機能	：モデルからツリーへ設定する
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pSetTreeByModel(ByVal v_oMdlCtrl As Mdl.CCtlr, ByVal v_ndRoot As CTreeViewNode)
		Dim oMainRes As CMainWordRes = CMainWordRes.Inst
		Dim oMdlRes As Mdl.CWordRes = Mdl.CWordRes.Inst

		Throw New System.Exception("–¢‘Î‰ž")
	End Sub

	'***********************************************************
	'	名前	：pSetTreeByFeature
	'	機能	：機能からツリーへ設定する
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pSetTreeByFeature(ByVal v_oMdlCtrl As Mdl.CCtlr, ByVal v_ndRoot As CTreeViewNode)
		Dim oMainRes As CMainWordRes = CMainWordRes.Inst
		Dim oMdlRes As Mdl.CWordRes = Mdl.CWordRes.Inst

		Throw New System.Exception("–¢‘Î‰ž")
	End Sub

	'***********************************************************
	'	名前	：pGetChkElm
	'	機能	：チェック済みノードの取得
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pGetChkElm(ByVal v_ndParent As CTreeViewNode, ByVal v_acsRecList As Mdl.CNodeList)
		' Only direct children of the given node are examined, not deeper levels, and each checked
		' child's LinkObj is added to the list.
		With v_ndParent.Nodes
			Dim i As Integer
			For i = 0 To .Count - 1
				With DirectCast(.Item(i), CTreeViewNode)
                    If .Checked Then
                        ' DirectCast passes a Nothing LinkObj through, but an object of another
                        ' type raises InvalidCastException.
                        v_acsRecList.AddRec(DirectCast(.LinkObj, Mdl.CBaseElm))
                    End If
                End With
			Next
		End With
	End Sub

	'***********************************************************
	'	名前	：pSetChk
	'	機能	：ノードのチェック
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pSetChk(ByVal v_acsRecList As Mdl.CNodeList)
		With v_acsRecList
            Dim i As Integer
            For i = 0 To .Count - 1
                Dim ndChkNode As CTreeViewNode
                ' WorkRef is the tree node recorded for this model node; when it is Nothing the
                ' element is skipped.
                ndChkNode = DirectCast(DirectCast(.GetElm(i), Mdl.CNode).WorkRef, CTreeViewNode)
                If Not IsNothing(ndChkNode) Then
                    ndChkNode.Checked = True
                End If
            Next
		End With
	End Sub

	'***********************************************************
	'	名前	：pSetNode
	'	機能	：ノード登録
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pSetNode(ByVal v_colTreeNodes As TreeNodeCollection, ByVal v_acsDataList As Mdl.CNodeList, ByVal v_bValidOnly As Boolean)
		With v_acsDataList
			Dim i As Integer
            For i = 0 To .Count - 1
                Dim oData As Mdl.CNode
                oData = DirectCast(.GetElm(i), Mdl.CNode)

                Dim bAdd As Boolean = True
                If v_bValidOnly Then
                    If oData.IsInvalid Then
                        bAdd = False
                    End If
                End If

                If bAdd Then
                    oData.WorkRef = pAddTreeNode(v_colTreeNodes, oData, oData.Title, Nothing)
                End If
            Next
		End With
	End Sub

	'***********************************************************
	'	名前	：pSetNodeDfd
	'	機能	：ノード登録
	'	戻り値	：なし
	'	備考	：なし
	'***********************************************************
	Private Sub pSetNodeDfd(ByVal v_colTreeNodes As TreeNodeCollection, ByVal v_acsDataList As Mdl.CNodeList, ByVal v_bValidOnly As Boolean)
		With v_acsDataList
			Dim i As Integer
            For i = 0 To .Count - 1
                Dim oData As Mdl.Worker.CField
                oData = DirectCast(.GetElm(i), Mdl.Worker.CField)

                Dim bAdd As Boolean = True
                If v_bValidOnly Then
                    If oData.IsTopDfd = False Or oData.IsInvalid Then
                        bAdd = False
                    End If
                End If

                If bAdd Then
                    oData.WorkRef = pAddTreeNode(v_colTreeNodes, oData, oData.Title, Nothing)
                End If
            Next
		End With
	End Sub

	Public Sub New()
		' この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

		' InitializeComponent() 呼び出しの後で初期化を追加します。
		Me.trvTreeView.CheckBoxes = True
		Me.DoNestedChk = True
	End Sub
End Class
