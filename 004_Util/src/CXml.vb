' Reads XML into a tree of named nodes and writes such a tree back to a file. Loading parses with
' an XmlDocument, then pLoadSub picks one of two recursive builders. pMakeNodeTreeOld reads each
' element's kind from a nodekind attribute. pMakeNodeTree infers the kind from the markup: no
' child markup gives data, and child elements whose first two share a name, or fewer than two,
' give an array; anything else gives a group. Saving runs the other way: each node renders its
' start tag, contents and end tag into a CStrBuff, and the text is parsed back into the same
' XmlDocument and written out indented. NodeData, NodeGroup and NodeArray all derive from
' NodeTree, which derives from the abstract Node, and name lookups depend on the key each add
' method gives a child. An instance keeps the last path, document and root, so StoreData writes
' back to the file LoadData read.
Option Strict On

''' <summary>
'''   xml ファイル読み込み・保存クラス
''' </summary>
''' <remarks>
''' </remarks>
Public Class CXml
    '===============================================================================
    ' クラス変数
    '===============================================================================
    ''' <summary>データ入っているルートノード</summary>
    Private m_ndRoot As NodeTree = Nothing

    ''' <summary>xmlファイルへのパス</summary>
    Private m_sXmlPath As String
    ''' <summary>
    ''' Single document reused by every load and save on this instance. StoreDataAs overwrites its
    ''' content through InnerXml, so after a save it holds the markup rendered from m_ndRoot, not
    ''' the markup first loaded.
    ''' </summary>
    Private m_xmlDoc As System.Xml.XmlDocument

    '''=========================================================
    ''' <summary>プロパティ：データ入っているルートノード</summary>
    '''=========================================================
    Public Property RootNode() As NodeTree
        Get
            RootNode = m_ndRoot
        End Get
        Set(ByVal Value As NodeTree)
            ' Replacing the root does not touch m_xmlDoc; the new tree reaches the document only
            ' when StoreDataAs renders it. Store uses this setter to hand a caller's tree to a
            ' fresh instance.
            m_ndRoot = Value
        End Set
    End Property

    '''=========================================================
    ''' <summary>コンストラクタ</summary>
    '''=========================================================
    Public Sub New()
        m_xmlDoc = New System.Xml.XmlDocument()
        ' With no resolver, Load and LoadXml do not fetch external DTDs or entities that the input
        ' refers to.
        m_xmlDoc.XmlResolver = Nothing
    End Sub

    '''=========================================================
    ''' <summary>ファイルからデータ読み込み</summary>
    ''' <param name="v_sXmlPath">(I  )xmlファイルパス</param>
    ''' <returns>読み込んだデータ。エラーの場合NothingではなくNodeDataが一つだけ入ったNodeTreeを返す</returns>
    Public Function LoadData(ByVal v_sXmlPath As String) As NodeTree
        ' The path is kept before loading, so StoreData later writes to it even when the load
        ' below failed and the root is the empty fallback.
        m_sXmlPath = v_sXmlPath
        Try
            ' Load throws on a missing or unreadable file or on malformed markup. pLoadSub catches
            ' its own exceptions, so the Catch here sees only failures of Load itself.
            m_xmlDoc.Load(v_sXmlPath)
            m_ndRoot = pLoadSub()
        Catch e As Exception
            ' The fallback tree has no name and no children, so MakeXmlTab renders no markup for
            ' it. Its NodeKind reads Data because the enum field starts at 0.
            m_ndRoot = New NodeTree()
        End Try
        ' The returned object is the same one RootNode exposes, so edits made through either are
        ' seen by a later StoreData.
        Return m_ndRoot
    End Function

    '''=========================================================
    ''' <summary>文字列からデータ読み込み</summary>
    ''' <param name="v_sXmlConts">(I  )xml内容</param>
    ''' <returns>読み込んだデータ。エラーの場合NothingではなくNodeDataが一つだけ入ったNodeTreeを返す</returns>
    Public Function LoadDataFromString(ByVal v_sXmlConts As String) As NodeTree
        ' Unlike LoadData, this does not set m_sXmlPath. A later StoreData writes to whatever path
        ' an earlier LoadData on this instance left, or uses a Nothing path if none did.
        Try
            ' LoadXml replaces the whole content of m_xmlDoc. A parse error lands in the Catch and
            ' gives the same empty fallback tree as LoadData.
            m_xmlDoc.LoadXml(v_sXmlConts)
            m_ndRoot = pLoadSub()
        Catch e As Exception
            m_ndRoot = New NodeTree()
        End Try
        Return m_ndRoot
    End Function

    '''=========================================================
    ''' <summary>ファイルからデータ読み込み(static関数)</summary>
    '''=========================================================
    Public Shared Function Load(ByVal v_sXmlPath As String) As NodeTree
        ' The instance is discarded after loading. A caller that later wants StoreData back to the
        ' same path needs its own CXml and LoadData.
        Dim oXml As New CXml()
        Return oXml.LoadData(v_sXmlPath)
    End Function

    '''=========================================================
    ''' <summary>文字列からデータ読み込み(static関数)</summary>
    '''=========================================================
    Public Shared Function LoadFromString(ByVal v_sXmlConts As String) As NodeTree
        ' Same as Load, but for markup text; nothing here records a path.
        Dim oXml As New CXml()
        Return oXml.LoadDataFromString(v_sXmlConts)
    End Function

    '''=========================================================
    ''' <summary>データのロードサブ</summary>
    ''' <returns>トップノード</returns>
    '''=========================================================
    Public Function pLoadSub() As NodeTree
        Dim xmlElmRoot As System.Xml.XmlElement

        Try
            ' Reads whatever m_xmlDoc holds, so this must follow Load or LoadXml. On a fresh
            ' instance DocumentElement is Nothing and the attribute check below throws into the
            ' Catch.
            xmlElmRoot = m_xmlDoc.DocumentElement
            ' The format is decided once, from the root element alone. A root with nodekind sends
            ' the whole tree to the old builder, which then reads nodekind on every descendant as
            ' well.
            If xmlElmRoot.Attributes("nodekind") IsNot Nothing Then
                'ｎｏｄｅｋｉｎｄ属性がある場合 は旧形式なので旧形式用のロード
                m_ndRoot = CType(pMakeNodeTreeOld(xmlElmRoot), NodeTree)
            Else
                '新形式はｎｏｄｅｋｉｎｄ属性を持たない
                m_ndRoot = CType(pMakeNodeTree(xmlElmRoot), NodeTree)
            End If
        Catch e As Exception
            '例外発生 → データ無し
            m_ndRoot = New NodeTree()
        End Try
        ' The builder returns Nothing after a failed AddChild or, in the old format, an
        ' unreadable nodekind. The Catch covers only exceptions, so that case is handled here.
        If m_ndRoot Is Nothing Then m_ndRoot = New NodeTree()
        ' The result is never Nothing here, so LoadData, LoadDataFromString and the Shared loaders
        ' always hand back a tree object.
        Return m_ndRoot
    End Function

    '''=========================================================
    ''' <summary>ファイルに保存(static関数)</summary>
    ''' <param name="v_sXmlPath">(I  )ファイルパス</param>
    ''' <param name="v_ndRoot">  (I  )ルートノード</param>
    ''' <returns>True:成功, False:失敗</returns>
    '''=========================================================
    Public Shared Function Store(ByVal v_sXmlPath As String, ByVal v_ndRoot As Node) As Boolean
        ' A new instance with an empty document; only the tree passed in is rendered and written.
        Dim oXml As New CXml()

        ' NodeData, NodeGroup and NodeArray all derive from NodeTree, so any of them passes this
        ' cast. A Node of another derived class would make CType throw here, outside any Try.
        oXml.RootNode = CType(v_ndRoot, NodeTree)
        ' The Boolean from StoreDataAs is passed straight through to the caller.
        Return oXml.StoreDataAs(v_sXmlPath)
    End Function

    '''=========================================================
    ''' <summary>保存</summary>
    ''' <returns>True:成功, False:失敗</returns>
    ''' <remarks>v_sXmlPathは LoadData()する時に使用したパス</remarks>
    '''=========================================================
    Public Function StoreData() As Boolean
        ' m_sXmlPath is set only by LoadData, so this call pairs with it. See LoadDataFromString
        ' for the case where no path was set.
        Return StoreDataAs(m_sXmlPath)
    End Function

    '''=========================================================
    ''' <summary>ファイルに保存</summary>
    ''' <param name="v_sXmlPath">(I  )ファイルパス</param>
    ''' <returns>True:成功, False:失敗</returns>
    ''' <remarks>m_ndRootをメンバ変数としているため m_ndRootの内容を上書き保存</remarks>
    '''=========================================================
    Public Function StoreDataAs(ByVal v_sXmlPath As String) As Boolean
        ' Receives the whole rendered document as text before it is parsed.
        Dim oBuff As New CStrBuff
        Dim oXmlOut As System.Xml.XmlTextWriter = Nothing

        ' xmlDocを 内部フォーマットからxml形式に変換
        m_ndRoot.MakeXmlTab(oBuff)
        ' Setting InnerXml parses the rendered text and replaces the document's content. Text that
        ' does not parse, for instance from a node name containing a space, throws here. This step
        ' and the rendering above sit before the Try, so their exceptions reach the caller instead
        ' of becoming False.
        m_xmlDoc.InnerXml = oBuff.ToString()

        ' xml形式データをファイルへ出力（インデントつき）
        Try
            ' The writer creates the file or overwrites an existing one. Encoding.UTF8 writes a
            ' byte order mark at the start.
            oXmlOut = New System.Xml.XmlTextWriter(v_sXmlPath, System.Text.Encoding.UTF8)
            ' Indented formatting puts each nested element on its own line, one level deeper than
            ' its parent.
            oXmlOut.Formatting = System.Xml.Formatting.Indented
            ' Each level is four IndentChar characters deep; IndentChar is a space by default.
            oXmlOut.Indentation = 4
            With oXmlOut
                ' WriteTo emits the whole document through the writer. Flush and Close then push
                ' the text to the file and release it.
                m_xmlDoc.WriteTo(oXmlOut)
                .Flush()
                .Close()
            End With
            ' Clearing the reference tells the Catch that the writer is already closed.
            oXmlOut = Nothing
        Catch e As Exception
            ' A writer opened before the failure is closed so the file handle is released. An
            ' error from that Close is swallowed, because False is returned either way.
            If oXmlOut IsNot Nothing Then
                Try
                    oXmlOut.Close()
                Catch
                End Try
            End If
            ' False covers only errors inside the writing block; see the note above InnerXml for
            ' the earlier steps.
            Return False
        End Try

        Return True
    End Function

    '''=========================================================
    ''' <summary>Node ツリー生成</summary>
    ''' <param name="v_xmlElm">(I  )対象 XmlElement</param>
    ''' <returns>生成した Node データ</returns>
    ''' <remarks>再帰処理</remarks>
    '''=========================================================
    Private Function pMakeNodeTree(ByVal v_xmlElm As System.Xml.XmlElement) As Node
        ' Recursive builder for the new format. It decides the node kind from the element's
        ' markup, then adds one child per child element, depth first.
        Dim ndNode As Node = Nothing
        Dim xmlNdChild As Xml.XmlNode
        Dim ndChild As Node

        ' Any exception while building this element, including one from a cast, makes the whole
        ' element Nothing.
        Try
            'データ型判別
            Dim sNm As String = v_xmlElm.Name

            ' An element whose inner markup holds no '<' becomes a data node. Escaped text does
            ' not count: <Nm>a &lt; b</Nm> has InnerXml "a &lt; b", so it loads as data with Val
            ' "a < b". An empty element also passes, with Val "". An element holding only a
            ' comment or CDATA section does not pass.
            If v_xmlElm.InnerXml.IndexOf("<") < 0 Then
                '子ノードを持っていない
                'データノード
                ndNode = New NodeData(sNm, v_xmlElm.InnerText)

            ElseIf pChkNodeIsList(v_xmlElm) Then
                ' 子ノードを持っているかつ子ノードがリスト
                '配列ノード
                ndNode = New NodeArray(sNm)

            Else
                ' 子ノードがリストでない
                ndNode = New NodeGroup(sNm)
            End If

            ' Kept so GetAttr can read the loaded attributes. pStartTag writes AddAttrList
            ' instead, so these attributes are not written back on save.
            ndNode.XmlAttrList = v_xmlElm.Attributes

            'グループか配列の場合 子データ追加
            If ndNode.NodeKind = Node.Kind.Data Then
                ' A data node has no children to build, so the child loop is skipped.
                Return ndNode
            Else
                ' Group and array both derive from NodeTree, so this cast holds for every non-data
                ' node built above.
                Dim ndTree As NodeTree = CType(ndNode, NodeTree)
                ' Only element children are read. Text, comments or CDATA sitting between the
                ' child elements of a group or array are dropped.
                For Each xmlNdChild In v_xmlElm.ChildNodes
                    If xmlNdChild.NodeType = Xml.XmlNodeType.Element Then
                        ' A child that failed comes back as Nothing and is still handed to
                        ' AddChild. NodeGroup.AddChild reads its Nm and throws, so the failure
                        ' climbs one level for each enclosing group.
                        ndChild = pMakeNodeTree(CType(xmlNdChild, Xml.XmlElement))
                        Try
                            ndTree.AddChild(ndChild)
                        Catch e As Exception
                            ' An exception from AddChild drops this whole element, not only the
                            ' child that was being added.
                            Return Nothing
                        End Try
                    End If
                Next
                ' Returns the filled group or array, with children in document order.
                Return ndTree
            End If
        Catch e As Exception
            Return Nothing
        End Try
    End Function

    '''=========================================================
    ''' <summary>リストノードかどうかチェック</summary>
    ''' <param name="v_xmlElm">(I  )対象 XmlElement</param>
    ''' <returns>True=リストノード, False=普通のノード</returns>
    '''=========================================================
    Private Function pChkNodeIsList(ByVal v_xmlElm As System.Xml.XmlElement) As Boolean

        ' Chooses between array and group by looking only at the first two child elements;
        ' non-element children are skipped.
        Dim xmlNdChild As Xml.XmlNode
        Dim sNdNm As String = ""

        For Each xmlNdChild In v_xmlElm.ChildNodes
            If xmlNdChild.NodeType = Xml.XmlNodeType.Element Then
                ' The first element's name is remembered here. XML element names are never empty,
                ' so this branch runs once.
                If sNdNm.Length = 0 Then
                    sNdNm = xmlNdChild.Name
                Else
                    ' The second element settles the answer and later elements are not compared.
                    ' <A><X/><X/><Y/></A> gives True and loads as an array, while
                    ' <A><X/><Y/><X/></A> gives False.
                    If xmlNdChild.Name = sNdNm Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Next
        ' Reached with zero or one child element, and both count as a list. <A><X>1</X></A>
        ' becomes an array of one item, and so does an element holding only a comment.
        Return True
    End Function

    '''=========================================================
    ''' <summary>Node ツリー生成 旧形式</summary>
    ''' <param name="v_xmlElm">(I  )対象 XmlElement</param>
    ''' <returns>生成した Node </returns>
    ''' <remarks>ｂｙ新 聞添付修正
    '''          OLDファイルでは NodeのKindがアトリビュートに 記述されている
    '''          NEWでは表記なし</remarks>
    '''=========================================================
    Private Function pMakeNodeTreeOld(ByVal v_xmlElm As System.Xml.XmlElement) As Node
        ' Old-format builder. The kind comes from each element's nodekind attribute instead of
        ' being inferred, and arrays also carry arykind and dtnm.
        Dim ndNode As Node = Nothing
        Dim ndTree As NodeTree

        Try
            'ノードの種別属性取得
            Dim atrCol As System.Xml.XmlAttributeCollection = v_xmlElm.Attributes
            Dim sNm As String = v_xmlElm.Name
            ' The attribute text is converted to the Kind enum, so "0", "1" and "2" give Data,
            ' Group and List. Text that does not convert throws into the Catch and the element
            ' becomes Nothing. So does a missing attribute, because ItemOf then returns Nothing.
            Dim nKind As Node.Kind = CType(atrCol.ItemOf("nodekind").InnerText, Node.Kind)
            '配列データであればデータ種別取得
            Select Case nKind
                ' A data node keeps the element's InnerText whatever child markup it holds; nested
                ' elements contribute only their text.
                Case Node.Kind.Data
                    ndNode = New NodeData(sNm, v_xmlElm.InnerText)
                Case Node.Kind.Group
                    ndNode = New NodeGroup(sNm)
                Case Node.Kind.List
                    Dim xmlAtr As Xml.XmlAttribute
                    ' Defaults used when the array element lacks arykind or dtnm: a data array
                    ' whose items are named "REC".
                    Dim eAryKind As NodeArray.AryDtKind = NodeArray.AryDtKind.DataAry
                    Dim sDataKind As String = "REC"

                    xmlAtr = atrCol.ItemOf("arykind")
                    If Not IsNothing(xmlAtr) Then
                        ' Converted the same way as nodekind: "0", "1" or "2" gives DataAry,
                        ' GroupAry or AryAry.
                        eAryKind = CType(xmlAtr.InnerText, NodeArray.AryDtKind)
                    End If
                    xmlAtr = atrCol.ItemOf("dtnm")
                    If Not IsNothing(xmlAtr) Then
                        ' dtnm names the items. AddData, AddGroup and AddArray on this array reuse
                        ' that name.
                        sDataKind = xmlAtr.InnerText
                    End If
                    ' Unlike the new format, DataNm is set here from the file, so an array with no
                    ' items still knows its item name.
                    ndNode = New NodeArray(sNm, sDataKind, eAryKind)
            End Select

            ' A numeric nodekind outside 0 to 2 matches no Case and leaves ndNode Nothing, so this
            ' line throws into the Catch.
            ndNode.XmlAttrList = v_xmlElm.Attributes
            ' Data nodes end here; only groups and arrays go on to the child loop.
            If nKind = Node.Kind.Data Then Return ndNode
            atrCol = CType(Nothing, System.Xml.XmlAttributeCollection)
        Catch e As Exception
            Return Nothing
        End Try

        '子ノードがある場合の処理
        ndTree = CType(ndNode, NodeTree)
        ' The child loop runs outside the first Try. Each child has its own Try, and one failure
        ' returns Nothing for this whole element.
        Dim xmlNdList As System.Xml.XmlNodeList = v_xmlElm.ChildNodes
        For i As Integer = 0 To xmlNdList.Count - 1
            Try
                ' Non-element children, such as whitespace text between elements, are skipped.
                If xmlNdList.Item(i).NodeType = Xml.XmlNodeType.Element Then
                    ' The recursion depth follows the nesting depth of the file.
                    Dim ndChild As Node = pMakeNodeTreeOld(CType(xmlNdList.Item(i), Xml.XmlElement))
                    ndTree.AddChild(ndChild)
                End If
            Catch e As Exception
                Return Nothing
            End Try
        Next i
        ' Returns the filled group or array, with children in document order.
        Return ndTree
    End Function

    '''=========================================================
    ''' <summary>Nodeデータ（値部分）</summary>
    '''=========================================================
    Public Class NodeData
        Inherits NodeTree

        ''' <summary>
        ''' Data node: a named leaf holding one string. It inherits NodeTree's child list, which
        ''' stays empty, and overrides only the content check, the rendering and the debug text.
        ''' </summary>
        Private m_sVal As String = ""

        ''' <summary>
        ''' Holds the text from the element's InnerText or set by code. It is escaped only when
        ''' rendered.
        ''' </summary>
        Public Property Val() As String
            Get
                Return m_sVal
            End Get
            Set(ByVal Value As String)
                m_sVal = Value
            End Set
        End Property

        '''=========================================================
        ''' <summary>コンテンツを保持しているか確認</summary>
        ''' <returns>True:保持している, False:保持していない</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Protected Overrides Function pHasConts() As Boolean
            '空文字も「コンテンツなし」とする
            If m_sVal Is Nothing Then Return False
            ' Whitespace-only text also counts as empty. AddData("Memo", "  ") therefore writes no
            ' element, and after a reload GetChildVal("Memo") returns "" from the missing key.
            If m_sVal.Trim().Length = 0 Then Return False
            Return True
        End Function

        '''=========================================================
        ''' <summary>内部データをxmlフォーマットに変換</summary>
        ''' <param name="v_oBuff">(IO )変換データ</param>
        '''=========================================================
        Protected Overrides Sub pMakeXmlInnerTab(ByVal v_oBuff As CStrBuff)
            ' Escaped because the text goes straight into markup that InnerXml parses. Val "a&b"
            ' is written as a&amp;b and loads back as "a&b".
            v_oBuff.Append(ReplaceXmlSp(Val))
        End Sub

        '''=========================================================
        ''' <summary>コンストラクタ</summary>
        ''' <param name="v_sNm">  (I  )属性名</param>
        ''' <param name="v_sVal"> (I  )属性値</param>
        '''=========================================================
        Public Sub New(ByVal v_sNm As String, ByVal v_sVal As String)
            ' The kind is fixed as Data, which pMakeNodeTree tests to stop recursing.
            m_eNodeKind = Node.Kind.Data
            m_sNm = v_sNm
            ' A Nothing value is kept as is. pHasConts treats it as empty, so ReplaceXmlSp is not
            ' reached with it when saving.
            m_sVal = v_sVal
        End Sub

        '''=========================================================
        ''' <summary>デバッグ用 内容文字列取得</summary>
        ''' <returns>内容文字列</returns>
        '''=========================================================
        Public Overrides Function DbgGetConts() As String
            ' Gives a debug line such as "Width = 640".
            Return Nm & " = " & Val
        End Function
    End Class

    '''=========================================================
    ''' <summary>Node グループ クラス</summary>
    ''' <remarks></remarks>
    '''=========================================================
    Public Class NodeGroup
        Inherits NodeTree

        ''' <summary>
        ''' A group keys each child by the child's own name, which lets GetChildVal, GetChild and
        ''' ChildExists find it by name.
        ''' </summary>
        Public Overrides Sub AddChild(ByVal v_ndNode As Node)
            Me.m_lstChildNodes.Add(v_ndNode, v_ndNode.Nm)
        End Sub

        Public Sub New(ByVal v_sNm As String)
            ' Starts empty; children arrive through AddChild or the NodeTree add helpers.
            m_eNodeKind = Node.Kind.Group
            m_sNm = v_sNm
        End Sub
    End Class

    '''=========================================================
    ''' <summary>Node 配列 クラス</summary>
    '''=========================================================
    Public Class NodeArray
        Inherits NodeTree

        '''============================================================
        ''' <summary>配列データの種類</summary>
        ''' <remarks>
        '''  DataAry = 0
        '''  GroupAry = 1
        '''  AryAry = 2
        ''' </remarks>
        '''============================================================
        Public Enum AryDtKind
            ''' <summary>
            ''' The numeric values matter, because old-format arykind text is converted to this
            ''' enum: "1" reads as GroupAry.
            ''' </summary>
            DataAry = 0
            GroupAry = 1
            AryAry = 2
        End Enum

        '===============================================================================
        ' クラス変数
        '===============================================================================
        ''' <summary>要素種別</summary>
        Protected m_sDataNm As String = ""

        '''============================================================
        ''' <summary>メンバー変数定義</summary>
        ''' <remarks></remarks>
        '''============================================================
        Private m_eDtKind As AryDtKind

        '''============================================================
        ''' <summary>プロパティ設定定義</summary>
        ''' <remarks>データ種別プロパティ</remarks>
        '''============================================================
        Public Property DataType() As AryDtKind
            Get
                Return m_eDtKind
            End Get
            Set(ByVal Value As AryDtKind)
                m_eDtKind = Value
            End Set
        End Property

        ''' <summary>プロパティ:要素種別</summary>
        Public ReadOnly Property DataNm() As String
            Get
                ' The item name used by AddData, AddGroup and AddArray. It is set by the
                ' three-argument constructor or taken from the first child that AddChild receives.
                Return m_sDataNm
            End Get
        End Property

        '''=========================================================
        ''' <summary>データを追加する(Stringのとき)</summary>
        ''' <param name="v_sVal">v_sVal文字列</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub AddData(ByVal v_sVal As String)
            ' Creates a data item named DataNm and appends it without a key. It is then reached by
            ' index or by this class's name-scanning overrides, not by NodeTree's keyed GetChild.
            Dim nd As NodeData
            nd = New NodeData(m_sDataNm, v_sVal)
            m_lstChildNodes.Add(nd, Nothing)
        End Sub

        ''' <summary>
        ''' Adds one data item per array element, in order; a zero-length array adds nothing.
        ''' </summary>
        Public Sub AddStrAry(ByVal v_saStrAry() As String)
            Dim i As Integer
            For i = 0 To v_saStrAry.Length - 1
                AddData(v_saStrAry(i))
            Next i
        End Sub

        '''=========================================================
        ''' <summary>データを追加する(Groupのとき)</summary>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function AddGroup() As cxml.NodeGroup
            ' The new group takes DataNm as its name and is returned for the caller to fill, for
            ' example with AddData.
            Dim nd As NodeGroup
            nd = New NodeGroup(m_sDataNm)
            m_lstChildNodes.Add(nd, Nothing)
            Return nd
        End Function

        '''=========================================================
        ''' <summary>データを追加する(Arrayのとき)</summary>
        ''' <param name="v_sDataNm"> (I  )DataName　無くていい</param>
        ''' <param name="v_eDtKind"> (I  )種別</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function AddArray(ByVal v_sDataNm As String, _
                                 ByVal v_eDtKind As AryDtKind) As cxml.NodeArray
            ' The nested array is named DataNm, as an item of this array, while its own items take
            ' v_sDataNm. With DataNm "REC", AddArray("ITEM", DataAry) adds a <REC> element whose
            ' items are <ITEM> elements.
            Dim nd As NodeArray
            nd = New NodeArray(m_sDataNm, v_sDataNm, v_eDtKind)
            m_lstChildNodes.Add(nd, Nothing)
            Return nd
        End Function

        '''=========================================================
        ''' <summary>データを追加する</summary>
        ''' <param name="v_ndNode"> (I  )追加するNodeオブジェクト</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overrides Sub AddChild(ByVal v_ndNode As Node)
            ' After a load, DataNm comes from the first item.
            ' <List><Row>1</Row><Row>2</Row></List> gives DataNm "Row", so items added later are
            ' also written as <Row>.
            If m_sDataNm.Length = 0 AndAlso v_ndNode IsNot Nothing Then m_sDataNm = v_ndNode.Nm
            ' The loader takes a group with a single child for an array, so the first child is
            ' also keyed by its name; GetChild and GetChildValAsBool then still find it.
            Me.m_lstChildNodes.Add(v_ndNode, If(m_lstChildNodes.Count = 0, v_ndNode.Nm, Nothing))
        End Sub

        '''=========================================================
        ''' <summary>チャイルドノードに見つかるか</summary>
        ''' <param name="v_sKey">(I  )検索キー</param>
        ''' <param name="v_sNm"> (I  )検索キーに該当する名称</param>
        ''' <returns>True:見つかった, False:見つからなかった</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overloads Function ChildExists(ByVal v_sKey As String, ByVal v_sNm As String) As Boolean
            ' True for the first item holding a data child named v_sKey whose value equals v_sNm;
            ' items are checked in list order.
            Dim i As Integer
            Dim ndTree As NodeTree

            With m_lstChildNodes
                For i = 0 To .Count - 1
                    ' Data items also pass this cast, since NodeData derives from NodeTree. Their
                    ' child list is empty, so GetChildVal returns "" for them and they match only
                    ' when v_sNm is "".
                    ndTree = CType(.Item(i), NodeTree)
                    If ndTree.GetChildVal(v_sKey) = v_sNm Then
                        Return True
                    End If
                Next i
            End With
            Return False
        End Function

        '''=========================================================
        ''' <summary>チャイルドノードに見つかるか</summary>
        ''' <param name="v_sNm">チャイルドノードの名前</param>
        ''' <returns>True=見つかった, False=見つからなかった</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overloads Overrides Function ChildExists(ByVal v_sNm As String) As Boolean
            ' Scans names instead of using Contains, because items added through AddData, AddGroup
            ' or AddArray, or through AddChild after the first, carry no key.
            Dim i As Integer
            Dim nd As Node

            With m_lstChildNodes
                For i = 0 To .Count - 1
                    nd = CType(.Item(i), Node)
                    If nd.Nm = v_sNm Then
                        Return True
                    End If
                Next i
            End With
            Return False
        End Function

        '''=========================================================
        ''' <summary>子供オブジェクトの特定の属性値を取得</summary>
        ''' <param name="v_sNm">取得したい属性名称</param>
        ''' <returns>属性値</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overloads Overrides Function GetChildVal(ByVal v_sNm As String) As String
            ' Returns the value of the first data item with the given name, skipping groups and
            ' arrays, or "" when none matches. Items usually share DataNm, so GetChildVal(DataNm)
            ' yields the first item's value.
            Dim i As Integer
            Dim ndNode As Node
            Dim ndData As NodeData

            With m_lstChildNodes
                For i = 0 To .Count - 1
                    ndNode = CType(.Item(i), Node)
                    If ndNode.NodeKind = Node.Kind.Data Then
                        ndData = CType(ndNode, NodeData)
                        If ndData.Nm = v_sNm Then
                            Return ndData.Val
                        End If
                    End If
                Next i
            End With
            Return ""
        End Function

        '''=========================================================
        ''' <summary>コンストラクタ</summary>
        ''' <param name="v_sNm"> (I  )Nm値</param>
        ''' <remarks>配列様データの場合</remarks>
        '''=========================================================
        Public Sub New(ByVal v_sNm As String)
            m_eNodeKind = Node.Kind.List
            m_sNm = v_sNm
            ' The new-format loader builds arrays with this constructor; AddChild then takes DataNm
            ' from the first loaded item. An array with no items keeps an empty DataNm, so items
            ' later added through AddData, AddGroup or AddArray get an empty name and MakeXmlTab
            ' skips them when saving.
            m_sDataNm = ""
            ' New-format arrays start as data arrays, and pMakeNodeTree does not change DataType
            ' afterwards.
            m_eDtKind = AryDtKind.DataAry
        End Sub

        '''=========================================================
        ''' <summary>コンストラクタ</summary>
        ''' <param name="v_sAryNm">  (I  )配列用名称</param>
        ''' <param name="v_sDataNm"> (I  )配列データの名称</param>
        ''' <param name="v_eDtKind"> (I  )データの種類(nodeDataKind / nodeGroupKind / 0)</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub New(ByVal v_sAryNm As String, _
                        ByVal v_sDataNm As String, _
                        ByVal v_eDtKind As AryDtKind)
            ' Used by the old-format loader and the add helpers, so the item name and kind are
            ' known before any item exists.
            m_eNodeKind = Node.Kind.List
            m_sNm = v_sAryNm
            m_sDataNm = v_sDataNm
            m_eDtKind = v_eDtKind
        End Sub

    End Class

    '''=========================================================
    ''' <summary>Node ツリークラス</summary>
    '''=========================================================
    Public Class NodeTree
        Inherits Node

        '===============================================================================
        ' クラス変数
        '===============================================================================

        ''' <summary>子供たちの Nodeリスト(CList)</summary>
        Protected m_lstChildNodes As New CList()

        '''============================================================
        ''' <summary>プロパティ設定定義</summary>
        ''' <remarks>子供たちプロパティ</remarks>
        '''============================================================
        Public Property ChildNodes() As CList
            Get
                Return m_lstChildNodes
            End Get
            Set(ByVal Value As CList)
                ' The setter replaces the whole child list; the order and keys of the new list are
                ' what later lookups and rendering see.
                m_lstChildNodes = Value
            End Set
        End Property

        '''=========================================================
        ''' <summary>データを追加する</summary>
        ''' <param name="v_ndNode"> (I  )追加するNodeオブジェクト</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overridable Sub AddChild(ByVal v_ndNode As Node)
            ' The base AddChild appends without a key. Such a child is found by index or by
            ' GetChildByPartialNm, but not by GetChild, GetChildVal or the base ChildExists.
            ' NodeGroup and NodeArray override this method.
            Me.m_lstChildNodes.Add(v_ndNode, Nothing)
        End Sub

        '''=========================================================
        ''' <summary>データ追加（文字列）</summary>
        ''' <param name="v_sNm">  (I  )追加するデータの名前</param>
        ''' <param name="v_sVal"> (I  )追加するデータの値</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub AddData(ByVal v_sNm As String, ByVal v_sVal As String)
            Dim nd As NodeData
            nd = New NodeData(v_sNm, v_sVal)
            ' Keyed by its name, which is how GetChildVal and GetChildValAsBool find it later.
            m_lstChildNodes.Add(nd, v_sNm)
        End Sub

        '''=========================================================
        ''' <summary>データを追加する(子供がグループのとき)</summary>
        ''' <param name="v_sGrpNm">(I  )グループ名称</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function AddGroup(ByVal v_sGrpNm As String) As NodeGroup
            Dim nd As NodeGroup
            nd = New NodeGroup(v_sGrpNm)
            ' Keyed like AddData, so GetChild(v_sGrpNm) returns this group.
            m_lstChildNodes.Add(nd, v_sGrpNm)
            Return nd
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列のとき)</summary>
        ''' <param name="v_sDataNm"> (I  )Data Name</param>
        ''' <param name="v_eDtKind"> (I  )種別</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks>Name=[ARY]</remarks>
        '''=========================================================
        Public Function AddArray(ByVal v_sDataNm As String, _
                                 ByVal v_eDtKind As NodeArray.AryDtKind) As NodeArray
            Dim nd As NodeArray
            ' Named "ARY" and added without a key, so it is reached by index or
            ' GetChildByPartialNm, not by GetChild("ARY").
            nd = New NodeArray("ARY", v_sDataNm, v_eDtKind)
            m_lstChildNodes.Add(nd, Nothing)
            Return nd
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列のとき)</summary>
        ''' <param name="v_sAryNm">  (I  )Node名称</param>
        ''' <param name="v_sDataNm"> (I  )Data Name</param>
        ''' <param name="v_eDtKind"> (I  )種別</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function AddArray(ByVal v_sAryNm As String, _
                                 ByVal v_sDataNm As String, _
                                 ByVal v_eDtKind As NodeArray.AryDtKind) As NodeArray
            Dim nd As NodeArray
            nd = New NodeArray(v_sAryNm, v_sDataNm, v_eDtKind)
            ' Keyed by v_sAryNm, so GetChild, GetStrAryFromNodeAry and GetStrListFromNodeAry can
            ' find it by that name.
            m_lstChildNodes.Add(nd, v_sAryNm)
            Return nd
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列(データ型)のとき)</summary>
        ''' <param name="v_sAryNm">(I  )Node名称</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks>Name=[REC], DataNm=[REC], DataKind=[DATA]</remarks>
        '''=========================================================
        Public Function AddDataArray(ByVal v_sAryNm As String) As NodeArray
            ' The items are named "REC" and hold strings; AddStrListAsNodeAry and
            ' AddStrAryAsNodeAry build on this.
            Return Me.AddArray(v_sAryNm, "REC", NodeArray.AryDtKind.DataAry)
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列(group型)のとき)</summary>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks>Name=[ARY], DataNm=[REC], DataKind=[GROUP]</remarks>
        '''=========================================================
        Public Function AddGrpArray() As NodeArray
            ' Calls the two-argument AddArray, so the result is the unkeyed "ARY" node whose group
            ' items are named "REC".
            Return Me.AddArray("REC", NodeArray.AryDtKind.GroupAry)
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列(group型)のとき)</summary>
        ''' <param name="v_sAryNm">(I  )Node名称</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks>Name=[name], DataNm=[REC], DataKind=[GROUP]</remarks>
        '''=========================================================
        Public Function AddGrpArray(ByVal v_sAryNm As String) As NodeArray
            ' Keyed variant: the array is named v_sAryNm and its group items are named "REC".
            Return Me.AddArray(v_sAryNm, "REC", NodeArray.AryDtKind.GroupAry)
        End Function

        '''=========================================================
        ''' <summary>データを追加する(子供が配列(配列型)のとき)</summary>
        ''' <param name="v_sAryNm">(I  )Node名称</param>
        ''' <returns>追加された子供オブジェクト</returns>
        ''' <remarks>Name=[v_sAryNm], DataNm=[REC], DataKind=[ARRAY]</remarks>
        '''=========================================================
        Public Function AddArrayOfArray(ByVal v_sAryNm As String) As NodeArray
            ' The items are nested arrays named "REC"; calling AddArray on the result decides what
            ' their own items are called.
            Return Me.AddArray(v_sAryNm, "REC", NodeArray.AryDtKind.AryAry)
        End Function

        '''=========================================================
        ''' <summary>データを削除する</summary>
        ''' <param name="v_ndNode"> (I  )削除する Node オブジェクト</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub RemoveChild(ByVal v_ndNode As Node)
            ' Removes the given node object itself, not a node found by name.
            m_lstChildNodes.RemoveByObj(v_ndNode)
        End Sub

        '''=========================================================
        ''' <summary>データを削除する（子供がグループの場合)</summary>
        ''' <param name="v_sKey">(I  )Node オブジェクト検索キー</param>
        ''' <param name="v_sVal">(I  )削除するNode オブジェクトの名称</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub RemoveChild(ByVal v_sKey As String, ByVal v_sVal As String)
            ' Removes only the first child whose data child v_sKey equals v_sVal; later matches
            ' stay in the list.
            Dim i As Integer
            Dim ndGrp As NodeTree
            With m_lstChildNodes
                For i = 0 To .Count - 1
                    ' Each child is cast to NodeTree. Data children pass the cast and give "" for
                    ' any key, so a v_sVal of "" removes the first data child.
                    ndGrp = CType(.Item(i), NodeTree)
                    If ndGrp.GetChildVal(v_sKey) = v_sVal Then
                        m_lstChildNodes.RemoveByObj(ndGrp)
                        ' Returning right after the removal keeps the loop from running on indexes
                        ' that the removal has shifted.
                        Return
                    End If
                Next i
            End With
        End Sub

        '''======================================================================
        ''' <summary>Point をファイルに保存する</summary>
        ''' <param name="v_sKey">   (I  )書き込みKey Nm</param>
        ''' <param name="v_pntPos"> (I  )書き込みPoint</param>
        ''' <remarks></remarks>
        '''======================================================================
        Public Sub AddPoint(ByVal v_sKey As String, ByVal v_pntPos As Point)
            Dim sPos As String = ""
            ' Stored as "X,Y": Point(10, -5) becomes "10,-5", and GetPoint splits it back.
            sPos = v_pntPos.X & "," & v_pntPos.Y
            Call AddData(v_sKey, sPos)
        End Sub

        '''======================================================================
        ''' <summary>Size をファイルに保存する</summary>
        ''' <param name="v_sKey">   (I  )書き込みKey Name</param>
        ''' <param name="v_szSize"> (I  )書き込みSize</param>
        ''' <remarks></remarks>
        '''======================================================================
        Public Sub AddSize(ByVal v_sKey As String, ByVal v_szSize As Size)
            Dim sSize As String = ""
            ' Same pattern as AddPoint: Size(640, 480) becomes "640,480".
            sSize = v_szSize.Width & "," & v_szSize.Height
            Call AddData(v_sKey, sSize)
        End Sub

        '''======================================================================
        ''' <summary>Point をファイルから取得する</summary>
        ''' <param name="v_sKey">   (I  )取得するKeyName</param>
        ''' <returns>Point</returns>
        ''' <remarks></remarks>
        '''======================================================================
        Public Function GetPoint(ByVal v_sKey As String) As Point
            ' A missing key gives "", which splits into a single empty piece, and converting that
            ' to Integer throws. A value without a comma throws when saPos(1) is read.
            Dim saPos() As String = GetChildVal(v_sKey).Split(","c)
            Return New Point(CType(saPos(0), Integer), _
                             CType(saPos(1), Integer))
        End Function

        '''======================================================================
        ''' <summary>Size をファイルから取得する</summary>
        ''' <param name="v_sKey"> (I  )取得するKeyName</param>
        ''' <returns>Size</returns>
        ''' <remarks></remarks>
        '''======================================================================
        Public Function GetSize(ByVal v_sKey As String) As Size
            ' Parsed the same way as GetPoint: "640,480" gives Size(640, 480), and a missing key
            ' throws.
            Dim saSize() As String = GetChildVal(v_sKey).Split(","c)
            Return New Size(CType(saSize(0), Integer), _
                            CType(saSize(1), Integer))
        End Function


        '''=========================================================
        ''' <summary>文字列リストのまま保存された内容を読み込む</summary>
        ''' <param name="v_lstStrList">(O  )読み込み結果</param>
        ''' <param name="v_sGrpKey">   (I  )文字列リストの名前</param>
        ''' <remarks>Listデータ保存された内容のリスト</remarks>
        '''=========================================================
        Public Sub AddStrListAsNodeAry(ByVal v_lstStrList As CList, ByVal v_sGrpKey As String)
            Dim i As Integer
            Dim sStr As String
            Dim ndArray As NodeArray
            ' Adds a keyed data array named v_sGrpKey, then copies each list entry into it as a
            ' "REC" item, in order, converting with CStr.
            ndArray = CType(AddDataArray(v_sGrpKey), NodeArray)
            For i = 0 To v_lstStrList.Count - 1
                sStr = CStr(v_lstStrList.Item(i))
                ndArray.AddData(sStr)
            Next i
        End Sub

        '''=========================================================
        ''' <summary>文字列Listとして保存された内容を読み込む</summary>
        ''' <param name="v_sGrpkey"   > (O  )文字列リストの名前</param>
        ''' <param name="v_lstStrList">(I  )読み込み結果</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub GetStrListFromNodeAry(ByVal v_sGrpkey As String, ByVal v_lstStrList As CList)
            Dim i As Integer
            Dim ndTree As NodeTree
            Dim ndData As NodeData
            Dim lst As CList

            ' Finds the array by key only, so it must have been added with a key, as AddDataArray
            ' does and as a loaded group parent does. Every item must be a data node, or the cast
            ' below throws.
            ndTree = CType(GetChild(v_sGrpkey), NodeTree)
            If Not IsNothing(ndTree) Then
                lst = ndTree.ChildNodes
                For i = 0 To lst.Count - 1
                    ndData = CType(lst.Item(i), NodeData)
                    ' Values are appended to the caller's list, which is not cleared first.
                    v_lstStrList.Add(ndData.Val, Nothing)
                Next i
            End If
        End Sub

        '''=========================================================
        ''' <summary>文字列配列のまま保存された内容を読み込む</summary>
        ''' <param name="v_sGrpKey" > (O  )文字列リストの名前</param>
        ''' <param name="v_saStrAry">(I  )読み込み結果</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub AddStrAryAsNodeAry(ByVal v_saStrAry() As String, ByVal v_sGrpKey As String)
            Dim ndArray As NodeArray

            ' The array is keyed by v_sGrpKey. An empty input writes nothing at save time, so
            ' after a reload GetStrAryFromNodeAry returns a zero-length array for that key.
            ndArray = CType(AddDataArray(v_sGrpKey), NodeArray)
            Call ndArray.AddStrAry(v_saStrAry)
        End Sub

        '''=========================================================
        ''' <summary>文字列配列のまま保存された内容を読み込む</summary>
        ''' <param name="v_sGrpkey">(O  )文字列リストの名前</param>
        ''' <returns>読み込み結果</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetStrAryFromNodeAry(ByVal v_sGrpkey As String) As String()
            Dim ndArray As NodeArray
            Dim saStr() As String
            Dim saDef() As String
            ' A zero-length array, returned when the key is missing.
            ReDim saDef(-1)

            ' The child under the key must be an array node; any other kind makes the cast throw.
            ndArray = CType(GetChild(v_sGrpkey), NodeArray)
            If Not IsNothing(ndArray) Then
                saStr = ndArray.GetValAsStrAry
            Else
                saStr = saDef
            End If
            Return saStr
        End Function

        '''=========================================================
        ''' <summary>文字列配列のまま保存された内容を読み込む</summary>
        ''' <returns>読み込み結果</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetValAsStrAry() As String()
            ' Fills one entry per child, in list order. Each child must be a data node or the cast
            ' throws, and with no children the result has length 0.
            Dim i As Integer
            Dim oEnum As CList
            Dim oNode As NodeData
            Dim saStr() As String
            ReDim saStr(-1)
            oEnum = Me.ChildNodes

            ' ReDim to Count - 1 sizes the array to exactly Count entries.
            ReDim saStr(oEnum.Count - 1)
            For i = 0 To oEnum.Count - 1
                oNode = CType(oEnum.Item(i), NodeData)
                saStr(i) = oNode.Val
            Next i
            Return saStr
        End Function

        '''=========================================================
        ''' <summary>文字列配列をカンマ区切り文字列で保存する</summary>
        ''' <param name="v_saStrAry">(I  )文字列配列</param>
        ''' <param name="v_sKey">    (I  )保存するKeyNm</param>
        ''' <param name="v_sDlmt">   (I  )デリミタ 空文字の場合 ","</param>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub AddStrAryAsCommaAry(ByVal v_saStrAry() As String, ByVal v_sKey As String, ByVal v_sDlmt As String)
            ' Joins the strings into a single data value: {"a", "b"} with delimiter "" gives
            ' "a,b". An empty input stores "", which is not written on save.
            Dim sWk As String, sDlmt As String

            If v_saStrAry.Length > 0 Then
                sDlmt = v_sDlmt
                If sDlmt.Length = 0 Then
                    sDlmt = ","
                End If
                sWk = Join(v_saStrAry, sDlmt)
                Call Me.AddData(v_sKey, sWk)
            Else
                Call Me.AddData(v_sKey, "")
            End If
        End Sub

        '''=========================================================
        ''' <summary>カンマ区切り文字列で保存された文字列を読み込む</summary>
        ''' <param name="v_skey"> (I  )カンマ区切り文字列キー</param>
        ''' <param name="v_sDlmt">(I  )デリミタ 空文字の場合 ","</param>
        ''' <returns>読み込み結果文字列　nothing=なし</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetStrAryFromCommaAry(ByVal v_skey As String, ByVal v_sDlmt As String) As String()
            ' The reverse of AddStrAryAsCommaAry, with the same default delimiter. A missing or
            ' empty value gives a zero-length array rather than one empty string.
            Dim sVal As String, sDlmt As String
            Dim saStr() As String

            sDlmt = v_sDlmt
            If sDlmt.Length = 0 Then
                sDlmt = ","
            End If
            ReDim saStr(-1)
            sVal = Me.GetChildVal(v_skey)
            If sVal.Length > 0 Then
                saStr = CCommon.SplitByStr(sVal, sDlmt)
            End If
            Return saStr
        End Function

        '''=========================================================
        ''' <summary>特定の属性値を取得</summary>
        ''' <param name="v_sNm">取得したい属性名称</param>
        ''' <returns>属性値　""=なし</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overridable Function GetChildVal(ByVal v_sNm As String) As String
            ' Keyed lookup, so only children added with their name as key are found. The found
            ' child is cast to NodeData, so a key that names a group or array throws instead of
            ' returning "".
            Dim nd As NodeData

            With m_lstChildNodes
                If .Contains(v_sNm) Then
                    nd = CType(.Item(v_sNm), NodeData)
                    Return nd.Val
                Else
                    Return ""
                End If
            End With
        End Function

        '''=========================================================
        ''' <summary>特定の属性値をBoolean型で取得</summary>
        ''' <param name="v_sNm">  (I  )取得したい属性名称</param>
        ''' <returns>属性値をBoolean型にしたもの</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetChildValAsBool(ByVal v_sNm As String) As Boolean
            ' Converts with Visual Basic rules: "True" or "False" in any letter case, or a number,
            ' where nonzero gives True. Other text throws, and a missing key gives False.
            Dim nd As NodeData

            With m_lstChildNodes
                If .Contains(v_sNm) Then
                    nd = CType(.Item(v_sNm), NodeData)
                    Return CType(nd.Val, Boolean)
                Else
                    Return False
                End If
            End With
        End Function

        '''=========================================================
        ''' <summary>子供オブジェクトの特定のオブジェクトを取得</summary>
        ''' <param name="v_sNm">取得したい属性名称</param>
        ''' <returns>属性値</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetChild(ByVal v_sNm As String) As Node
            ' Keyed lookup that returns a node of any kind, or Nothing when no child has that key.
            With m_lstChildNodes
                If .Contains(v_sNm) Then
                    Return CType(.Item(v_sNm), Node)
                Else
                    Return Nothing
                End If
            End With
        End Function

        '''=============================================================================
        ''' <summary>子供オブジェクトから指定の名前を含むもの最初の一個を返す</summary>
        ''' <param name="v_sPartialNm"> (I  )取得したい子供のnodeNm</param>
        ''' <returns>合致する１つのNodeオブジェクト また無ければ空</returns>
        ''' <remarks></remarks>
        '''=============================================================================
        Public Function GetChildByPartialNm(ByVal v_sPartialNm As String) As Node
            ' Walks the children in order and returns the first whose name contains the text, so
            ' "Pos" matches "WinPos". An empty text matches the first child.
            Dim i As Integer
            Dim Node As Node

            With m_lstChildNodes
                For i = 0 To .Count - 1
                    Node = CType(.Item(i), Node)
                    If Node.Nm.IndexOf(v_sPartialNm) >= 0 Then Return Node
                Next i
            End With
            Return Nothing
        End Function

        '''=========================================================
        ''' <summary>チャイルドノードに見つかるか</summary>
        ''' <param name="v_sNm">チャイルドノードの名前</param>
        ''' <returns>True=見つかった, False=見つからなかった</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Overridable Overloads Function ChildExists(ByVal v_sNm As String) As Boolean
            ' Checks keys only. NodeArray overrides this with a name scan, because most of its
            ' items carry no key.
            Return m_lstChildNodes.Contains(v_sNm)
        End Function

        '''=========================================================
        ''' <summary>子供オブジェクトの特定のオブジェクトを取得</summary>
        ''' <param name="v_sKey">Key値名称</param>
        ''' <param name="v_sVal">値</param>
        ''' <returns>該当するが子供オブジェクト</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function GetChildByKey(ByVal v_sKey As String, ByVal v_sVal As String) As Node
            ' Returns the first child whose data child v_sKey equals v_sVal. Each child is cast to
            ' NodeGroup, so a data or array child in the list makes this throw.
            Dim i As Integer
            Dim ndGrp As NodeGroup

            With m_lstChildNodes
                For i = 0 To .Count - 1
                    ndGrp = CType(.Item(i), NodeGroup)
                    If ndGrp.GetChildVal(v_sKey) = v_sVal Then
                        Return ndGrp
                    End If
                Next i
                ' Nothing when no child matches.
                Return Nothing
            End With
        End Function

        '''=========================================================
        ''' <summary>コンテンツを保持しているか確認</summary>
        ''' <returns>True:保持している, False:保持していない</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Protected Overrides Function pHasConts() As Boolean
            '子供がなければ「コンテンツなし」とする
            If ChildNodes.Count = 0 Then Return False
            ' A tree counts as having contents once it has any child, even if none of its children
            ' renders. A group holding only an empty data node writes <G></G>, which loads back as
            ' a data node with Val "".
            Return True
        End Function

        '''=========================================================
        ''' <summary>内部データをxmlフォーマットに変換</summary>
        ''' <param name="v_oBuff">(IO )変換データ</param>
        '''=========================================================
        Protected Overrides Sub pMakeXmlInnerTab(ByVal v_oBuff As CStrBuff)
            Dim i As Integer
            Dim nd As Node

            ' Children render in list order, each through its own MakeXmlTab, so nested trees
            ' recurse.
            With ChildNodes
                For i = 0 To .Count - 1
                    nd = CType(.Item(i), Node)
                    nd.MakeXmlTab(v_oBuff)
                Next i
            End With
        End Sub

        '''=========================================================
        ''' <summary>デバッグ用 内容文字列取得</summary>
        ''' <returns>内容文字列</returns>
        '''=========================================================
        Public Overrides Function DbgGetConts() As String
            ' Builds a "[Name]" header, then each child's debug text on its own line, indented by
            ' one tab through CSrchRep.AddIndent.
            Dim i As Integer
            Dim sConts As String = ""
            Dim ndNode As Node
            With ChildNodes
                For i = 0 To .Count - 1
                    ndNode = CType(.Item(i), Node)
                    sConts &= ndNode.DbgGetConts() & vbCrLf
                Next i
            End With
            Return "[" & Nm & "]" & vbCrLf & CSrchRep.AddIndent(sConts, vbTab)
        End Function

        '''=========================================================
        ''' <summary>コンストラクタ</summary>
        ''' <remarks></remarks>
        '''=========================================================
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Like the parameterless constructor, this leaves the kind at its default, Data (0); the
        ''' derived classes set their own kind.
        ''' </summary>
        Public Sub New(ByVal v_sNm As String)
            m_sNm = v_sNm
        End Sub
    End Class

    '''=========================================================
    ''' <summary>Node クラス(基底クラス, Abstract)</summary>
    '''=========================================================
    Public MustInherit Class Node

        '''============================================================
        ''' <summary>データ構造(コンテンツの種類)</summary>
        ''' <remarks>
        '''  Data, Array, Group種類定義
        ''' </remarks>
        '''============================================================
        Public Enum Kind
            ''' <summary>
            ''' These numbers are what the old-format nodekind attribute holds. 0 is also the kind
            ''' of any node whose constructor sets none.
            ''' </summary>
            Data = 0
            Group = 1
            List = 2
        End Enum

        '===============================================================================
        ' クラス変数
        '===============================================================================

        ''' <summary>ノード名称(文字列)</summary>
        Protected m_sNm As String = ""
        ''' <summary>親ノード</summary>
        Protected m_ndParent As Node = Nothing
        ''' <summary>ノード種別</summary>
        Protected m_eNodeKind As Node.Kind

        ''' <summary>属性のList(XMLファイルから読み込んだ内容から参照)</summary>
        Private m_xmlAttrList As Xml.XmlAttributeCollection
        ''' <summary>書き込み用属性(セットしたものが書き込まれる)のList　ref(AddAttr)</summary>
        Private m_lstAddAttrList As CList = New CList()

        '''============================================================
        ''' <summary>プロパティ設定定義</summary>
        ''' <remarks>名称プロパティ</remarks>
        '''============================================================
        Public Property Nm() As String
            Get
                Return m_sNm
            End Get
            Set(ByVal Value As String)
                ' An empty or whitespace name makes MakeXmlTab skip this node and its whole
                ' subtree when saving.
                m_sNm = Value
            End Set
        End Property

        '''============================================================
        ''' <summary>プロパティ設定定義</summary>
        ''' <remarks>親ノードを返す</remarks>
        '''============================================================
        Public Property Parent() As Node
            Get
                Return m_ndParent
            End Get
            Set(ByVal Value As Node)
                m_ndParent = Value
            End Set
        End Property

        '''=========================================================
        ''' <summary>読み込み専用プロパティ：ノード種別</summary>
        '''=========================================================
        Public ReadOnly Property NodeKind() As Kind
            Get
                ' Read-only; set only by constructors.
                Return m_eNodeKind
            End Get
        End Property

        '''=========================================================
        ''' <summary>プロパティ：ノード属性リスト</summary>
        '''=========================================================
        Public Property XmlAttrList() As Xml.XmlAttributeCollection
            Get
                Return m_xmlAttrList
            End Get
            Set(ByVal value As Xml.XmlAttributeCollection)
                m_xmlAttrList = value
            End Set
        End Property

        '''=========================================================
        ''' <summary>属性のList(書き込み用)</summary>
        '''=========================================================
        Public ReadOnly Property AddAttrList() As CList
            Get
                ' The attributes written on save come from this list alone, in the order they were
                ' added.
                Return m_lstAddAttrList
            End Get
        End Property

        '''=========================================================
        ''' <summary>属性値を取得</summary>
        ''' <param name="v_sNm">  (I  )取得する属性の名前</param>
        ''' <returns>属性値　""＝なし</returns>
        '''=========================================================
        Public Function GetAttr(ByVal v_sNm As String) As String
            Dim xmlAtr As Xml.XmlAttribute

            ' XmlAttrList is set only by the loaders. For a node built in code it is Nothing and
            ' "" is returned. Attributes added with AddAttr are not seen here.
            If m_xmlAttrList Is Nothing Then Return ""
            ' GetNamedItem matches the full attribute name, for example "dtnm".
            xmlAtr = CType(m_xmlAttrList.GetNamedItem(v_sNm), Xml.XmlAttribute)
            If IsNothing(xmlAtr) Then
                GetAttr = ""
            Else
                GetAttr = xmlAtr.InnerText
            End If
        End Function

        '''=========================================================
        ''' <summary>属性追加</summary>
        ''' <param name="v_sNm">  (I  )追加する属性の名前</param>
        ''' <param name="v_sVal"> (I  )追加する属性値</param>
        '''=========================================================
        Public Sub AddAttr(ByVal v_sNm As String, ByVal v_sVal As String)
            ' Each call appends one Attr pair, which pStartTag renders into the start tag when the
            ' node is saved.
            Dim oAttr As New Attr

            oAttr.Nm = v_sNm
            oAttr.Val = v_sVal
            m_lstAddAttrList.Add(oAttr, Nothing)
        End Sub

        '''=========================================================
        ''' <summary>内部データをxmlフォーマットに変換</summary>
        ''' <param name="v_oBuff">(IO )変換データ</param>
        '''=========================================================
        Public Sub MakeXmlTab(ByVal v_oBuff As CStrBuff)
            ' A node with an empty or whitespace name writes nothing, and neither do its children,
            ' because rendering recurses from inside this call.
            If Nm.Trim().Length = 0 Then Exit Sub
            ' Nodes without contents, as decided by pHasConts, write no tags at all, so they are
            ' missing from the file rather than written as empty elements.
            If pHasConts() Then
                ' The start tag, contents and end tag are appended in this order to one buffer
                ' shared by the whole tree.
                pStartTag(v_oBuff)
                pMakeXmlInnerTab(v_oBuff)
                pEndTag(v_oBuff)
            End If
        End Sub

        '''=========================================================
        ''' <summary>内容中の＆などをxml用文字に変換する</summary>
        ''' <param name="v_sValue">変換する文字列</param>
        ''' <returns>変換された文字列</returns>
        ''' <remarks></remarks>
        '''=========================================================
        Public Function ReplaceXmlSp(ByVal v_sValue As String) As String
            ' Fast path: text containing none of the five special characters is returned
            ' unchanged.
            If v_sValue.IndexOfAny(CType("&""'<>", Char())) < 0 Then
                Return v_sValue
            Else
                ' The '&' is replaced first so the '&' of the entities added after it is not
                ' escaped again. "a<b" becomes "a&lt;b"; replacing '&' last would give
                ' "a&amp;lt;b".
                Return v_sValue.Replace("&", "&amp;").Replace("""", "&quot;").Replace("'", "&apos;").Replace("<", "&lt;").Replace(">", "&gt;")
            End If
        End Function

        '''=========================================================
        ''' <summary>コンテンツを保持しているか確認</summary>
        ''' <returns>True:保持している, False:保持していない</returns>
        '''=========================================================
        Protected Overridable Function pHasConts() As Boolean
            ' Base default: a bare Node has nothing to write. NodeData and NodeTree override this.
            Return False
        End Function

        '''=========================================================
        ''' <summary>内部データをxmlフォーマットに変換</summary>
        ''' <param name="v_oBuff">(IO )変換データ</param>
        '''=========================================================
        Protected Overridable Sub pMakeXmlInnerTab(ByVal v_oBuff As CStrBuff)
        End Sub

        '''=========================================================
        ''' <summary>開始タグ生成</summary>
        ''' <param name="v_oBuff">(IO )生成データ</param>
        '''=========================================================
        Protected Overridable Sub pStartTag(ByVal v_oBuff As CStrBuff)
            ' Only attributes added through AddAttr are written. Attributes read from the file
            ' stay in XmlAttrList and are left out, so a file loaded in the old format loses its
            ' nodekind, arykind and dtnm attributes on save.
            v_oBuff.Append("<" & Nm & pGetAttrListFmt(AddAttrList) & ">")
        End Sub

        '''=========================================================
        ''' <summary>終了タグ生成</summary>
        ''' <param name="v_oBuff">(IO )生成データ</param>
        '''=========================================================
        Protected Sub pEndTag(ByVal v_oBuff As CStrBuff)
            ' The same empty-name guard as in MakeXmlTab.
            If Nm.Trim().Length = 0 Then Exit Sub
            ' AppendLine puts a line break after each end tag but none after the start tag, so a
            ' data node renders as <Nm>value</Nm> on one line.
            v_oBuff.AppendLine("</" & Nm & ">")
        End Sub

        '''=========================================================
        ''' <summary>属性の Xmlフォーマットを返す</summary>
        ''' <param name="v_sNm">(I  )属性名称</param>
        ''' <param name="v_sVal">(I  )属性値</param>
        ''' <returns>Xmlフォーマット文字列</returns>
        '''=========================================================
        Protected Function pGetAttrFmt(ByVal v_sNm As String, ByVal v_sVal As String) As String
            ' The name is not escaped; the value is. AddAttr("id", "3") gives ' id = "3" ', so the tag
            ' reads <Item id = "3" >; spaces around '=' are valid XML.
            Return " " & v_sNm & " = """ & If(v_sVal Is Nothing, "", ReplaceXmlSp(v_sVal)) & """ "
        End Function

        '''=========================================================
        ''' <summary>複数の属性の Xmlフォーマットを返す</summary>
        ''' <param name="v_lstAttrList">(I  )属性 List</param>
        ''' <returns>結果xmlフォーマット文字列</returns>
        '''=========================================================
        Protected Function pGetAttrListFmt(ByVal v_lstAttrList As CList) As String
            ' Concatenates pGetAttrFmt for each Attr in list order; each piece starts and ends
            ' with a space.
            Dim i As Integer
            Dim oAttr As Attr

            With v_lstAttrList
                ' An empty list gives "", so the tag is just <Nm>.
                If .Count = 0 Then Return ""
                Dim oBuff As New CStrBuff()
                For i = 0 To .Count - 1
                    oAttr = CType(.Item(i), Attr)
                    oBuff.Append(pGetAttrFmt(oAttr.Nm, oAttr.Val))
                Next
                Return oBuff.ToString()
            End With
        End Function

        '''=========================================================
        ''' <summary>デバッグ用 内容をダンプする</summary>
        '''=========================================================
        Public Sub DbgDumpContents()
        End Sub

        '''=========================================================
        ''' <summary>デバッグ用 内容文字列取得</summary>
        ''' <returns>内容文字列</returns>
        '''=========================================================
        Public Overridable Function DbgGetConts() As String
            ' The base debug text is empty; NodeData and NodeTree override it.
            Return ""
        End Function

        ''' <summary>
        ''' Protected, so only derived classes can construct nodes.
        ''' </summary>
        Protected Sub New()
        End Sub
    End Class


    '''=========================================================
    ''' <summary>属性の名前と値をセットにして保持するクラス</summary>
    '''=========================================================
    Private Class Attr
        ''' <summary>
        ''' A plain name and value pair, stored by AddAttr and read back by pGetAttrListFmt.
        ''' </summary>
        Public Nm As String
        Public Val As String
    End Class

End Class
