' Abstract base for positioned figures (areas or lines) in the model. It holds the displayed
' block, a linked data element, the parent area, extra text, the stacking order and an optional
' edit rectangle. SetInfoToNode and GetInfoByNode move these through XML node groups. On load,
' references come back only as keys: the link as a string and the parent area as a placeholder
' CRect carrying just its Key. List-level code such as CRectList.SetPosDataLink later swaps those
' placeholders for the real objects. Subclasses fill in the overridable hooks for moving, drawing
' and link setup.
Option Strict On

Imports System.Drawing
Imports Util

Namespace Mdl.Pos
Partial Public MustInherit Class CFigure
  Inherits CSubElm

  '************************************************************************************************
  '* 機能:
  '*     位置情報の処理を行うクラス
  '************************************************************************************************

#Region "メンバー変数の定義"
  ''' <summary>
  ''' Trace logger, written to only by Copy.
  ''' </summary>
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Pos.Rec")  '不具合解析ログ用

  ''' <summary>
  ''' Protected so subclasses can set it; nothing in this class assigns it.
  ''' </summary>
  Protected m_ePosKind As EPosKind        '位置(領域 or 線)の種類

  Private m_oDispItem As Object           '表示するブロック
  ''' <summary>
  ''' When set, LinkDataKey and SetInfoToNode use this element's Key instead of m_sLinkDataKey.
  ''' </summary>
  Private m_recLinkData As CBaseElm = Nothing 'リンク機能で連結した線、領域情報
  ''' <summary>
  ''' After GetInfoByNode this is a placeholder CRect that carries only a Key, until the owning list
  ''' resolves it to the real area.
  ''' </summary>
  Private m_recParentPosArea As CRect     '親領域情報
  Private m_sSubInfo As String = ""       '追加情報(自社処理用で折り返し情報などに使用する)
  ''' <summary>
  ''' -1 means unset; SetInfoToNode writes ZORDER only when the value is 0 or more.
  ''' </summary>
  Private m_iZOrder As Integer = -1       '表示重なり順
  Private m_rctEditArea As Rectangle      '編集領域
  ''' <summary>
  ''' Defaults to True for new objects, but GetInfoByNode sets it False when EDIT_AREA_IS_MAX is
  ''' absent, matching SetInfoToNode, which writes the tag only when True.
  ''' </summary>
  Private m_bEditAreaIsMaxized As Boolean = True '編集領域が親領域にフィットしているか


    ''' <summary>
    ''' Link key read from LINK_DATA; it stands in for the link while m_recLinkData is Nothing.
    ''' </summary>
    Private m_sLinkDataKey As String = ""

  ''' <summary>
  ''' When True, SetInfoToNode writes no LINK_DATA entry.
  ''' </summary>
  Private m_bNoLinkKeyOutput As Boolean = False 'trueの場合ノード情報にリンク情報を出力しない
#End Region

#Region "プロパティ定義"
#Region "readonly"
  ''' <summary>
  ''' 位置(領域 or 線)の種類
  ''' </summary>
  Public ReadOnly Property PosKind() As EPosKind
    Get
      Return m_ePosKind
    End Get
  End Property

  ''' <summary>管理情報(Rec)が表示する平面要素</summary>
  Public Property DispItem() As Object
    Get
      Return m_oDispItem
    End Get
    Set(ByVal v_oVal As Object)
      m_oDispItem = v_oVal
    End Set
  End Property
  ''' <summary>
  ''' DirectCast returns Nothing when no block is set and throws if DispItem holds anything other
  ''' than a BoxView.CElm; ReflectToDispObj goes through this accessor.
  ''' </summary>
  Public Property DispItemAsChrt() As BoxView.CElm
    Get
      Return DirectCast(m_oDispItem, BoxView.CElm)
    End Get
    Set(ByVal v_oVal As BoxView.CElm)
      m_oDispItem = v_oVal
    End Set
  End Property

  ''' <summary>リンク情報</summary>
  Public Property LinkData() As CBaseElm
    Get
      Return m_recLinkData
    End Get
    Set(ByVal v_modl As CBaseElm)
      m_recLinkData = v_modl
    End Set
  End Property

  ''' <summary>表示重なり順 0が一番上</summary>
  Public Property ZOrder() As Integer
    Get
      Return m_iZOrder
    End Get
    Set(ByVal v_iVal As Integer)
      m_iZOrder = v_iVal
    End Set
  End Property


  ''' <summary>編集領域</summary>
  Public Property EditArea() As Rectangle
    Get
      Return m_rctEditArea
    End Get
    Set(ByVal v_rctArea As Rectangle)
      m_rctEditArea = v_rctArea
    End Set
  End Property

  ''' <summary>
  ''' 編集領域が親領域にフィットしているか
  ''' </summary>
  Public Property EditAreaIsMaxized() As Boolean
    Get
      Return m_bEditAreaIsMaxized
    End Get
    Set(ByVal v_bVal As Boolean)
      m_bEditAreaIsMaxized = v_bVal
    End Set
  End Property

  ''' <summary>
  ''' 編集領域を持つか
  ''' </summary>
  Public ReadOnly Property HasEditArea() As Boolean
    Get
      Dim l_sizArea As Size = m_rctEditArea.Size

      ' A zero width or height means no edit area; for example 100x0 gives 0 and returns False.
      If l_sizArea.Width * l_sizArea.Height = 0 Then
        Return False  '無し
      Else
        Return True  '有り
      End If
    End Get
  End Property
#End Region

#Region "readOnly"
  ''' <summary>
  ''' リンク先情報のキー
  ''' </summary>
  Public ReadOnly Property LinkDataKey() As String
    Get
      ' Prefers the resolved link's key, falling back to the key loaded from XML when no object is
      ' attached.
      If IsNothing(m_recLinkData) Then
        Return m_sLinkDataKey
      Else
        Return m_recLinkData.Key
      End If
    End Get
  End Property

  ''' <summary>親領域へのリンク</summary>
  Public Property ParentPosArea() As CRect
    Get
      Return m_recParentPosArea
    End Get
    Set(ByVal v_rec As CRect)
      m_recParentPosArea = v_rec
    End Set
  End Property

  ''' <summary>追加情報</summary>
  Public Property SubInfo() As String
    Get
      Return m_sSubInfo
    End Get
    Set(ByVal v_sVal As String)
      m_sSubInfo = v_sVal
    End Set
  End Property

  Public Overrides ReadOnly Property TitleIsInvalid() As Boolean
    Get
      ' Figures always report their title as invalid, overriding the base.
      Return True
    End Get
  End Property

  ''' <summary>位置</summary>
  Public Overridable ReadOnly Property Location() As System.Drawing.Point
    Get
      ' The base figure reports the origin; subclasses that have a real position override this,
      ' and CalcPosDiff depends on it.
      Return New System.Drawing.Point(0, 0)
    End Get
  End Property

#End Region
#End Region

#Region "メソッド定義"
#Region "位置移動"
  Public Overridable Sub MoveTo(ByVal v_pntPos As System.Drawing.Point)
    '派生クラスで各自に合った処理を記述
  End Sub

  ''' <summary>
  ''' 位置の差を返す
  ''' </summary>
  ''' <param name="v_pntPos">比較する位置</param>
  ''' <returns>指定した位置-自分の位置</returns>
  ''' <remarks></remarks>
  Public Function CalcPosDiff(ByVal v_pntPos As System.Drawing.Point) As System.Drawing.Point
    Dim l_pntLoc As System.Drawing.Point = Location

    ' Point minus Size gives v_pntPos - Location; for example (15,25) against a location of
    ' (10,20) gives (5,5).
    Return v_pntPos - CType(l_pntLoc, Size)
  End Function
#End Region

#Region "CopyとCutLinkをまとめる予定"
  Public Overridable Sub CutLink()
    ' Detaches both the parent area and the base-class ParentRec; overrides add their own
    ' unlinking.
    ParentPosArea = Nothing
    ParentRec = Nothing
    '派生クラスで各自に合った処理を記述
  End Sub


#End Region

#Region "描画アイテム作成"
  Public Overridable Sub InitDispObj()
    '派生クラスで各自に合った処理を記述
  End Sub
#End Region

#Region "平面描画への値反映"
  ''' <summary>
  ''' データの情報を表示オブジェクトに反映する
  ''' </summary>
  ''' <remarks>
  ''' メンバ:なし
  ''' もし、定型文字情報(ツールチップなど)が設定されていない場合は動的に生成する
  ''' </remarks>
  Public Overridable Sub ReflectToDispObj()

    '見た目を反映(データ名とか、ツールチップないし。紐づけられているデータから生成するものを中心に反映)
    With DispItemAsChrt
      ' The tooltip comes from the linked element's formatted description when a link exists,
      ' otherwise from this figure's own.
      If Not IsNothing(LinkData) Then '紐付いている情報が存在する場合
        .ToolTipText = LinkData.MakeFormatedDscn
      Else
        .ToolTipText = MakeFormatedDscn()
      End If
    End With
  End Sub
#End Region

#Region "領域データのコピー"
  Public Overridable Function CreateMovedCopy( _
                ByVal v_pntPos As System.Drawing.Point) As CFigure

    ' The clone keeps all copied fields, then CutLinkByItself clears its parent references so the
    ' copy does not point into the original's hierarchy; the base version does not apply v_pntPos.
    Dim l_recNew As CFigure = DirectCast(Clone, CFigure)

    l_recNew.CutLinkByItself()

    Return l_recNew
  End Function

  ''' <summary>
  ''' リンク情報を自身のもの以外すべて削除する
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub CutLinkByItself()
    '派生クラスで各自に合った処理を記述
    ParentPosArea = Nothing
    ParentRec = Nothing
  End Sub

#End Region

#Region "領域内に存在するか"
  ''' <summary>
  ''' 指定した領域内に自分があるかどうかチェック
  ''' </summary>
  ''' <param name="v_recPos">チェック対象のPOS</param>
  ''' <returns>有ればTrue</returns>
  ''' <remarks>メンバは変更しない</remarks>
  Public Function ChkPosExistInParent(ByVal v_recPos As CFigure) As Boolean
    Dim l_recPos As CFigure = Me

    ' Walks up the ParentPosArea chain starting from this figure, so it returns True if v_recPos
    ' is this figure or any ancestor; the loop ends only on a Nothing parent, so the chain must
    ' not form a cycle.
    While Not IsNothing(l_recPos)
      If l_recPos.Equals(v_recPos) Then
        Return True
      End If
      l_recPos = l_recPos.ParentPosArea
    End While

    Return False
  End Function
#End Region

    Public Overridable Function ChkLinkBlock(ByVal v_acsChkRecList As CNodeList) As Boolean
        ' The base implementation always reports no linked block.
        Return False
    End Function

    Public Overridable Function RemoveNoLinkPos() As Boolean

    End Function

#Region "データの出力"

  ''' <summary>
  ''' 自身が保持する情報をRecord毎にpbm情報ビューに出力する
  ''' </summary>
  ''' <param name="v_ndGroup">出力を行うNode情報</param>
  ''' <remarks>
  ''' - 出力を行う場合、v_ndGroup に書き込む
  ''' - 派生クラスの出力対象を追加する場合、本メソッドをオーバーロードし、
  '''   基底クラスのメソッドをコールした後、追加する
  ''' </remarks>
  Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
    With v_ndGroup
      ' Base-class data is written first; overrides are expected to call this and then append
      ' their own entries.
      MyBase.SetInfoToNode(v_ndGroup)

      If Not m_bNoLinkKeyOutput Then
        'リンク情報出力
        If IsNothing(m_recLinkData) AndAlso m_sLinkDataKey <> "" Then
          .AddData("LINK_DATA", m_sLinkDataKey)
        Else
          pSetInfoToXmlNodeAsKey(v_ndGroup, m_recLinkData, "LINK_DATA")
        End If
      End If

    ' The parent area is stored by key only, and GetInfoByNode rebuilds it as a key-only
    ' placeholder.
    pSetInfoToXmlNodeAsKey(v_ndGroup, m_recParentPosArea, "PARENT_POS_AREA")
      .AddData("SUBINFO", m_sSubInfo)

      '表示順があれば情報入力
      If m_iZOrder >= 0 Then .AddData("ZORDER", CStr(m_iZOrder))

      '編集領域がもてる場合
      If HasEditArea Then pSetRectInfoToXml(v_ndGroup, "EDIT_AREA", m_rctEditArea)
      ' Written only when True, since the loader treats a missing tag as False.
      If m_bEditAreaIsMaxized Then .AddData("EDIT_AREA_IS_MAX", CStr(m_bEditAreaIsMaxized))


    End With
  End Sub

  ''' <summary>
  ''' 自身が保持する情報をRecord毎にpbm情報ビューに出力する
  ''' </summary>
  ''' <param name="v_ndGroup">出力を行うNode情報</param>
  ''' <remarks>
  ''' - 出力を行う場合、v_ndGroup に書き込む
  ''' - 派生クラスの出力対象を追加する場合、本メソッドをオーバーロードし、
  '''   基底クラスのメソッドをコールした後、追加する
  ''' </remarks>
  Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
    With v_ndGroup
      MyBase.GetInfoByNode(v_ndGroup)

      'nullの場合は無視
      If IsNothing(v_ndGroup.GetChild("LINK_DATA")) = False Then
        ' LINK_DATA is read only when it is a data node; otherwise m_sLinkDataKey keeps its
        ' previous value.
        If .GetChild("LINK_DATA").NodeKind = Util.CXml.Node.Kind.Data Then
          m_sLinkDataKey = .GetChildVal("LINK_DATA")
        End If
      End If
      'データ取得
      m_recParentPosArea = DirectCast(CRect.GetNewRec, CRect)
      m_recParentPosArea.Key = .GetChildVal("PARENT_POS_AREA")

      m_sSubInfo = v_ndGroup.GetChildVal("SUBINFO")

      'zオーダーが設定されていた場合
      If .ChildExists("ZORDER") Then m_iZOrder = CInt(.GetChildVal("ZORDER"))

      '編集領域がある場合
      If .ChildExists("EDIT_AREA") Then
        m_rctEditArea = pGetRectInfoFromXml(v_ndGroup, "EDIT_AREA")
      End If
      If .ChildExists("EDIT_AREA_IS_MAX") Then
        ' Missing tag means False, the reverse of the field's default for new objects.
        m_bEditAreaIsMaxized = CBool(.GetChildVal("EDIT_AREA_IS_MAX"))
      Else
        m_bEditAreaIsMaxized = False
      End If
    End With
  End Sub
#End Region

#Region "リンク情報設定"
  ''' <summary>
  ''' リンク情報を取得・設定する
  ''' </summary>
  Public Overrides Sub SetMdlLink()

  End Sub
#End Region

#Region "他のクラスとの比較"
  ''' <summary>
  ''' 2つの平面要素の差異を判断する
  ''' </summary>
  ''' <param name="v_mdlData">比較対象クラス</param>
  ''' <returns>有(T)、無(F)</returns>
  ''' <remarks>
  ''' メンバ:なし
  ''' </remarks>
  Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
    ' Only the base data, SubInfo and the link's key/name are compared; ZOrder, EditArea and the
    ' parent area do not count as differences.
    If MyBase.HasDiff(v_mdlData) = True Then
      Return True
    End If

    ' DirectCast throws if v_mdlData is not a CFigure.
    With DirectCast(v_mdlData, CFigure)
      If SubInfo <> .SubInfo Then
        Return True
      Else
        'ラインの始終に存在する参照の比較
        If Not pMdlEqualChkKeyNm(LinkData, .LinkData) Then
          Return True
        End If
      End If
    End With

    Return False  '一致
  End Function
#End Region

#Region "クローンデータのコピー"
  Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

    MyBase.Copy(v_mdlData)

    ' Data flows from this object into v_mdlData; the link, display block and parent area are
    ' shared object references, not duplicates.
    With DirectCast(v_mdlData, CFigure)
      'リンク先情報
      .m_recLinkData = m_recLinkData
      .m_sLinkDataKey = m_sLinkDataKey
      .m_oDispItem = m_oDispItem
      .m_recParentPosArea = m_recParentPosArea
      .m_sSubInfo = m_sSubInfo
      .m_iZOrder = m_iZOrder
      .m_rctEditArea = m_rctEditArea
      .m_bEditAreaIsMaxized = m_bEditAreaIsMaxized
    End With

    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
  End Sub
#End Region

#Region "基本関数"
#Region "位置情報の関連付け"
  Public Overridable Sub ApplyPosLink()

  End Sub
#End Region

#Region "クローンデータのコピー元とのリンク"
  Public Overrides Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
    MyBase.SetCloneDataLink(v_bReverse)

    ' Re-points the parent area to its counterpart on the other side of the clone relation, in the
    ' direction chosen by v_bReverse.
    m_recParentPosArea = DirectCast(GetCloneLink(m_recParentPosArea, v_bReverse), CRect)
  End Sub
#End Region

#Region "ローカルユーティリティ"
  ''' <summary>
  ''' RectAreaオブジェクトの情報をXmlNodeに設定
  ''' </summary>
  ''' <param name="v_ndGroup">出力先ノード情報</param>
  ''' <param name="v_sKey">キー名称</param>
  ''' <param name="v_rctRectArea">出力元データ</param>
  ''' <remarks></remarks>
  Protected Sub pSetRectInfoToXml(ByVal v_ndGroup As Util.CXml.NodeTree, _
                                  ByVal v_sKey As String, _
                                  ByVal v_rctRectArea As Rectangle)
    Dim l_sVal As String = ""
    With v_rctRectArea
      ' Produces "X,Y,W,H"; for example Rectangle(10,20,30,40) becomes "10,20,30,40", which
      ' pGetRectInfoFromXml parses back.
      l_sVal = CStr(v_rctRectArea.X) & "," & _
               CStr(v_rctRectArea.Y) & "," & _
               CStr(v_rctRectArea.Width) & "," & _
               CStr(v_rctRectArea.Height)
    End With
    v_ndGroup.AddData(v_sKey, l_sVal)
  End Sub

  ''' <summary>
  ''' Rectangleデータ取得
  ''' </summary>
  ''' <param name="v_ndGroup"></param>
  ''' <param name="v_sKey"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Function pGetRectInfoFromXml(ByVal v_ndGroup As Util.CXml.NodeTree, _
                                         ByVal v_sKey As String) As Rectangle
    Dim l_cData As String() = v_ndGroup.GetChildVal(v_sKey).Split(","c)
    Dim l_rctRectArea As New Rectangle


    ' Any value that does not split into exactly four parts yields an empty rectangle, e.g.
    ' "1,2,3" gives 0,0,0,0 and so HasEditArea is False; CInt throws on non-numeric parts.
    If l_cData.Length = 4 Then
      l_rctRectArea.X = CInt(l_cData(0))
      l_rctRectArea.Y = CInt(l_cData(1))
      l_rctRectArea.Width = CInt(l_cData(2))
      l_rctRectArea.Height = CInt(l_cData(3))
    End If

    Return l_rctRectArea
  End Function

#End Region

#End Region


#Region "ローカルユーティリティ"
  ''' <summary>
  ''' Creation sequence number shown by DbgGetDefInfo; it is not assigned in this class.
  ''' </summary>
  Friend m_iDbgIdx As Integer = 0  '矩形生成順序番号


  Friend Function DbgGetDefInfo() As String
    Dim l_sInfo As String = ""
    Dim l_recLink As CBaseElm = LinkData

    ' Produces text such as "[(3)key:title]", using the linked element's key and title when a link
    ' exists, otherwise this figure's own.
    l_sInfo &= "[(" & CStr(m_iDbgIdx) & ")"
    If Not IsNothing(l_recLink) Then
      l_sInfo &= l_recLink.Key & ":" & l_recLink.Title
    Else
      l_sInfo &= Me.Key & ":" & Me.Title
    End If

    l_sInfo &= "]"

    Return l_sInfo
  End Function
#End Region

#End Region

#Region "定義ファイル"
  Public Enum EPosKind As Integer
    AREA = 0
    DIR = 1
  End Enum

#End Region

End Class

End Namespace
