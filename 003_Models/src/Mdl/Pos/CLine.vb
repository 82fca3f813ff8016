' Models a connector line between two position rectangles (CRect) as an array of Point control
' points, optional start and end rects, a memo rectangle and a routing kind. Geometry is always
' derived from the points: CalcArea gives their bounding box, and MoveTo and CreateMovedCopy shift
' every point and the memo by the offset from that box's top-left corner. Linking keeps both sides
' in step: a line registered in a start rect's PosDirOutList or an end rect's PosDirInList is
' removed from that list again by the cut and delete methods. SetInfoToNode and GetInfoByNode
' store the points as two comma-separated coordinate lists, and InitDispObj and ReflectToDispObj
' push the model into its BoxView.CElmLine display item.
Option Explicit On 

Imports System.ComponentModel
Imports System.Drawing

Imports Util

Namespace Mdl.Pos
    ''' <summary>
    ''' 2つの位置情報を結ぶライン
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLine
        Inherits CFigure

        ''' <summary>
        ''' The logger writes TRACE_IN/TRACE_OUT dumps around UpdatePos, SetInfoToNode,
        ''' GetInfoByNode and Copy.
        ''' </summary>
        Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Pos.Dir.Rec")

        ''' <summary>既定のラインの描画モード</summary>
        Private Shared ms_DefLineMode As BoxView.CElmLine.ECurveMode = BoxView.CElmLine.ECurveMode.StraightLine

        ''' <summary>既定のラインの描画モード</summary>
        Public Shared Property DefLineMode() As BoxView.CElmLine.ECurveMode
            Get
                Return ms_DefLineMode
            End Get
            Set(ByVal value As BoxView.CElmLine.ECurveMode)
                ms_DefLineMode = value
            End Set
        End Property

        ''' <summary>管理ポイント配列</summary>
        Private m_poaPoint() As Point

        ''' <summary>始点の位置情報</summary>
        Private m_recPosAreaFrom As CRect = Nothing

        ''' <summary>終点の位置情報</summary>
        Private m_recPosAreaTo As CRect = Nothing

        ''' <summary>ライン上にメモ定義が配置されるとき True</summary>
        Private m_bHasMemoAnyPos As Boolean = False

        ''' <summary>ライン上に配置される位置</summary>
        Private m_rctMemoPos As Rectangle = Nothing

        ''' <summary>ラインの取り回し</summary>
        Private m_eLineKind As Mdl.Pos.CLine.ELineKind = CLine.ELineKind.DEF

        ''' <summary>一時保持オブジェクト</summary>
        Private m_oTmpCmb As Object


        ''' <summary>
        ''' ライン描画の一つの種別
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ELineKind
            ''' <summary></summary>
            DEF
            ''' <summary></summary>
            STRAIGHT
            ''' <summary></summary>
            TWO_LINES
            ''' <summary></summary>
            THREE_LINES
        End Enum

        ''' <summary>管理ポイント配列</summary>
        Public Property PointAry() As Point()
            Get
                ' The getter hands out the live array, and the setter stores the caller's array
                ' itself, so later edits on either side show up in this line; UpdatePos copies
                ' instead.
                Return m_poaPoint
            End Get
            Set(ByVal value As Point())
                m_poaPoint = value
            End Set
        End Property

        ''' <summary>2点のうちの一方の点</summary>
        Public Overloads Property PointFrom() As Point
            Get
                ' With a single point, PointFrom and PointTo address the same element; on a
                ' zero-length array both indexers throw IndexOutOfRangeException.
                Return m_poaPoint(0)
            End Get
            Set(ByVal value As Point)
                m_poaPoint(0) = value
            End Set
        End Property


        ''' <summary>2点のうちの一方のもう一方の点</summary>
        Public Overloads Property PointTo() As Point
            Get
                Return m_poaPoint(m_poaPoint.Length - 1)
            End Get
            Set(ByVal value As Point)
                m_poaPoint(m_poaPoint.Length - 1) = value
            End Set
        End Property

        ''' <summary>一時保持オブジェクト</summary>
        Public Property TmpCmb() As Object
            Get
                Return m_oTmpCmb
            End Get
            Set(ByVal value As Object)
                m_oTmpCmb = value
            End Set
        End Property

        ''' <summary>表示用オブジェクトの位置と大きさ 実行時のみ</summary>
        Public Overridable Property PosAreaFrom() As CRect
            Get
                Return m_recPosAreaFrom
            End Get
            Set(ByVal value As CRect)
                m_recPosAreaFrom = value
            End Set
        End Property

        ''' <summary>表示用オブジェクトの位置と大きさ 実行時のみ</summary>
        Public Overridable Property PosAreaTo() As CRect
            Get
                Return m_recPosAreaTo
            End Get
            Set(ByVal value As CRect)
                m_recPosAreaTo = value
            End Set
        End Property

        ''' <summary>ライン上にメモ定義が配置されるとき True</summary>
        Public Property HasMemoAnyPos() As Boolean
            Get
                Return m_bHasMemoAnyPos
            End Get
            Set(ByVal value As Boolean)
                m_bHasMemoAnyPos = value
            End Set
        End Property

        ''' <summary>ライン上に配置される位置</summary>
        Public Property MemoPos() As Rectangle
            Get
                Return m_rctMemoPos
            End Get
            Set(ByVal value As Rectangle)
                m_rctMemoPos = value
            End Set
        End Property

        ''' <summary>ラインの取り回し</summary>
        Public Property LineKind() As Mdl.Pos.CLine.ELineKind
            Get
                Return m_eLineKind
            End Get
            Set(ByVal value As Mdl.Pos.CLine.ELineKind)
                m_eLineKind = value
            End Set
        End Property

        ''' <summary>Line の座標 計算値</summary>
        Public Overrides ReadOnly Property Location() As Point
            Get
                ' Location is not stored; it is recomputed from the points on every read, as the
                ' top-left corner of their bounding box.
                Return CalcArea.Location
            End Get
        End Property

        ''' <summary>線図形表示オブジェクト</summary>
        Public Shadows Property DispItemAsLine() As BoxView.CElmLine
            Get
                Return CType(DispItem, BoxView.CElmLine)
            End Get
            Set(ByVal value As BoxView.CElmLine)
                DispItem = value
            End Set
        End Property

        ''' <summary>
        '''   Line, PosDirエリアの左上座標を指定された座標に移動する
        ''' </summary>
        ''' <param name="v_pntPos"></param>
        ''' <remarks></remarks>
        Public Overrides Sub MoveTo(ByVal v_pntPos As Point)
            ' MoveTo places the top-left of the bounding box at v_pntPos: with the box at (10,20)
            ' and a target of (50,25), PointShift(40,5) moves every point and the memo rectangle.
            Dim pntPosStart As Point = New Point
            With CalcArea()
                pntPosStart = .Location
            End With
            PointShift(v_pntPos.X - pntPosStart.X, v_pntPos.Y - pntPosStart.Y)
        End Sub

        ''' <summary>
        ''' 直線の中にデフォルトのメモ位置を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetDefMemoPos()
            '端点
            Dim pntFrom As PointF = PointFrom
            Dim pntTo As PointF = PointTo
            Dim iX, iY As Integer
            ' The test is True when dx and dy have the same sign (down-right or up-left on
            ' screen), and then the memo anchor sits 2/5 of the way along the line; otherwise,
            ' including when dx or dy is zero, it sits at 3/5.
            If (pntTo.Y - pntFrom.Y > 0 And pntTo.X - pntFrom.X > 0) Or (pntTo.Y - pntFrom.Y < 0 And pntTo.X - pntFrom.X < 0) Then
                ' The "/" performs floating-point division and CType then rounds to Integer: from
                ' (0,0) to (100,50), the anchor becomes (40,20).
                iX = CType(pntFrom.X + (pntTo.X - pntFrom.X) * 2 / 5, Integer)
                iY = CType(pntFrom.Y + (pntTo.Y - pntFrom.Y) * 2 / 5, Integer)
            Else
                iX = CType(pntFrom.X + (pntTo.X - pntFrom.X) * 3 / 5, Integer)
                iY = CType(pntFrom.Y + (pntTo.Y - pntFrom.Y) * 3 / 5, Integer)
            End If
            ' m_rctMemoPos is a Rectangle field, so setting Location and Size inside this With
            ' changes the stored value in place.
            With m_rctMemoPos
                .Location = New Point(iX, iY)
                Dim iW As Integer = Math.Abs(PointFrom.X - PointTo.X)
                Dim iH As Integer = Math.Abs(PointFrom.Y - PointTo.Y)
                ' The width is at least 100, while a height under 100 is replaced by 20: for
                ' dx=100 and dy=50 the memo size becomes (100,20), and for dy=150 it stays 150.
                If iW < 100 Then
                    iW = 100
                End If
                If iH < 100 Then
                    iH = 20
                End If
                .Size = New Size(iW, iH)
            End With
        End Sub

        ''' <summary>
        ''' 始端、終端の位置情報が同じかチェックする
        ''' </summary>
        ''' <returns>同じ場合True</returns>
        ''' <remarks></remarks>
        Public Function HasSameFromTo() As Boolean
            ' A line with a missing end never counts as "same", even if both ends are missing.
            If IsNothing(m_recPosAreaFrom) Or IsNothing(m_recPosAreaTo) Then
                Return False
            End If
            If m_recPosAreaFrom.Equals(m_recPosAreaTo) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Lineの管理ポイント配列を更新する
        ''' </summary>
        ''' <param name="v_pntaPosAry"></param>
        ''' <remarks></remarks>
        Public Sub UpdatePos(ByVal v_pntaPosAry() As Point)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            ' A fresh array is built and each Point, a value type, is copied into it, so later
            ' changes to the caller's array do not reach this line.
            ReDim m_poaPoint(0 To v_pntaPosAry.Length - 1)
            For iIdx As Integer = 0 To v_pntaPosAry.Length - 1
                m_poaPoint(iIdx) = v_pntaPosAry(iIdx)
            Next
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' 与えられた座標にオブジェクトの左上あたいが来るようにコピー作成する
        ''' </summary>
        ''' <param name="v_pntPos"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CreateMovedCopy(ByVal v_pntPos As Point) As CFigure
            ' The offset is measured from this line's own bounding box and applied to the new copy
            ' returned by the base class, not to this instance.
            Dim mdlNew As Mdl.Pos.CLine = CType(MyBase.CreateMovedCopy(v_pntPos), Mdl.Pos.CLine)
            Dim pntPosStart As Point = New Point
            With CalcArea()
                pntPosStart = .Location
            End With
            mdlNew.PointShift(v_pntPos.X - pntPosStart.X, v_pntPos.Y - pntPosStart.Y)
            Return mdlNew
        End Function

        ''' <summary>
        ''' 管理ポイントにより，オブジェクトの外形を求める
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalcArea() As Rectangle
            ' The integer extremes are seed values that any real coordinate replaces; the result
            ' for points (10,40) and (30,5) is Rectangle(10,5,20,35), and a horizontal or vertical
            ' line gives a zero height or width.
            Dim iMinX As Integer = Integer.MaxValue
            Dim iMaxX As Integer = Integer.MinValue
            For iIdx As Integer = 0 To m_poaPoint.Length - 1
                Dim iW As Integer = m_poaPoint(iIdx).X
                If iW < iMinX Then
                    iMinX = iW
                End If
                If iW > iMaxX Then
                    iMaxX = iW
                End If
            Next
            Dim iMinY As Integer = Integer.MaxValue
            Dim iMaxY As Integer = Integer.MinValue
            For iIdx As Integer = 0 To m_poaPoint.Length - 1
                Dim iH As Integer = m_poaPoint(iIdx).Y
                If iH < iMinY Then
                    iMinY = iH
                End If
                If iH > iMaxY Then
                    iMaxY = iH
                End If
            Next
            Return New Rectangle(iMinX, iMinY, iMaxX - iMinX, iMaxY - iMinY)
        End Function

        ''' <summary>
        ''' 接続しているオブジェクト情報のうち同じ内容を持っているか調べる
        ''' </summary>
        ''' <param name="v_recChkDir"></param>
        ''' <returns>同じ場合 True</returns>
        ''' <remarks></remarks>
        Public Function ChkSameLink(ByVal v_recChkDir As CLine) As Boolean
            ' Only the start and end rects are compared, never the points; for each end, both
            ' sides Nothing counts as equal, and exactly one side Nothing counts as different.
            With v_recChkDir
                ' RecFrom
                If IsNothing(.PosAreaFrom) Then
                    ' 一方が Nothingなら その他方は Nothingでなければならない
                    If IsNothing(PosAreaFrom) Then
                        ' continue
                    Else
                        Return False
                    End If
                Else
                    ' 始端表示オブジェクト登録あり
                    If .PosAreaFrom.Equals(PosAreaFrom) Then
                        ' continue
                    Else
                        Return False
                    End If
                End If
                ' RecTo
                If IsNothing(.PosAreaTo) Then
                    ' 一方が Nothingなら その他方は Nothingでなければならない
                    If IsNothing(PosAreaTo) Then
                        ' continue
                    Else
                        Return False
                    End If
                Else
                    ' 終端表示オブジェクト登録あり
                    If .PosAreaTo.Equals(PosAreaTo) Then
                        ' continue
                    Else
                        Return False
                    End If
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' 接続オブジェクトのうち不正な内容のものが含まれているかチェックする
        ''' </summary>
        ''' <param name="v_acsChkRecList">関連したオブジェクト可能性のあるオブジェクトリスト</param>
        ''' <returns>接続オブジェクトのうち不正があった場合 True</returns>
        ''' <remarks></remarks>
        Public Overrides Function ChkLinkBlock(ByVal v_acsChkRecList As CNodeList) As Boolean
            ' 始端表示オブジェクト登録あり
            If Not IsNothing(PosAreaFrom) Then
                ' The result is True as soon as either end's LinkData is an element of the given
                ' list; lines with no ends always give False.
                If v_acsChkRecList.ElmExists(PosAreaFrom.LinkData) Then
                    Return True
                End If
            End If
            ' 終端表示オブジェクト登録あり
            If Not IsNothing(PosAreaTo) Then
                If v_acsChkRecList.ElmExists(PosAreaTo.LinkData) Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' 起点・終点について，指定されたオブジェクトへの参照がなければ除外する
        ''' </summary>
        ''' <returns>接続オブジェクトが不整合となった場合に True</returns>
        ''' <remarks></remarks>
        Public Overrides Function RemoveNoLinkPos() As Boolean
            ' An end whose rect has no LinkData is dropped by setting the reference to Nothing;
            ' the rect's PosDirOutList or PosDirInList is not touched here.
            Dim bRet As Boolean = False
            ' 始端
            If Not IsNothing(PosAreaFrom) Then
                If IsNothing(PosAreaFrom.LinkData) Then
                    PosAreaFrom = Nothing
                    bRet = True
                End If
            End If
            ' 終端
            If Not IsNothing(PosAreaTo) Then
                If IsNothing(PosAreaTo.LinkData) Then
                    PosAreaTo = Nothing
                    bRet = True
                End If
            End If
            Return bRet
        End Function

        ''' <summary>
        ''' メンバ変数の内容を指定されたXMLオブジェクトへ設定する
        ''' </summary>
        ''' <param name="v_ndGroup"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.SetInfoToNode(v_ndGroup)
            ' 始端オブジェクト管理項目設定
            pSetInfoToXmlNodeAsKey(v_ndGroup, m_recPosAreaFrom, "AREA_FROM")
            ' 終端オブジェクト管理項目設定
            pSetInfoToXmlNodeAsKey(v_ndGroup, m_recPosAreaTo, "AREA_TO")
            ' The X and Y values are written as two parallel lists in point order: points (1,2)
            ' and (3,4) give POINT_ARY_X "1,3" and POINT_ARY_Y "2,4".
            Dim sX As String = ""
            Dim sY As String = ""
            For iIdx As Integer = 0 To m_poaPoint.Length - 1
                If iIdx > 0 Then
                    sX &= ","
                    sY &= ","
                End If
                sX &= m_poaPoint(iIdx).X
                sY &= m_poaPoint(iIdx).Y
            Next
            With v_ndGroup
                ' 管理ポイント配列
                .AddData("POINT_ARY_X", sX)
                .AddData("POINT_ARY_Y", sY)
                ' The memo flag and MEMO_POS are written only when the flag is True, so
                ' GetInfoByNode treats a missing HAS_MEMO_ANY_POS as "no memo".
                If m_bHasMemoAnyPos Then
                    .AddData("HAS_MEMO_ANY_POS", CStr(m_bHasMemoAnyPos))
                    pSetRectInfoToXml(v_ndGroup, "MEMO_POS", m_rctMemoPos)
                End If
                ' ラインの取り回し
                .AddData("LINE_KIND", CStr(CInt(m_eLineKind)))
            End With
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub


        ''' <summary>
        ''' 引数に渡されたグループからメンバ変数の値を取得し設定する
        ''' </summary>
        ''' <param name="v_ndGroup"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.GetInfoByNode(v_ndGroup)
            ' 始端オブジェクト管理項目取得
            If v_ndGroup.GetChildVal("AREA_FROM").Length > 0 Then
                ' Only the stored No is restored into a new, otherwise empty CRect; that object is
                ' not the line's real end rect, and it is not registered in any PosDir list here.
                m_recPosAreaFrom = CType(CRect.GetNewRec(), CRect)
                m_recPosAreaFrom.No = CInt(v_ndGroup.GetChildVal("AREA_FROM"))
            Else
                m_recPosAreaFrom = Nothing
            End If
            ' 終端オブジェクト管理項目取得
            If v_ndGroup.GetChildVal("AREA_TO").Length > 0 Then
                m_recPosAreaTo = CType(CRect.GetNewRec(), CRect)
                m_recPosAreaTo.No = CInt(v_ndGroup.GetChildVal("AREA_TO"))
            Else
                m_recPosAreaTo = Nothing
            End If
            Dim sX As String = v_ndGroup.GetChildVal("POINT_ARY_X")
            Dim sY As String = v_ndGroup.GetChildVal("POINT_ARY_Y")
            ' The number of points comes from the X list, so the Y list must have at least as many
            ' entries; an empty X list produces a zero-length array.
            If sX.Length > 0 Then
                Dim asX() As String = sX.Split(","c)
                Dim asY() As String = sY.Split(","c)
                ReDim m_poaPoint(0 To asX.Length - 1)
                For iIdx As Integer = 0 To asX.Length - 1
                    m_poaPoint(iIdx).X = CInt(asX(iIdx))
                    m_poaPoint(iIdx).Y = CInt(asY(iIdx))
                Next
            Else
                ReDim m_poaPoint(0 To -1)
            End If
            With v_ndGroup
                ' ライン上メモポジション
                If .ChildExists("HAS_MEMO_ANY_POS") Then
                    m_bHasMemoAnyPos = CBool(.GetChildVal("HAS_MEMO_ANY_POS"))
                    m_rctMemoPos = pGetRectInfoFromXml(v_ndGroup, "MEMO_POS")
                End If

                ' When LINE_KIND is absent, the current kind is kept, which is DEF on a new line.
                If .ChildExists("LINE_KIND") Then
                    m_eLineKind = CType(CInt(.GetChildVal("LINE_KIND")), Mdl.Pos.CLine.ELineKind)
                End If
            End With
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' 情報が同じならば「False」を返す
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            ' After the base fields, this compares point count, each coordinate, the memo flag,
            ' the memo rectangle and the line kind, and returns True at the first difference; the
            ' end rects are not compared here.
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            ' v_mdlData must be a CLine, because CType throws an InvalidCastException for any
            ' other type.
            With CType(v_mdlData, Mdl.Pos.CLine)
                If .m_poaPoint.Length <> m_poaPoint.Length Then
                    Return True
                End If
                For iIdx As Integer = 0 To .m_poaPoint.Length - 1
                    If .m_poaPoint(iIdx).X <> m_poaPoint(iIdx).X Then
                        Return True
                    End If
                    If .m_poaPoint(iIdx).Y <> m_poaPoint(iIdx).Y Then
                        Return True
                    End If
                Next
                If .m_bHasMemoAnyPos <> m_bHasMemoAnyPos Then
                    Return True
                End If
                If .m_rctMemoPos <> m_rctMemoPos Then
                    Return True
                End If
                If .m_eLineKind <> m_eLineKind Then
                    Return True
                End If
            End With
            Return False
        End Function
        ''' <summary>
        ''' ディープコピー
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            ' The copy runs from Me into v_mdlData; the target's point array is reallocated to the
            ' same length and filled element by element.
            Dim mdlLine As Mdl.Pos.CLine = CType(v_mdlData, Mdl.Pos.CLine)
            Call MyBase.Copy(mdlLine)
            With mdlLine
                .PointReset(m_poaPoint.Length)
                For iIdx As Integer = 0 To m_poaPoint.Length - 1
                    .m_poaPoint(iIdx) = m_poaPoint(iIdx)
                Next
                ' The end rects and TmpCmb are assigned by reference, so both lines point at the
                ' same objects, and the target is not added to those rects' PosDir lists.
                .m_recPosAreaFrom = m_recPosAreaFrom
                .m_recPosAreaTo = m_recPosAreaTo
                .m_bHasMemoAnyPos = m_bHasMemoAnyPos
                .m_rctMemoPos = m_rctMemoPos
                .m_eLineKind = m_eLineKind
                .m_oTmpCmb = m_oTmpCmb
            End With
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' 接続オブジェクトを追加する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ApplyPosLink()
            ' 始端
            If Not IsNothing(PosAreaFrom) Then
                ' Adding to the end rects' lists is what lets the rects find this line, and
                ' DeleteOprt and the cut methods remove the entry again.
                PosAreaFrom.PosDirOutList.AddRec(Me)
            End If
            ' 終端
            If Not IsNothing(PosAreaTo) Then
                PosAreaTo.PosDirInList.AddRec(Me)
            End If
        End Sub

        ''' <summary>
        ''' 実メンバに複製データをコピーする
        ''' </summary>
        ''' <param name="v_bReverse"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
        End Sub

        ''' <summary>
        ''' 管理ポイント数を指定された数にする
        ''' </summary>
        ''' <param name="v_iPntCnt"></param>
        ''' <remarks></remarks>
        Public Sub PointReset(ByVal v_iPntCnt As Integer)
            ' Because ReDim is used without Preserve, every existing point is discarded and the
            ' new points are all (0,0); a count of 0 leaves an empty array.
            ReDim m_poaPoint(0 To v_iPntCnt - 1)
        End Sub
        ''' <summary>
        ''' 管理ポイントをすべて指定されたオフセット分移動する
        ''' </summary>
        ''' <param name="v_iX"></param>
        ''' <param name="v_iY"></param>
        ''' <remarks></remarks>
        Public Sub PointShift(ByVal v_iX As Integer, ByVal v_iY As Integer)
            With m_poaPoint
                For iIdx As Integer = 0 To m_poaPoint.Length - 1
                    m_poaPoint(iIdx).X += v_iX
                    m_poaPoint(iIdx).Y += v_iY
                Next
            End With
            ' メモ位置の移動
            With m_rctMemoPos
                .Location = New Point(.Location.X + v_iX, .Location.Y + v_iY)
            End With
        End Sub

        ''' <summary>
        ''' 始点を指定されたオブジェクトに接続する
        ''' </summary>
        ''' <param name="v_recArea"></param>
        ''' <remarks></remarks>
        Public Sub LinkWithFrArea(ByVal v_recArea As CRect)
            ' Any previous start rect is replaced without being removed from its PosDirOutList;
            ' CutLinkWithFrArea performs that removal.
            m_recPosAreaFrom = v_recArea
            v_recArea.PosDirOutList.AddRec(Me)
        End Sub
        ''' <summary>
        ''' 終点を指定されたオブジェクトに接続する
        ''' </summary>
        ''' <param name="v_recArea"></param>
        ''' <remarks></remarks>
        Public Sub LinkWithToArea(ByVal v_recArea As CRect)
            ' Any previous end rect is replaced without being removed from its PosDirInList;
            ' CutLinkWithToArea performs that removal.
            m_recPosAreaTo = v_recArea
            v_recArea.PosDirInList.AddRec(Me)
        End Sub

        ''' <summary>
        ''' 始点に対する接続を切る
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CutLinkWithFrArea()
            If Not IsNothing(m_recPosAreaFrom) Then
                m_recPosAreaFrom.PosDirOutList.RemoveRecByObj(Me)
                m_recPosAreaFrom = Nothing
            End If
        End Sub
        ''' <summary>
        ''' 終点に対する接続を切る
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CutLinkWithToArea()
            If Not IsNothing(m_recPosAreaTo) Then
                m_recPosAreaTo.PosDirInList.RemoveRecByObj(Me)
                m_recPosAreaTo = Nothing
            End If
        End Sub

        ''' <summary>
        ''' PosDirInLink, PosDirOutLink，LinkData への参照を切る
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub CutLink()
            ' The base links are cut first, and then the start and end rects are unlinked from
            ' both sides through ClearPosLink.
            MyBase.CutLink()
            ClearPosLink()
        End Sub

        ''' <summary>
        ''' 起点・終点への接続を切る
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearPosLink()
            ' The line is removed from each rect's list before the references are cleared, because
            ' clearing first would leave nothing to remove it from.
            If Not IsNothing(PosAreaFrom) Then
                PosAreaFrom.PosDirOutList.RemoveRecByObj(Me)
            End If
            If Not IsNothing(PosAreaTo) Then
                PosAreaTo.PosDirInList.RemoveRecByObj(Me)
            End If
            PosAreaFrom = Nothing
            PosAreaTo = Nothing
        End Sub
        ''' <summary>
        ''' Unlike ClearPosLink, this clears only this line's references to its start and end rects
        ''' and leaves the rects' PosDirOutList and PosDirInList unchanged.
        ''' </summary>
        Public Overrides Sub CutLinkByItself()
            MyBase.CutLinkByItself()
            PosAreaFrom = Nothing
            PosAreaTo = Nothing
        End Sub

        ''' <summary>
        ''' 表示項目のリンクを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LinkViewItem()
            ' DispItem must already hold a CElmLine; each connected end gets this line as its
            ' start or end box and registers the arrow on that box's display item.
            With DispItemAsLine
                If PosAreaFrom IsNot Nothing Then
                    .LinkBlockStart = CType(PosAreaFrom.DispItem, BoxView.CElmBox)
                    PosAreaFrom.DispItemAsBox.LinkArrowAdd(CType(DispItem, BoxView.CElmLine), BoxView.TField.EArrowLinkEdge.StartOfArrow)
                End If
                If PosAreaTo IsNot Nothing Then
                    .LinkBlockEnd = CType(PosAreaTo.DispItem, BoxView.CElmBox)
                    PosAreaTo.DispItemAsBox.LinkArrowAdd(CType(DispItem, BoxView.CElmLine), BoxView.TField.EArrowLinkEdge.EndOfArrow)
                End If
            End With
        End Sub

        ''' <summary>
        ''' 表示アイテムの内容を初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub InitDispObj()
            ' The order matters: the link object and curve mode are set before the points are
            ' pushed, the memo is set up only when flagged, a negative ZOrder keeps the display
            ' item's own index, and ReflectToDispObj runs last.
            MyBase.InitDispObj()
            DispItemAsLine.LinkObj = Me
            ReflectLineKind()
            DispItemAsLine.PointUpdate(PointAry)
            If HasMemoAnyPos Then
                InitMemo()
            End If
            If ZOrder >= 0 Then
                DispItemAsLine.ZOrderIdx = ZOrder
            End If
            ReflectToDispObj()
        End Sub

        ''' <summary>
        ''' ライン上のメモを初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub InitMemo()
            ' メモ位置
            Dim comMemo As CComBoxviewItemRelMemo = GetRelMemo()
            Dim rctMemo As Rectangle = MemoPos
            ' A zero-size stored rectangle means no saved position, so a 100x50 memo is placed at
            ' the line's title position and written back to MemoPos; otherwise the saved rectangle
            ' is used.
            If rctMemo.Width = 0 And rctMemo.Height = 0 Then
                comMemo.Rect = New Rectangle(DispItemAsLine.CalcTitlePos(), New Size(100, 50))
                MemoPos = comMemo.Rect
            Else
                comMemo.Rect = MemoPos
            End If
            ' Setting the flag makes SetInfoToNode write the memo position from now on.
            HasMemoAnyPos = True
        End Sub
        ''' <summary>
        ''' This moves the display memo to the line's title position without updating MemoPos;
        ''' SetMemoPosToPosDir copies it back.
        ''' </summary>
        Public Sub InitMemoPos()
            GetRelMemo().Location = DispItemAsLine.CalcTitlePos()
        End Sub

        ''' <summary>
        ''' 表示アイテムオブジェクトの要素に各要素の値を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ReflectToDispObj()
            MyBase.ReflectToDispObj()
            ReflectLineKind()
            ReflectLineStyle()
            With DispItemAsLine
                If Not IsNothing(LinkData) Then
                    ' When the line has link data, the memo text follows that data's Title each
                    ' time the line is reflected.
                    GetRelMemo().Txt = LinkData.Title
                End If
                ' ポイントの修正を行い，捜査対象矩形を更新する
                .PointUpdate()
            End With
        End Sub

        ''' <summary>
        ''' ラインの線種を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub ReflectLineStyle()
        End Sub
        ''' <summary>
        ''' ラインの描画モードを設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub ReflectLineKind()
            ' DEF resolves to the shared DefLineMode at this moment, and each of the other kinds
            ' maps to the curve mode of the same name; the display item is not touched for any
            ' other value.
            With DispItemAsLine
                Select Case LineKind
                    Case CLine.ELineKind.DEF
                        .CurveMode = ms_DefLineMode
                    Case CLine.ELineKind.STRAIGHT
                        .CurveMode = BoxView.CElmLine.ECurveMode.StraightLine
                    Case CLine.ELineKind.TWO_LINES
                        .CurveMode = BoxView.CElmLine.ECurveMode.TwoLines
                    Case CLine.ELineKind.THREE_LINES
                        .CurveMode = BoxView.CElmLine.ECurveMode.ThreeLines
                End Select
            End With
        End Sub

        ''' <summary>
        ''' 起点、終点と接続関係を持っていれば、それと矢印リンクする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReflectItemLink()
            ' 起点、終点からの距離を算出し、他を無視するようなコードにしないと、
            ' 矢印の側にデータが来るべきときに反対の起点終点の処理が走り、すでに存在すると判断し起点終点の判断で設定していまう?
            If Not IsNothing(PosAreaFrom) Then
                ' LinkWithArrow is used here, whereas LinkViewItem uses LinkArrowAdd and also sets
                ' LinkBlockStart and LinkBlockEnd.
                PosAreaFrom.DispItemAsBox.LinkWithArrow(CType(DispItem, BoxView.CElmLine), BoxView.TField.EArrowLinkEdge.StartOfArrow)
            End If
            If Not IsNothing(PosAreaTo) Then
                PosAreaTo.DispItemAsBox.LinkWithArrow(CType(DispItem, BoxView.CElmLine), BoxView.TField.EArrowLinkEdge.EndOfArrow)
            End If
            ' 領域 + ポジション
            If Not IsNothing(ParentPosArea) Then
                ' When the line has a parent position area, that area's box also takes the line's
                ' display item as a contained item.
                ParentPosArea.DispItemAsBox.ContainItem(DispItem)
            End If
        End Sub

        ''' <summary>
        ''' ライン上に配置されているメモオブジェクトを返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetRelMemo() As CComBoxviewItemRelMemo
            With DispItemAsLine
                With .RelItems
                    ' The memo is the related item at index 1 when the list has any items;
                    ' otherwise this returns Nothing, and callers such as InitMemo then have no
                    ' memo to set up.
                    If .Count > 0 Then
                        Return CType(.Item(1), CComBoxviewItemRelMemo)
                    Else
                        Return Nothing
                    End If
                End With
            End With
        End Function

        ''' <summary>
        ''' メモオブジェクトの位置を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetMemoPosToPosDir()
            Dim comMemo As CComBoxviewItemRelMemo = GetRelMemo()
            If comMemo IsNot Nothing Then
                ' This copies the memo's current on-screen rectangle into MemoPos so that the next
                ' SetInfoToNode stores it; nothing changes when there is no memo.
                MemoPos = comMemo.Rect
            End If
        End Sub

        ''' <summary>
        ''' 要素の削除．内部データの削除と接続要素からの参照を断ち切る
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub DeleteOprt()
            ' The line is removed from both end rects' lists before the base delete runs, so no
            ' rect keeps a reference to a deleted line.
            If Not IsNothing(PosAreaFrom) Then
                PosAreaFrom.PosDirOutList.RemoveRecByObj(Me)
                PosAreaFrom = Nothing
            End If
            If Not IsNothing(PosAreaTo) Then
                PosAreaTo.PosDirInList.RemoveRecByObj(Me)
                PosAreaTo = Nothing
            End If
            MyBase.DeleteOprt()
        End Sub

        ''' <summary>
        ''' 表示データ用編集フォームを作る
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CreateEditForm() As FBaseEdit
            ' Lines provide no edit form, so callers receive Nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' デバッグ用ダンプデータ取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function DbgGetDumpData() As String
            ' The text lists this line's info, then a tab-indented "From : " and "To   : " line,
            ' each followed by the rect's info or left blank when that end is not set.
            Dim sRet As String = DbgGetDefInfo()
            sRet &= ControlChars.CrLf & vbTab & "From : "
            If Not IsNothing(PosAreaFrom) Then
                sRet &= PosAreaFrom.DbgGetDefInfo()
            End If
            sRet &= ControlChars.CrLf & vbTab & "To   : "
            If Not IsNothing(PosAreaTo) Then
                sRet &= PosAreaTo.DbgGetDefInfo()
            End If
            sRet &= ControlChars.CrLf
            Return sRet
        End Function
#Region "Generate"
        ''' <summary>
        ''' オブジェクトの新規作成、基底クラスより呼ばれる
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function GetNewRec() As CBaseElm
            Return New Mdl.Pos.CLine
        End Function
        ''' <summary>
        ''' オブジェクトのコピーを基底クラスより呼ばれる．継承クラスのデータはコピーされない
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function pCreateClone() As CBaseElm
            ' The clone is a blank CLine with the default two points at (0,0).
            Return CLine.GetNewRec()
        End Function
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            ' Two points are allocated up front so that PointFrom and PointTo work on a new line;
            ' both start at (0,0).
            ReDim m_poaPoint(0 To 1)
            m_ePosKind = CFigure.EPosKind.DIR
            ' Each instance takes the current value of the shared counter, and the counter then
            ' moves on, so debug indices follow creation order starting at 0.
            Me.m_iDbgIdx = CLine.ms_iDbgCurIdx
            CLine.ms_iDbgCurIdx += 1
        End Sub
#End Region
        ''' <summary>デバッグ用ID</summary>
        Private Shared ms_iDbgCurIdx As Integer = 0
        ''' <summary>デバッグ用ID</summary>
        Dim m_iDbgIdx As Integer
    End Class

End Namespace
