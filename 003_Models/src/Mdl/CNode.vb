' Models a tree of model elements. Folder nodes stand for directories and hold further nodes;
' other nodes are components stored as .mdl XML files, and a node's options live in an effector
' saved as an OPTION group or an _option.opt file. AddChild links a child by setting its parent
' and passing down the controller, and loading from disk, reading XML and copying all attach
' children through it. GetPath builds a path recursively from the root, and ResetContsPath,
' StoreToXmlFile and GenSrcWithRep all rely on it. An edit goes UpdateOprt, then a save, then
' Commit, which raises DtUpdate; a delete calls CanCheckOut before removal and
' CheckOutThisElmIfSharedPrj after it, which pair BeginUpdateOprt and EndUpdateOprt on a shared
' project.
Imports System.Xml
Imports Models.Mdl.Behavior
Imports Util
Imports Util.CXml

Namespace Mdl
   ''' <summary>
   '''階層構造を持つクラス
   ''' </summary>
   ''' <remarks></remarks>
   Public Class CNode
      Inherits CBaseElm
      Implements IRecAcsCom


#Region "デリゲート"

      ''' <summary>
      '''  要素の情報が更新された時に生じるイベント
      ''' </summary>
      ''' <param name="v_recInf"></param>
      ''' <remarks></remarks>
      Public Event DtUpdate(ByVal v_recInf As CNode)
      ''' <summary>
      ''' Raised by NotifyElmRemove with the list the node is leaving and the node itself.
      ''' </summary>
      Public Event ElmRemove(ByVal v_acsRec As CNodeList, ByVal v_recElm As CNode)

      ''' <summary>
      ''' Result of ChkRelatedMdlCanBeUpdated; the implementation in this class returns MODIFY_OK,
      ''' and only overrides can report the other states.
      ''' </summary>
      Public Enum ESharedElmState
         MODIFY_OK        '編集OK
         MODIFIED      'すでに変更されている
         CHECKED_OUT    'すでにチェックアウトされている
      End Enum
#End Region

#Region "メンバー"

      ''' <summary>
      ''' Shadows the base class logger field so that this class logs under its own category name.
      ''' </summary>
      Private Shadows m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Com.Data.Rec")

      ''' <summary>
      ''' 子ノードのリスト
      ''' </summary>
      ''' <remarks></remarks>
      Private m_lstChildNodes As CNodeList = New CNodeList()

      ''' <summary>
      ''' 処理オプション
      ''' </summary>
      '''  作成日  ：2011/09/20
      ''' <remarks></remarks>
      Private m_elmEffector As CMdlEffector

      ''' <summary>
      ''' 自分のコントローラー
      ''' </summary>
      ''' <remarks></remarks>
      Private m_oMyCtrl As CCtlr

      ''' <summary>
      ''' 詳細
      ''' </summary>
      ''' <remarks></remarks>
      Private m_sDetail As String = ""

      ''' <summary>
      ''' フォルダーノードであるか否か
      ''' </summary>
      ''' <remarks></remarks>
      Private m_bIsFolderNode As Boolean = False

      ''' <summary>
      ''' Element によって定義されるコンポーネントであるか？
      ''' </summary>
      Protected m_bIsElementConts As Boolean = False

      ''' <summary>
      ''' コンポーネント情報が格納されているファイルのパス
      ''' </summary>
      ''' <remarks></remarks>
      Private m_sContsPath As String = ""

      ''' <summary>
      ''' 親要素
      ''' </summary>
      ''' <remarks></remarks>
      Private m_elmParent As CNode

      ''' <summary>
      ''' データが更新された事をマークするためのフラグ
      ''' </summary>
      ''' <remarks></remarks>
      Private m_bCheckOutMyAp As Boolean = False

      ''' <summary>
      ''' Read and written only through CheckOutOtherAp; nothing in this class changes it on its
      ''' own.
      ''' </summary>
      Private m_bCheckOutOtherAp As Boolean = False

      ''' <summary>
      ''' 更新時刻
      ''' </summary>
      ''' <remarks></remarks>
      Private m_sUpdateTime As String = ""

      ''' <summary>
      ''' この構成要素の更新がインポートなどで更新されたか？
      ''' </summary>
      ''' <remarks></remarks>
      Private m_bUpdated As Boolean = False

      '''作成日：2010/09/09
      Private m_bDoNotExport As Boolean = False

#End Region

#Region "プロパティ"

      ''' <summary>
      ''' Id is an alias for the base Key: both the getter and the setter go straight through to it.
      ''' </summary>
      Public Overridable Property Id() As String
         Get
            Return Key
         End Get
         Set(ByVal value As String)
            Key = value
         End Set
      End Property

      ''' <summary>
      ''' <para>子ノードのリストを取得</para>
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks>　作成　2010/02/08</remarks>
      Public ReadOnly Property ChildNodes() As CNodeList
         Get
            Return m_lstChildNodes
         End Get
      End Property

      ''' <summary>
      ''' <para>フォルダーノードであるか否か</para>
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks>　作成　2010/03/13</remarks>
      Public Property IsFolderNode() As Boolean
         Get
            Return m_bIsFolderNode
         End Get
         Set(ByVal value As Boolean)
            m_bIsFolderNode = value
         End Set
      End Property

      ''' <summary>
      '''  コンポーネントであるか否か
      ''' </summary>
      Public ReadOnly Property IsComponent() As Boolean
         Get
            ' A node is a component only when it is neither a folder nor defined by an Element;
            ' the folder check comes first, so a folder is never a component.
            If IsFolderNode Then Return False
            If IsElementConts Then Return False
            Return True
         End Get
      End Property

      ''' <summary>
      '''  この要素が Element によって定義されるものであるか？
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public ReadOnly Property IsElementConts() As Boolean
         Get
            Return m_bIsElementConts
         End Get
      End Property

      ''' <summary>
      ''' <para>作用因</para>
      ''' </summary>
      ''' <value>処理オプション</value>
      ''' <returns></returns>
      ''' <remarks>　作成　2011/09/20</remarks>
      Public ReadOnly Property Effector() As CMdlEffector
         Get
            ' Created on first read. Any read of Effector therefore makes HasOptInfo true, and the
            ' next save then writes an OPTION group or an _option.opt file for this node.
            If m_elmEffector Is Nothing Then
               m_elmEffector = CType(CMdlEffector.GetNewRec, CMdlEffector)
            End If
            ' NodeInf is reassigned on every read, not only on creation, so an effector cloned in
            ' by Copy points back to its new owner once it is accessed.
            m_elmEffector.NodeInf = Me
            Return m_elmEffector
         End Get
      End Property

      ''' <summary>
      ''' 処理オプション情報が有るか？
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public ReadOnly Property HasOptInfo() As Boolean
         Get
            ' Tests the field directly rather than the Effector property, so asking this question
            ' never creates an effector.
            If m_elmEffector Is Nothing Then Return False
            Return True
         End Get
      End Property

      ''' <summary>
      ''' 	詳細
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Property Detail() As String
         Get
            Return m_sDetail
         End Get
         Set(ByVal value As String)
            m_sDetail = value
         End Set
      End Property

      ''' <summary>
      ''' <para>構成要素が格納されているファイルパス</para>
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks>　作成　2011/09/20</remarks>
      Public Property ContsPath() As String
         Get
            Return m_sContsPath
         End Get
         Set(ByVal value As String)
            m_sContsPath = value
         End Set
      End Property

      ''' <summary>
      ''' 親要素
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overridable Property ParentNode() As CNode
         Get
            Return m_elmParent
         End Get
         Set(ByVal value As CNode)
            m_elmParent = value
         End Set
      End Property

      ''' <summary>
      ''' データが更新された事をマークするためのフラグ
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overridable Property Updated() As Boolean
         Get
            Return m_bUpdated
         End Get
         Set(ByVal value As Boolean)
            m_bUpdated = value
         End Set
      End Property


      Public ReadOnly Property TitleWithStat() As String
         Get
            Return Title & SharedStat
         End Get
      End Property

      Public ReadOnly Property DscnWithStat() As String
         Get
            Return Dscn & SharedStat
         End Get
      End Property

      Public ReadOnly Property SharedStat() As String
         Get
            Return ""
         End Get
      End Property

      ''' <summary>
      '''  Ctrl
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Property MyCtrl() As CCtlr _
         Implements IRecAcsCom.MyCtrl
         Get
            Return m_oMyCtrl
         End Get
         Set(ByVal value As CCtlr)
            m_oMyCtrl = value
         End Set
      End Property

      Public ReadOnly Property IsElm() As Boolean _
         Implements IRecAcsCom.IsElm
         Get
            Return True
         End Get
      End Property

      Public Overrides ReadOnly Property IsRecElm() As Boolean
         Get
            Return True
         End Get
      End Property
      ''' <summary>
      ''' エキスポートの有無
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks>　作成日：2010/09/09</remarks>
      Public Property DoNotExport() As Boolean
         Get
            Return m_bDoNotExport
         End Get
         Set(ByVal value As Boolean)
            m_bDoNotExport = value
         End Set
      End Property

      ''' <summary>
      ''' Chooses the resource icon from the folder flag; the setter discards its value, so the icon
      ''' cannot be changed by assignment.
      ''' </summary>
      Public Overrides Property IconImage() As Drawing.Icon
         Get
            If IsFolderNode Then
               Return My.Resources.ResMdlIcon.node
            End If
            Return My.Resources.ResMdlIcon.element
         End Get
         Set(ByVal value As Drawing.Icon)
         End Set
      End Property

      ''' <summary>
      ''' Returns the same folder/element choice as IconImage, keyed as "node" or "element".
      ''' </summary>
      Public Overrides ReadOnly Property IconImageKey() As String
         Get
            If IsFolderNode Then
               Return "node"
            End If
            Return "element"
         End Get
      End Property

      ''' <summary>
      ''' 編集モードに入ったので、チェックアウトする(自分のアプリ）
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Property CheckOutMyAp() As Boolean
         Get
            Return m_bCheckOutMyAp
         End Get
         Set(ByVal value As Boolean)
            m_bCheckOutMyAp = value
         End Set
      End Property

      Public Property CheckOutOtherAp() As Boolean
         Get
            Return m_bCheckOutOtherAp
         End Get
         Set(ByVal value As Boolean)
            m_bCheckOutOtherAp = value
         End Set
      End Property

      ''' <summary>
      ''' <para>更新時刻</para>
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks>　作成　2011/09/26</remarks>
      Public Property UpdateTime() As String
         Get
            Return m_sUpdateTime
         End Get
         Set(ByVal value As String)
            m_sUpdateTime = value
         End Set
      End Property
#End Region

      ''' <summary>
      ''' Factory for a plain CNode; pCreateClone calls it, so cloning through this class starts
      ''' from a fresh CNode.
      ''' </summary>
      Public Shared Function GetNewRec() As CBaseElm
         Return New CNode
      End Function

      Public Overrides Function MakeSearchInfoList( _
      ByVal v_sSearch As String _
      , ByVal v_lstInfoList As CComMdlViewInfoList _
      ) As Integer
         ' Count is the base matches plus the matches found in Detail and in the child nodes.
         Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList) _
         + pSearchStrAndAddToList(m_sDetail, v_sSearch, v_lstInfoList) _
         + ChildNodes.MakeSearchInfoList(v_sSearch, v_lstInfoList)
      End Function

      ''' <summary>
      ''' モデル情報の置き換えを行う
      ''' </summary>
      ''' <param name="v_sSearch"></param>
      ''' <param name="v_sReplace"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overrides Function ReplaceMdlInfo( _
      ByVal v_sSearch As String _
      , ByVal v_sReplace As String _
      ) As Integer
         ' Unlike MakeSearchInfoList, only this node's own text is replaced here; the child nodes
         ' are reached through ReplaceAndGetMdl.
         Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) _
         + pSearchStrRep(m_sDetail, v_sSearch, v_sReplace, m_sDetail)
      End Function

      ''' <summary>
      ''' Replaces in this node and in every descendant. A node is listed only when its own count is
      ''' above zero. For example, a node with 2 replacements and a child with 1 returns 3 and lists
      ''' both, while a child with 0 adds nothing and is not listed.
      ''' </summary>
      Public Overridable Function ReplaceAndGetMdl( _
      ByVal v_sSearch As String _
      , ByVal v_sReplace As String _
      , ByVal v_acsReplacedList As CNodeList _
      ) As Integer
         ' This node and its child nodes; each node with a replacement is added to the list.
         Dim iCnt As Integer = ReplaceMdlInfo(v_sSearch, v_sReplace)
         If iCnt > 0 Then
            v_acsReplacedList.AddRecWithoutKey(Me)
         End If
         For Each elmChild As CNode In ChildNodes
            iCnt += elmChild.ReplaceAndGetMdl(v_sSearch, v_sReplace, v_acsReplacedList)
         Next
         Return iCnt
      End Function

      ''' <summary>
      ''' 編集した要素に関連する要素が変更出来るかをチェックする。
      ''' </summary>
      Public Overridable Function ChkRelatedMdlCanBeUpdated(ByVal v_oPrj As CPrjInfo _
      , ByVal v_recNew As CNode) As ESharedElmState
         ' The base check accepts every edit; subclasses narrow it by overriding.
         Return ESharedElmState.MODIFY_OK
      End Function

      ''' <summary>
      ''' 複製し兄弟要素の最後に追加する
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overridable Function MakeCopyDataAndAdd() As CNode
         ' Copies into the same parent, so ParentNode must be set; a root node cannot use this.
         Return MakeCopyDataAndAddTo(ParentNode)
      End Function

      ''' <summary>
      ''' <para>複製して追加する</para>
      ''' </summary>
      ''' <param name="v_recParent">追加する親レコード</param>
      ''' <returns></returns>
      ''' <remarks>　作成　2010/04/03</remarks>
      Public Function MakeCopyDataAndAddTo(ByVal v_recParent As CNode) As CNode
         ' Clones this node and its children, then attaches the copy under v_recParent.
         Dim elmNew As CNode = CType(CloneForNewRecord(), CNode)

         With v_recParent
            ' The copy's name is set against the parent's existing children before it joins them.
            .ChildNodes.SetCopyNm(elmNew)
            .AddChild(elmNew)
         End With

         With elmNew
            ' Called after AddChild because the new path comes from the parent chain and from
            ' MyCtrl.MyPrj, and AddChild is what sets both of them on the copy.
            .ResetContsPath()
            If .IsFolderNode Then
               .MakeDir()
            End If
         End With

         Return elmNew
      End Function
      ''' <summary>
      '''　関連付けられたフォルダの作成
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub MakeDir()
         ' Creates this node's directory from ContsPath and walks down through folder children
         ' only; component children get no directory.
         CFileIo.Inst.MakeDirIfNotExists(ContsPath)
         For Each elm As CNode In ChildNodes
            If elm.IsFolderNode Then
               elm.MakeDir()
            End If
         Next
      End Sub

      ''' <summary>
      '''  指定された要素を複製して、そのデータを追加する
      ''' </summary>
      ''' <param name="v_iIdx"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overridable Function MakeCopyDataAndAddTo(ByVal v_iIdx As Integer) As CNode
         ' Clones and adds under this node's parent, with the copy name set before adding. Unlike
         ' the overload that takes a parent node, this one neither resets ContsPath nor creates
         ' directories.
         Dim mdlNew As CNode = CType(CloneForNewRecord(), CNode)
         Dim elmParent As CNode = ParentNode

         With elmParent
            .ChildNodes.SetCopyNm(mdlNew)
            .AddChild(mdlNew)
         End With

         Return mdlNew
      End Function

      ''' <summary>
      ''' インポート時に依存する情報の処理
      ''' </summary>
      ''' <param name="v_recMdlData"></param>
      ''' <remarks></remarks>
      Friend Overridable Sub AddImportedList(ByVal v_recMdlData As CBaseElm)
      End Sub

      ''' <summary>
      ''' インポートした時にXMLファイル内に依存している情報の修正を行う
      ''' </summary>
      ''' <remarks></remarks>
      Friend Overridable Sub CorrectImportInfo()
      End Sub

      Public Overrides Function MakeXmlNode(ByVal v_TblNm As String) As NodeTree _
         Implements IRecAcsCom.MakeXmlNode
         ' Builds the XML node through the base class alone; this class's own data enters through
         ' the SetInfoToNode override.
         Return MyBase.MakeXmlNode(v_TblNm)
      End Function

      ''' <summary>
      '''  自分の削除
      ''' </summary>
      ''' <remarks></remarks>
      Public Function ChkAndDelWithMsg() As Boolean
         ' Returns False only when DelChkWithMsg declines. When CanCheckOut refuses, nothing is
         ' removed, yet True is still returned.
         If Not DelChkWithMsg() Then Return False

         If CanCheckOut() Then
            'チェックアウトすることなくここにくるには、共有プロジェクトでない場合
            ParentNode.ChildNodes.RemoveRecByObj(Me)
            ' Order matters: the node leaves its parent's list first, then DeleteOprt runs, and
            ' finally CheckOutThisElmIfSharedPrj closes the update operation that CanCheckOut
            ' opened on a shared project.
            DeleteOprt()
            CheckOutThisElmIfSharedPrj()
         End If

         Return True
      End Function

      Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
         ' The save and Commit run only when the base update reports a change; the method returns
         ' True either way.
         If MyBase.UpdateOprt(v_mdlUpdateInfo) Then
            ' The file is written before Commit marks the node and raises DtUpdate.
            StoreToXmlFile()
            Commit()
         End If

         Return True
      End Function
      ''' <summary>
      ''' 情報を Xml データに持たせるため、現在の状態を NodeGroup に追加する
      ''' </summary>
      ''' <param name="v_ndGroup"></param>
      ''' <remarks></remarks>
      Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
         MyBase.SetInfoToNode(v_ndGroup)
         With v_ndGroup
            ' Detail and update time are written only when non-empty; GetInfoByNode reads both
            ' back with GetChildVal.
            If m_sDetail.Length > 0 Then .AddData("DETAIL", m_sDetail)
            If m_sUpdateTime.Length > 0 Then .AddData("UPDATE_TIME", m_sUpdateTime)

            ' Each child becomes one group in a CONTS array, holding a KIND value and a nested
            ' CONTS group with the child's own data. The loop casts every child to CComponent, so
            ' all children must be components when this runs.
            Dim ndaConts As NodeArray = New NodeArray("CONTS", "REC", NodeArray.AryDtKind.GroupAry)
            .AddChild(ndaConts)

            For Each modelBase As CComponent In ChildNodes
               Dim ndConts As NodeGroup = ndaConts.AddGroup

               ' The KIND values "class" and "behavior" are the same names CreateElm switches on
               ' when the data is read back.
               If modelBase.IsClass Then
                  ndConts.AddData("KIND", "class")
               Else
                  ndConts.AddData("KIND", "behavior")
               End If
               Dim ndDtInf As NodeGroup = ndConts.AddGroup("CONTS")
               modelBase.SetInfoToNode(ndDtInf)
            Next

            ' The OPTION group is written only when an effector already exists, so this check
            ' never creates one.
            If HasOptInfo Then
               Dim ndInf As NodeGroup = v_ndGroup.AddGroup("OPTION")
               m_elmEffector.SetInfoToNode(ndInf)
            End If
         End With
      End Sub

      Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
         ' Mirrors SetInfoToNode: it reads Detail and update time, rebuilds children from the
         ' CONTS array, and loads OPTION into the effector.
         MyBase.GetInfoByNode(v_ndGroup)

         With v_ndGroup
            m_sDetail = .GetChildVal("DETAIL")
            m_sUpdateTime = .GetChildVal("UPDATE_TIME")

            If .ChildExists("CONTS") Then
               Dim ndaConts As NodeArray = CType(.GetChild("CONTS"), NodeArray)

               For Each ndConts As NodeGroup In ndaConts.ChildNodes
                  ' Array entries with no child values are skipped, so an empty group creates no
                  ' child.
                  If 1 > ndConts.ChildNodes.Count Then Continue For

                  Dim v_sKind As String = ndConts.GetChildVal("KIND")
                  Dim ndDt As NodeTree = CType(ndConts.GetChild("CONTS"), NodeTree)
                  ' KIND chooses the child's type through CreateElm.
                  Dim modelBase As CNode = CreateElm(v_sKind)

                  ' The child is attached before it reads its data, so it already has a parent and
                  ' a controller while it rebuilds its own children.
                  AddChild(modelBase)
                  modelBase.GetInfoByNode(ndDt)
               Next
            End If

            If .ChildExists("OPTION") Then
               Dim ndInf As NodeTree = CType(.GetChild("OPTION"), NodeTree)
               ' Reading through Effector creates the effector here if the node had none.
               Effector.GetInfoByNode(ndInf)
            End If
         End With
      End Sub
      ''' <summary>
      ''' <para>名前を指定して要素を生成する</para>
      ''' </summary>
      ''' <param name="v_sName"></param>
      ''' <returns></returns>
      ''' <remarks>　作成　2010/09/17</remarks>
      Public Function CreateElm(ByVal v_sName As String) As CNode
         Dim mdlCs As CNode = Nothing

         ' Maps "behavior" to a CBehavior and "class" to a CComponent with IsClass set; any other
         ' name returns Nothing.
         Select Case v_sName

            Case "behavior"
               mdlCs = CType(CBehavior.GetNewRec, CNode)
            Case "class"
               Dim clsModel As CComponent = CType(CComponent.GetNewRec, CComponent)
               clsModel.IsClass = True
               mdlCs = clsModel
         End Select
         Return mdlCs
      End Function

      ''' <summary>
      ''' このモデルデータのコピーを作成
      ''' </summary>
      ''' <param name="v_mdlData">コピー先</param>
      ''' <remarks></remarks>
      Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
         MyBase.Copy(v_mdlData)

         Dim teBase As CNode = CType(v_mdlData, CNode)

         With teBase
            ' At this level only Detail, the folder flag, the Element flag and the effector are
            ' copied; ContsPath, UpdateTime and the update and checkout flags stay as the target
            ' has them.
            .m_sDetail = m_sDetail
            .m_bIsFolderNode = m_bIsFolderNode
            .m_bIsElementConts = m_bIsElementConts

            If Not m_elmEffector Is Nothing Then
               ' The effector is cloned rather than shared, so option edits on the copy do not
               ' reach the original.
               .m_elmEffector = CType(m_elmEffector.Clone, CMdlEffector)
            End If

            ' An edited copy written back (ReverseCopy) leaves the original's children as they
            ' are: its form does not edit them, and they keep their own editors.
            If ReverseCopyFlg Then Exit Sub

            .MyCtrl = MyCtrl
            For Each elmChild As CNode In ChildNodes
               Dim elmChild2 As CNode

               ' Children are cloned deeply and attached through AddChild, so each cloned child
               ' gets the copy as its parent and this node's controller.
               elmChild2 = CType(elmChild.Clone, CNode)
               .AddChild(elmChild2)
            Next
         End With
      End Sub

      Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
         If MyBase.HasDiff(v_mdlData) Then
            Return True
         End If

         Dim mdlComp As CNode

         mdlComp = CType(v_mdlData, CNode)

         With mdlComp
            ' Detail is compared only when MultiLangDiffChk is False; otherwise the result rests
            ' on the base comparison alone.
            If CMainCtrl.MultiLangDiffChk = False Then
               If .m_sDetail <> m_sDetail Then
                  Return True
               End If
            End If
         End With

         Return False
      End Function

      ''' <summary>
      ''' Marks the node as updated and checked out by this application, then notifies DtUpdate
      ''' listeners.
      ''' </summary>
      Public Overridable Sub Commit()
         m_bUpdated = True
         CheckOutMyAp = True
         RaiseEvent DtUpdate(Me)
      End Sub

      Public Sub NotifyOrderChanged()
         ' When the controller has notification turned off, nothing happens at all, not even the
         ' checkout flag.
         If MyCtrl.DoNotNotify Then Return
         CheckOutMyAp = True
         MyCtrl.ElmUpdated(Me)
      End Sub

      Public Sub NotifyElmRemove(ByVal v_acsBaseList As CNodeList)
         ' Lets a listener of this node react when it is removed from v_acsBaseList.
         RaiseEvent ElmRemove(v_acsBaseList, Me)
      End Sub

      Public Overridable Function ChkForGen(ByVal v_oChkCtrl As Models.CodeGen.CChk) As Boolean
         Return True
      End Function
      ''' <summary>
      '''  チェックアウトできるか？
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function CanCheckOut() As Boolean
         ' On a project that is not shared, this returns True without starting anything.
         Dim oPrj As CPrjInfo = MyCtrl.MyPrj

         If Not oPrj.IsSharedPrj Then
            Return True
         End If

         ' On a shared project, an update operation is opened. If the record cannot be deleted,
         ' the operation is closed and False is returned. Otherwise it stays open, and the caller
         ' must end it through CheckOutThisElmIfSharedPrj.
         oPrj.BeginUpdateOprt()
         If Not oPrj.ChkRecCanBeDeleted(Me) Then
            oPrj.EndUpdateOprt()
            Return False
         End If
         oPrj = Nothing
         Return True
      End Function

      Public Sub CheckOutThisElmIfSharedPrj()
         Dim oPrj As CPrjInfo = MyCtrl.MyPrj
         ' Ends the operation that CanCheckOut opened; it does nothing for a project that is not
         ' shared.
         If oPrj.IsSharedPrj Then
            oPrj.EndUpdateOprt()
         End If
         oPrj = Nothing
      End Sub
      ''' <summary>
      ''' <para>更新フラグを落とす</para>
      ''' </summary>
      ''' <remarks>　作成　2010/02/21</remarks>
      Public Overridable Sub ClearUpdateFlg()
         ' Clears only m_bUpdated; CheckOutMyAp is left as it is.
         If m_bUpdated Then
            m_bUpdated = False
         End If
      End Sub

      ''' <summary>
      ''' The child joins the list first, then gets this node as parent and this node's controller.
      ''' Only the direct child is updated here, not its descendants.
      ''' </summary>
      Public Overridable Sub AddChild(ByVal v_oElm As CNode)
         ChildNodes.AddRec(v_oElm)
         v_oElm.ParentNode = Me
         v_oElm.MyCtrl = MyCtrl
      End Sub

      Public Function AddChildNode() As CNode
         ' A new plain node named "Node" is initialised through InitOprt before it is attached.
         Dim elmModel As CNode = CType(GetNewRec(), CNode)
         elmModel.Nm = "Node"
         elmModel.InitOprt()
         AddChild(elmModel)
         Return elmModel
      End Function

      Public Function AddBehaviorNode() As CNode
         ' Same sequence as AddChildNode, but the node is a CBehavior named "Behavior".
         Dim behaviorModel As CNode = CType(CBehavior.GetNewRec(), CNode)
         behaviorModel.Nm = "Behavior"
         behaviorModel.InitOprt()
         AddChild(behaviorModel)
         Return behaviorModel
      End Function

      ''' <summary>
      ''' パスを取得
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetPath() As String
         ' Only folder nodes add their name. For example, root folder A gives "A", a folder B
         ' inside it gives "A/B", and a component inside B still gives "A/B". A component at the
         ' root gives an empty path, and a folder B under a non-folder root gives "B".
         Dim sParentPath As String = ""
         If Not ParentNode Is Nothing Then
            sParentPath = ParentNode.GetPath()
         End If

         Dim sMyPath As String = ""

         If IsFolderNode Then
            sMyPath = Nm
         End If

         Dim v_sPath As String = sParentPath
         If sParentPath.Length > 0 Then
            If 0 < sMyPath.Length Then
               v_sPath = v_sPath & "/" & sMyPath
            End If
         Else
            v_sPath = sMyPath
         End If

         Return v_sPath
      End Function

      ''' <summary>
      ''' 指定されたディレクトリからデータを取得する
      ''' </summary>
      ''' <param name="v_sMdlDir"></param>
      ''' <remarks></remarks>
      Public Sub LoadXmlFrom(ByVal v_sMdlDir As String)
         '*****************************************************************
         'フォルダー子ノードの追加
         '*****************************************************************
         For Each v_sFolder As String In CFileIo.Inst.GetDirsInDir(v_sMdlDir)
            ' Subfolders are loaded first, each as a folder child that loads itself recursively;
            ' the files in the directory come after them.
            Dim sFolderFileNm As String = CFileIo.Inst.GetFileNm(v_sFolder)
            Dim mdlNode As CNode = AddChildNode()
            With mdlNode
               .ContsPath = v_sFolder
               .Nm = sFolderFileNm
               .IsFolderNode = True
               .LoadXmlFrom(v_sFolder)
            End With
         Next

         '*****************************************************************
         '振る舞い要素の追加
         '*****************************************************************
         For Each v_sFile As String In CFileIo.Inst.GetFilesInDir(v_sMdlDir)
            ' Every file is parsed before its extension is checked. An ".opt" file fills this
            ' node's effector, and any other file becomes a CComponent child.
            Dim ndMdl As NodeTree = Load(v_sFile)
            If CFileIo.Inst.GetExt(v_sFile) = ".opt" Then
               Effector.GetInfoByNode(ndMdl)
            Else
               Dim mdlBehavior As CComponent = CType(CComponent.GetNewRec, CComponent)
               ' The component is attached before it reads its data, so parent and controller are
               ' set while it loads.
               AddChild(mdlBehavior)
               mdlBehavior.ContsPath = v_sFile
               mdlBehavior.GetInfoByNode(ndMdl)
            End If
         Next
      End Sub

      Public Sub StoreToXmlFile(ByVal v_sMdlDir As String)
         ' A folder writes into v_sMdlDir/Nm, creating that directory if needed, and passes the
         ' new directory down to its children. Any other node writes v_sMdlDir\Nm.mdl.
         If IsFolderNode Then
            Dim v_sFolderDir As String = v_sMdlDir & "/" & Nm
            CFileIo.Inst.MakeDirIfNotExists(v_sFolderDir)

            If HasOptInfo Then
               Dim ndOption As NodeGroup = New NodeGroup("OPTION")
               m_elmEffector.SetInfoToNode(ndOption)
               Store(v_sFolderDir & "/_option.opt", ndOption)
            End If

            Call StoreChildToXmlFile(v_sFolderDir)
         Else
            Dim ndNode As NodeGroup = New NodeGroup(Nm)
            SetInfoToNode(ndNode)
            Store(v_sMdlDir & "\" & Nm & ".mdl", ndNode)
         End If

      End Sub

      Public Sub StoreToXmlFile()
         ' This overload uses the stored ContsPath instead of building a path from a directory
         ' argument.
         If IsFolderNode Then
            CFileIo.Inst.MakeDirIfNotExists(m_sContsPath)
            If HasOptInfo Then
               Dim ndOption As NodeGroup = New NodeGroup("OPTION")
               m_elmEffector.SetInfoToNode(ndOption)
               Store(m_sContsPath & "/_option.opt", ndOption)
            End If

            Call StoreChildToXmlFile()
         ElseIf m_bIsElementConts Then
            ' An Element-defined node is saved by saving its parent, because the parent's
            ' SetInfoToNode writes its children inside its own CONTS data.
            ParentNode.StoreToXmlFile()
         Else
            Dim ndNode As NodeGroup = New NodeGroup(Nm)
            SetInfoToNode(ndNode)
            Store(m_sContsPath, ndNode)
         End If
      End Sub

      Public Sub StoreChildToXmlFile(ByVal v_sMdlDir As String)
         For Each mdl As CNode In ChildNodes
            mdl.StoreToXmlFile(v_sMdlDir)
         Next
      End Sub

      Public Sub StoreChildToXmlFile()
         For Each mdl As CNode In ChildNodes
            mdl.StoreToXmlFile()
         Next
      End Sub

      Public Sub ResetContsPath()
         ' Paths are rebuilt from the project's behavior model directory, which is reached through
         ' MyCtrl, so the controller must already be set.
         ResetContsPath(MyCtrl.MyPrj.MdlDirPathBehavior)
      End Sub

      Public Sub ResetContsPath(ByVal v_sMdlDir As String)
         ' For example, with v_sMdlDir "M", a folder with path "A/B" gets "M\A/B", and a component
         ' C inside it gets "M\A/B\C.mdl". Only folders pass the reset on to their children.
         Dim v_sPath As String = GetPath()
         If IsFolderNode Then
            ContsPath = v_sMdlDir & "\" & v_sPath
            ResetContsPathToChild(v_sMdlDir)
         Else
            ContsPath = v_sMdlDir & "\" & v_sPath & "\" & Nm & ".mdl"
         End If
      End Sub

      Public Sub ResetContsPathToChild(ByVal v_sMdlDir As String)
         For Each mdl As CNode In ChildNodes
            mdl.ResetContsPath(v_sMdlDir)
         Next
      End Sub
      ''' <summary>
      '''  ソースの生成
      ''' </summary>
      ''' <param name="v_sBasePath"></param>
      ''' <param name="v_oFileIo"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GenSrc(ByVal v_sBasePath As String _
      , ByVal v_oFileIo As CFileIo) As Boolean
         ' Builds an in-memory tree of folders and files under a root CFolder, then asks that root
         ' to produce the output through v_oFileIo.
         Dim oFld As New CodeStruct.SimpleCode.CFolder

         Dim oRepStack As New CodeStruct.SimpleCode.CRepStack()

         GenSrcWithRep(v_sBasePath, oFld, oRepStack)
         Return oFld.GenSrc(v_oFileIo)
      End Function

      Public Function GenSrcWithRep(ByVal v_sBasePath As String _
      , ByVal v_oParentFolder As CodeStruct.SimpleCode.CFolder _
      , ByVal v_oRepStack As CodeStruct.SimpleCode.CRepStack _
      ) As Boolean
         ' Output location is the base path plus this node's folder path.
         Dim sPth As String = v_sBasePath & "/" & GetPath()

         ' Every node visited pushes its options for itself and its children, and pops them at the
         ' end; reading Effector here gives each visited node an effector.
         v_oRepStack.Push(Effector.MakeRepInfo)

         If IsFolderNode Then
            Dim oFolder As New CodeStruct.SimpleCode.CFolder
            oFolder.OutputPath = sPth
            v_oParentFolder.FolderList.Add(oFolder, Nothing)

            For Each mdl As CNode In ChildNodes
               mdl.GenSrcWithRep(v_sBasePath, oFolder, v_oRepStack)
            Next
         Else
            ' Every node that is not a folder must be a CComponent, because its code details come
            ' from SetFileCodeInfo.
            Dim mdlComp As CComponent = CType(Me, CComponent)
            Dim oFile As New CodeStruct.SimpleCode.CFile
            ' A file's output path is the folder path followed by the component's name, which is
            ' also used as the file name.
            Dim sOutputPath As String = sPth & "/" & mdlComp.Nm

            oFile.OutputPath = sOutputPath
            oFile.FileNm = mdlComp.Nm

            mdlComp.SetFileCodeInfo(oFile, v_oRepStack)
            v_oParentFolder.FileList.Add(oFile, Nothing)
         End If
         ' The pop comes after all children are processed, so one subtree's options never reach
         ' its siblings.
         v_oRepStack.Pop()

         Return True
      End Function
      ''' <summary>
      ''' <para>ルートから順にこの要素までの処理オプションを設定する。</para>
      ''' </summary>
      ''' <param name="v_oRepStack"></param>
      ''' <remarks>　作成　2011/09/18</remarks>
      Public Sub SetEffectorFromParent(ByVal v_oRepStack As CodeStruct.SimpleCode.CRepStack)
         ' Recurses up to the root first, so the stack ends with the root's options at the bottom
         ' and this node's on top. Nothing is popped, so a node three levels deep leaves three
         ' entries for the caller to remove.
         If Not ParentNode Is Nothing Then
            ParentNode.SetEffectorFromParent(v_oRepStack)
         End If
         v_oRepStack.Push(Effector.MakeRepInfo)
      End Sub
      ''' <summary>
      ''' エディタフォームの生成
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overrides Function CreateEditForm() As FBaseEdit
         ' No editor form exists at this level.
         Return Nothing
      End Function

      Protected Overrides Function pCreateClone() As CBaseElm
         Return GetNewRec()
      End Function
      ''' <summary>
      ''' <para>モデルの参照情報のセット</para>
      ''' </summary>
      ''' <remarks>　作成　2011/09/18</remarks>
      Public Overrides Sub SetMdlLink()
         ' Has no links of its own; it only passes the call down to each child.
         For Each elmChild As CNode In m_lstChildNodes
            elmChild.SetMdlLink()
         Next
      End Sub

      Public Overridable Sub AddRelInfo(ByVal v_oCtrl As CCtlr) _
         Implements IRecAcsCom.AddRelInfo
         ' Always throws at this level; only an override can support it.
         Throw New Exception("未対応")
      End Sub

   End Class
End Namespace
