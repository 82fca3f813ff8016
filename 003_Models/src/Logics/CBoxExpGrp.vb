' Holds a group box of the function map: a box that owns a list of placed child boxes and a list
' of connecting lines. It renders, saves, compares, copies and deletes those lists together with
' its own base data. Each child box is wrapped in a CBoxPosInf record that pairs a rectangle with
' the CBoxExp it shows. A nested group is itself a CBoxExpGrp, so these operations recurse through
' the tree. New records come from the lists' pGetNewRec overrides, so each record gets its list
' and owning group as parents. GetInfoByNode restores only list contents; SetMdlLink restores
' parent links and ties the box list to the line list.
Imports BoxView
Imports Models.Mdl

Namespace Logics
    ''' <summary> 機能マップ 機能接続リスト </summary>
    Public Class CBoxExpGrp
        Inherits CBoxExp



#Region "プロパティ"
        ''' <summary>
        ''' True marks this class as a container; CBoxPosInf saves it as IS_GRP, uses it to pick the
        ''' class to recreate on load, and uses it to decide whether to build nested view items.
        ''' </summary>
        Public Overrides ReadOnly Property IsGrp As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Created on the first read of ItemCreator and then shared by every CBoxExpGrp instance,
        ''' because the field is Shared.
        ''' </summary>
        Private Shared ms_ItemViewMgr As CBoxItemCreator
        ''' <summary>
        ''' Overridable so a subclass can supply another item factory; the default creator makes the
        ''' CItemBox items that CBoxPosInf.ReflectToDispObj casts its display item to.
        ''' </summary>
        Public Overridable ReadOnly Property ItemCreator As CComBoxviewMakeItem
            Get
                If IsNothing(ms_ItemViewMgr) = True Then
                    ms_ItemViewMgr = New CBoxItemCreator
                End If
                Return ms_ItemViewMgr
            End Get
        End Property

        ''' <summary> 機能リスト </summary>
        Protected m_acsBoxPosList As New CBoxPosAcs
        ''' <summary> 機能リスト </summary>
        Public ReadOnly Property BoxPosList As CBoxPosAcs
            Get
                Return m_acsBoxPosList
            End Get
        End Property
        ''' <summary> 機能つながりリスト </summary>
        Protected m_acsLinePosList As New Models.Mdl.Pos.CLineList

        ''' <summary> 機能つながりリスト </summary>
        Public ReadOnly Property LinePosList As Models.Mdl.Pos.CLineList
            Get
                Return m_acsLinePosList
            End Get
        End Property
#End Region

#Region "機能アイテムリスト"

#Region "アイテム生成"
        ''' <summary>
        ''' Builds a fresh item manager for this group; the inherited MakeViewItem fills it before
        ''' pAddChildItem runs, so every item already exists when the children are registered.
        ''' </summary>
        Public Function MakeItem() As BoxView.CElmMgr
            Dim oMgr As New BoxView.CElmMgr
            Me.MakeViewItem(oMgr)

            pAddChildItem(oMgr)
            Return oMgr
        End Function
        ''' <summary> 子アイテムを登録 </summary>
        Private Sub pAddChildItem(ByVal v_oItemMgr As BoxView.CElmMgr)
            ' Only items that hold children are touched; each registers its children with the
            ' manager, passing False to AddChildItemToMgr.
            For Each oItem As BoxView.CElm In v_oItemMgr.ItemList
                If oItem.ChildItemCnt > 0 Then
                    oItem.AddChildItemToMgr(False)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Base items are made first, then one item per placed box, then the lines, all from the
        ''' same ItemCreator so boxes and arrows come from one item family.
        ''' </summary>
        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
            MyBase.pMakeViewItem(v_oItemMgr)

            m_acsBoxPosList.MakeViewItem(v_oItemMgr, Me.ItemCreator)
            m_acsLinePosList.MakeViewItem(v_oItemMgr, Me.ItemCreator)
        End Sub
#End Region

        ''' <summary> 機能追加 </summary>
        Public Function AddNewBox(ByVal v_oBox As CBoxExp) As CBoxPosInf
            ' The slot is computed from the current last record before this one is added with
            ' AddRec, so repeated calls stack each new box under the previous one.
            Dim oPos As CBoxPosInf = Me.MakeNewBox
            oPos.Box = v_oBox

            m_acsBoxPosList.AddRec(oPos)

            Return oPos
        End Function

        ''' <summary>
        ''' Lays out a new 100 by 70 slot. The first slot is (10,20); each later slot uses the last
        ''' box's left edge and sits 20 pixels below it, wrapping to a new column at Y 20 once Y
        ''' passes 400. Example: boxes at Y 20, 110, 200, 290 and 380 end at 450, so the next Y
        ''' would be 470; that wraps to (120,20), 10 pixels right of the last box's right edge at
        ''' 110.
        ''' </summary>
        Public Function MakeNewBox() As CBoxPosInf

            Dim oNewPt As New Point(10, 20)

            If m_acsBoxPosList.Count > 0 Then
                Dim oLastElm As CBoxPosInf = m_acsBoxPosList.GetLastElm()
                Dim oRc = oLastElm.Area
                oNewPt.X = oRc.Left
                oNewPt.Y = oRc.Bottom + 20

                ' A Y of exactly 400 stays in the column; the new column is placed from the last
                ' box's right edge only, not from the widest box in the column.
                If oNewPt.Y > 400 Then
                    oNewPt.Y = 20
                    oNewPt.X = oLastElm.Area.Right + 10
                End If

            End If
            Dim oElm As CBoxPosInf = CType(m_acsBoxPosList.GetNewRecAndInit, CBoxPosInf)
            oElm.ParentRec = Me
            oElm.Area = New System.Drawing.Rectangle(oNewPt.X, oNewPt.Y, 100, 70)

            Return oElm

        End Function

#End Region

#Region "機能設定"
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)

            ' These tag names must match the ones read in GetInfoByNode; boxes are written before
            ' lines.
            v_ndGroup.AddChild(m_acsBoxPosList.MakeXmlNode("ELM_POS_LIST"))
            v_ndGroup.AddChild(m_acsLinePosList.MakeXmlNode("FLOW_POS_LIST"))
        End Sub
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                ' Only list contents are restored here; parent and box-to-line links are left to
                ' SetMdlLink.
                m_acsBoxPosList.GetInfoByNode(.GetChild("ELM_POS_LIST"))
                m_acsLinePosList.GetInfoByNode(.GetChild("FLOW_POS_LIST"))
            End With

        End Sub
        Public Overrides Sub SetMdlLink()
            MyBase.SetMdlLink()
            ' Parents are set, and the box list is given the line list, before either list runs
            ' its own SetMdlLink, so those calls find the links already in place.
            m_acsBoxPosList.SetParent(Me)
            m_acsLinePosList.SetParent(Me)

            m_acsBoxPosList.SetPosDataLink(m_acsLinePosList)

            m_acsBoxPosList.SetMdlLink()
            m_acsLinePosList.SetMdlLink()
        End Sub
#End Region

        ''' <summary>
        ''' Stops at the first difference: base data, then boxes, then lines. The argument must be a
        ''' CBoxExpGrp, because CType throws InvalidCastException for any other type.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) = True Then Return True

            With CType(v_mdlData, CBoxExpGrp)
                If m_acsBoxPosList.ChkDiff(.m_acsBoxPosList) = True Then Return True
                If m_acsLinePosList.ChkDiff(.m_acsLinePosList) = True Then Return True

            End With

            Return False
        End Function


        ''' <summary>
        ''' Copies both lists using ReverseCopyFlg. It then re-parents the argument's lists to the
        ''' argument and rebuilds the argument's box-to-line links with SetCloneDataLink, so the
        ''' argument's records are tied to the argument and its own line list.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
            MyBase.Copy(v_mdlData)
            Dim oData As CBoxExpGrp = CType(v_mdlData, CBoxExpGrp)
            With oData

                m_acsBoxPosList.Copy(.m_acsBoxPosList, Me.ReverseCopyFlg)
                m_acsLinePosList.Copy(.m_acsLinePosList, Me.ReverseCopyFlg)

                .m_acsBoxPosList.SetParent(oData)
                .m_acsLinePosList.SetParent(oData)
                .m_acsBoxPosList.SetCloneDataLink(.m_acsLinePosList, Me.ReverseCopyFlg)
            End With
        End Sub
        ''' <summary>
        ''' Both child lists are deleted before the base data, so each placed box's DeleteOprt runs
        ''' while this group still exists.
        ''' </summary>
        Public Overrides Sub DeleteOprt()
            Me.m_acsBoxPosList.DeleteRec()
            Me.m_acsLinePosList.DeleteRec()
            MyBase.DeleteOprt()
        End Sub

        ''' <summary> 新しい情報を生成する </summary>
        Friend Shared Function GetNewRec() As CBaseElm
            ' Clones are plain CBoxExpGrp instances; pCreateClone returns the same kind.
            Return New CBoxExpGrp
        End Function
        ''' <summary> 項目説明設定 </summary>
        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
            ' An empty entry is added ahead of the inherited description entries.
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' Protected, so instances come from GetNewRec. Both list owners are set here because
        ''' CBoxPosAcs.pGetNewRec copies the list's ParentRec into each new record.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            Me.m_acsBoxPosList.ParentRec = Me
            Me.m_acsLinePosList.ParentRec = Me
        End Sub

        ''' <summary> かたまり位置 </summary>
        Public Class CBoxPosAcs
            Inherits Models.Mdl.Pos.CRectList

            ''' <summary>
            ''' Each new record gets this list as ParentList, and gets the list's own ParentRec,
            ''' which is the owning group set in the CBoxExpGrp constructor.
            ''' </summary>
            Protected Overrides Function pGetNewRec() As CBaseElm
                Dim oElm As Models.Logics.CBoxExpGrp.CBoxPosInf = CBoxPosInf.GetNewRec()
                oElm.ParentList = Me
                oElm.ParentRec = Me.ParentRec
                Return oElm
            End Function


        End Class
        ''' <summary> かたまり位置 </summary>
        Public Class CBoxPosInf
            Inherits Models.Mdl.Pos.CRect

            ''' <summary> かたまり </summary>
            Private m_recBox As CBoxExp
            ''' <summary> かたまり </summary>
            Public Property Box As CBoxExp
                Get
                    Return m_recBox
                End Get
                Set(ByVal value As CBoxExp)
                    m_recBox = value
                End Set
            End Property
            ''' <summary>
            ''' Box must be set before this runs. The item shows the box name; a group box builds
            ''' its nested items once and places them inside this frame. Finally, this position is
            ''' recorded on the box through TmpPosNode.
            ''' </summary>
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()


                ' Relies on DispItem being a CItemBox, the block type that CBoxItemCreator's
                ' pGetNewBlock produces.
                Dim oFuncItem As CBoxItemCreator.CItemBox = Me.DispItem
                oFuncItem.Txt = Me.Box.Nm


                If Me.Box.IsGrp = True Then
                    ' Rebuilding is skipped when the frame already holds children, so repeated
                    ' calls do not add the same nested items again.
                    If oFuncItem.ChildItemCnt > 0 Then
                        Exit Sub
                    End If
                    ' The nested group builds its own manager, and each item in it is placed
                    ' inside this frame.
                    Dim oMap As BoxView.CElmMgr = Me.Box.MakeViewItem()
                    For Each oItem As CBoxItemCreator.CItemBox In oMap.ItemList
                        oFuncItem.ContainItem(oItem)
                    Next
                End If
                Me.Box.TmpPosNode = Me


            End Sub

            Protected ReadOnly Property pDispBox As CBoxItemCreator.CItemBox
                Get
                    Return Me.DispItem
                End Get
            End Property
            Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
                MyBase.SetInfoToNode(v_ndGroup)
                With v_ndGroup
                    ' IS_GRP is written before the BOX group so that GetInfoByNode can create the
                    ' right box class before reading the box data.
                    .AddData("IS_GRP", Me.Box.IsGrp)
                    Me.Box.SetInfoToNode(.AddGroup("BOX"))
                End With
            End Sub
            Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
                MyBase.GetInfoByNode(v_ndGroup)
                With v_ndGroup
                    Dim bIsGrp As Boolean = .GetChildVal("IS_GRP")
                    ' Any box already held is replaced by a new one of the saved kind.
                    Me.Box = Me.pCreateBox(bIsGrp)
                    Me.Box.GetInfoByNode(.GetChild("BOX"))
                End With

            End Sub
            Public Overrides Sub SetMdlLink()
                MyBase.SetMdlLink()
            End Sub


            ''' <summary>
            ''' The argument must be a CBoxPosInf; the rectangle is compared first, then the held
            ''' boxes.
            ''' </summary>
            Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
                If MyBase.HasDiff(v_mdlData) = True Then Return True

                With CType(v_mdlData, CBoxPosInf)
                    If Me.Box.HasDiff(.Box) = True Then Return True

                End With

                Return False
            End Function


            Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
                MyBase.Copy(v_mdlData)
                With CType(v_mdlData, CBoxPosInf)
                    ' The argument receives a new box of the same kind as this one before
                    ' Me.Box.Copy runs, so the two positions never share one box object.
                    .Box = Me.pCreateBox(Me.Box.IsGrp)
                    Me.Box.Copy(.Box)
                End With

            End Sub
            Public Overrides Sub DeleteOprt()
                Me.Box.DeleteOprt()
            End Sub

            ''' <summary> 新しい情報を生成する </summary>
            Friend Shared Function GetNewRec() As CBaseElm
                Return New CBoxPosInf
            End Function
            ''' <summary> 項目説明設定 </summary>
            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
                v_oRootNode.AddChild("", "")
                MyBase.pSetDscnTree(v_oRootNode)
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return GetNewRec()
            End Function

            ''' <summary>
            ''' Only two classes are ever chosen: CBoxExpGrp when IS_GRP is True, and CBoxExp
            ''' otherwise.
            ''' </summary>
            Protected Overridable Function pCreateBox(ByVal v_bIsGrp As Boolean) As CBoxExp
                Dim oBox As CBoxExp
                If v_bIsGrp = True Then
                    oBox = CBoxExpGrp.GetNewRec
                Else
                    oBox = CBoxExp.GetNewRec
                End If

                Return oBox
            End Function

            Protected Sub New()
                MyBase.New()
            End Sub

        End Class
        ''' <summary> 機能のつながり </summary>
        Public Class CLinePosInf
            Inherits Models.Mdl.Pos.CLine
            Public Overrides Sub ReflectToDispObj()
                MyBase.ReflectToDispObj()
            End Sub

            ''' <summary> 新しい情報を生成する </summary>
            Friend Shared Function GetNewRec() As CBaseElm
                Return New CLinePosInf
            End Function
            ''' <summary> 項目説明設定 </summary>
            Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
                v_oRootNode.AddChild("", "")
                MyBase.pSetDscnTree(v_oRootNode)
            End Sub

            Protected Overrides Function pCreateClone() As CBaseElm
                Return GetNewRec()
            End Function


            Protected Sub New()
                HasMemoAnyPos = False
            End Sub
        End Class
    End Class

End Namespace
