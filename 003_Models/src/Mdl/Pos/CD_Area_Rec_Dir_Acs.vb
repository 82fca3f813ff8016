Imports Models.UR.Pos
Imports System.Drawing
Imports Util.CInt
Imports BoxView
Imports Util.CList
Imports Util
Imports Util.CXml
Namespace Mdl.Pos

''' <summary>List class to store arrows located in Pos Direction area (14 groups) </summary>
Public Class CLineList : Inherits CFigureList

	''' <summary>Logger</summary>
	Private m_oLogger As CLogMgr.Logger

	Public Sub New()
		m_oLogger = CMainCtrl.GetLogger("MdlAcs.Pos.Dir.Acs")
	End Sub

	''' <summary>
	''' recPos1's points are taken before it is overwritten, so they can still be handed to recPos2.
	''' </summary>
	Public Overrides Sub SwapPos(ByVal v_recPos1 As CFigure, ByVal v_recPos2 As CFigure)
		Dim recPos1 As CLine = CType(v_recPos1, CLine)
		Dim recPos2 As CLine = CType(v_recPos2, CLine)
		Dim pntAry() As Point = recPos1.PointAry
		recPos1.UpdatePos(recPos2.PointAry)
		recPos2.UpdatePos(pntAry)
	End Sub

#Region "PosLink"
	''' <summary>Set default memo position on arrows which have no memo position</summary>
	Public Sub SetDefMemoPosIfNotExist()
		For ii As Integer = 0 To Count - 1
			Dim recWk As CLine = CType(GetElm(ii), CLine)
			' Setting the flag keeps a later call from resetting a memo position that is already
			' in place.
			If recWk.HasMemoAnyPos = False Then
				recWk.SetDefMemoPos()
				recWk.HasMemoAnyPos = True
			End If
		Next
	End Sub
#End Region

	''' <summary>Add view item on MdlItemList</summary>
	''' <param name="v_oItemMgr">[Set]Set MDL list as Item list</param>
	''' <param name="v_oItemCreator">[In]Factory of Item</param>
	Public Sub MakeViewItem(ByVal v_oItemMgr As CElmMgr, ByVal v_oItemCreator As CElmCreator)
		For Each recWk As CFigure In Me
			Dim itmElm As CElm = v_oItemCreator.GetNewArrow()
			' DispItem is assigned before InitDispObj so the initialisation has an item to fill.
			recWk.DispItem = itmElm
			recWk.InitDispObj()

			v_oItemMgr.AddItem(itmElm)
		Next
	End Sub


	''' <summary>Get Memo point of Pos Point</summary>
	Public Sub GetMemoAreaOfItem()
		For Each recWk As CLine In Me
			recWk.SetMemoPosToPosDir()
		Next
	End Sub


	''' <summary>Correct value (Remove some link. the link is not in AreaList) on Pos Area Array</summary>
	''' <param name="v_acsAreaList">[I/Out]Array value to correct</param>
	Public Sub CorrectPosLink(ByVal v_acsAreaList As CRectList)
		For ii As Integer = 0 To Count - 1
			Dim recWk As CLine = CType(GetElm(ii), CLine)
			' Only the arrow's ends are cleared. The arrow itself stays in this list.
			If Not IsNothing(recWk.PosAreaFrom) _
				AndAlso v_acsAreaList.ElmExistsByObj(recWk.PosAreaFrom) = False Then
				recWk.PosAreaFrom = Nothing
			End If
			If Not IsNothing(recWk.PosAreaTo) _
				AndAlso v_acsAreaList.ElmExistsByObj(recWk.PosAreaTo) = False Then
				recWk.PosAreaTo = Nothing
			End If
		Next
	End Sub

	'8.Create Collection
	''' <summary>Create Collection</summary>
	Protected Overrides Function pGetNewRec() As CBaseElm
		Return CLine.GetNewRec()
	End Function
End Class

''' <summary>Record Class to manage Position Area (init/conv/import/export)</summary>
Public Class CRect : Inherits CFigure

#Region "Variables"
	''' <summary>Logger</summary>
	Private m_oLogger As CLogMgr.Logger

	'Pos Info
	Private m_tanRectangle As Rectangle
	'Rectangle
	Private m_acsPosDirInList As CLineList	'PosDir<0> List (arrow from other node)
	Private m_acsPosDirOutList As CLineList	'PosDir<1> List (arrow to other node)

	Private Shared ms_iDbgCurIdx As Integer = 0			'for Debug

#End Region

#Region "Properties"
	Public Property Area() As Rectangle
		Get
			Return m_tanRectangle
		End Get
		Set(ByVal v_tanRectangle As Rectangle)
			m_tanRectangle = v_tanRectangle
		End Set
	End Property

	Public ReadOnly Property PosDirInList() As CLineList
		Get
			Return m_acsPosDirInList
		End Get
	End Property

	Public ReadOnly Property PosDirOutList() As CLineList
		Get
			Return m_acsPosDirOutList
		End Get
	End Property

	''' <summary>Get location of rectangle. ViewKind show global/local values by Value of ViewKind
	''' no function to set global LOCATION. Area Locatio should be compared on same screen info</summary>
	Public Overrides ReadOnly Property Location() As Point
		Get
			Return m_tanRectangle.Location
		End Get
	End Property

#End Region

#Region "Display Data"
	'Display Data

	Public Property DispItemAsBox() As CElmBox
		Get
			Return CType(DispItem, CElmBox)
		End Get
		Set(ByVal mdlItem As CElmBox)
			DispItem = mdlItem
		End Set
	End Property
#End Region

	Public Overrides Sub MoveTo(ByVal v_pntPos As Point)
		m_tanRectangle.Location = v_pntPos
	End Sub

	Public Sub MoveWith(ByVal v_pntPos As Point)
		' Moves by an offset rather than to a point. For example, (10,20) moved with (5,-3) ends
		' at (15,17).
		m_tanRectangle.Location += v_pntPos
	End Sub

	''' <summary>
	''' Both ends are kept in step: the arrow joins this area's out-list and points back to this
	''' area as its source.
	''' </summary>
	Public Sub LinkWithStartOfDir(ByVal v_recDir As CLine)
		PosDirOutList.AddRecordWithoutKey(v_recDir)
		v_recDir.PosAreaFrom = Me
	End Sub

	''' <summary>
	''' The arrow joins this area's in-list and points back to this area as its target.
	''' </summary>
	Public Sub LinkWithEndOfDir(ByVal v_recDir As CLine)
		PosDirInList.AddRecordWithoutKey(v_recDir)
		v_recDir.PosAreaTo = Me
	End Sub

	''' <summary>Remove link with out direction(arrow) from this Area (Pos)</summary>
	''' <param name="v_recDir">[In]line to cut link</param>
	Public Sub CutLinkWithStartOfDir(ByVal v_recDir As CLine)
		'cut
		PosDirOutList.RemoveRecByObj(v_recDir)

		'Source cut link too
		v_recDir.PosAreaFrom = Nothing
	End Sub

	''' <summary>Remove link with Directon(arrow) from this Area (Pos)</summary>
	''' <param name="v_recDir">[In]line to cut link</param>
	Public Sub CutLinkWithEndOfDir(ByVal v_recDir As CLine)
		'cut
		PosDirInList.RemoveRecByObj(v_recDir)

		'Source cut link too
		v_recDir.PosAreaTo = Nothing
	End Sub

	''' <summary>
	''' Returns a rectangle in this area's own coordinates, not screen coordinates, inset by a
	''' 5-pixel margin. For an area of 100x80 and a default of 30x20: 30+10 &lt; 100, so X =
	''' 100-30-5 = 65, and Y = 80-20-5 = 55, giving (65,55,30,20).
	''' </summary>
	Public Function MakeRectOnRightBottom(ByVal v_szDefSize As Size) As Rectangle
		Dim intAreaInMargin As Integer = 5

		Dim szThisArea As Size = Me.Area.Size
		Dim szInt As Size = Area.Size
		Dim pntPos As New Point(intAreaInMargin, intAreaInMargin)

		'Set Width
		If v_szDefSize.Width + intAreaInMargin * 2 < szThisArea.Width Then
			'Bulid right buttom Area	Big Area
			szInt.Width = v_szDefSize.Width
			pntPos.X = szThisArea.Width - v_szDefSize.Width - intAreaInMargin
		Else
			' The test is strict, so a default exactly as wide as the area minus the margins lands
			' here. The box then fills the width between the margins and X stays at 5.
			szInt.Width = szThisArea.Width - intAreaInMargin * 2
		End If

		'Set Height
		If v_szDefSize.Height + intAreaInMargin * 2 < szThisArea.Height Then
			szInt.Height = v_szDefSize.Height
			pntPos.Y = szThisArea.Height - v_szDefSize.Height - intAreaInMargin
		Else
			' As for width: the box fills the height between the margins and Y stays at 5.
			szInt.Height = szThisArea.Height - intAreaInMargin * 2
		End If

		Return New Rectangle(pntPos, szInt)
	End Function

	''' <summary>Make copy of this item. The Copy is moved as val param</summary>
	''' <param name="v_pntPos"></param>
	''' <returns></returns>
	Public Overrides Function CreateMovedCopy(ByVal v_pntPos As Point) As CFigure
		Dim recCopy As CRect = CType(MyBase.CreateMovedCopy(v_pntPos), CRect)
		' The copy keeps this area's size and is placed at v_pntPos as an absolute location, not
		' an offset.
		recCopy.Area = New Rectangle(v_pntPos, Me.Area.Size)
		Return recCopy
	End Function

#Region "Set Pos Link"
	Public Overrides Sub CutLinkByItself()
		MyBase.CutLinkByItself()

		'clear dir link
		PosDirInList.ClearRec()	'clear dir record
		PosDirOutList.ClearRec()
	End Sub

	''' <summary>Get same link direction record from list. the dir has same to/from area</summary>
	''' <param name="v_recToArea">[In]Combination </param>
	''' <param name="v_acsDataList">[Out]Data Array of the model has same combination</param>	
	Public Sub GetSameLinkDir(ByVal v_recToArea As CRect, ByVal v_acsDataList As CBaseList)
		With PosDirOutList
			For ii As Integer = 0 To .Count - 1
				Dim recWk As CLine = CType(.GetElm(ii), CLine)
				' Only out-arrows that end at v_recToArea count. Arrows with no LinkData add
				' nothing.
				If v_recToArea.Equals(recWk.PosAreaTo) = False Then Continue For	'not target direction

				Dim recMdl As CBaseElm = recWk.LinkData
				If IsNothing(recMdl) Then Continue For

				v_acsDataList.AddRecWithKeychk(recMdl, recMdl.Key)
			Next
		End With
	End Sub

#Region "Check link"
	''' <summary>Checck block area (Link block) </summary>
	''' <param name="v_acsChkRecList">[In] Records are checked if it is block area</param>
	''' <returns>[Bool] True:</returns>
	Public Overrides Function ChkLinkBlock(ByVal v_acsChkRecList As CNodeList) As Boolean

		With PosDirInList
			For ii As Integer = 0 To .Count - 1
				Dim recCmp As CLine = CType(.GetElm(ii), CLine)

				' Returns True at the first neighbour, reached through an in- or out-arrow, whose
				' LinkData is in v_acsChkRecList. Arrows with a missing end are skipped.
				If IsNothing(recCmp.PosAreaFrom) = False _
					AndAlso v_acsChkRecList.ElmExists(recCmp.PosAreaFrom.LinkData) = True Then Return True
			Next
		End With

		With PosDirOutList
			For ii As Integer = 0 To .Count - 1
				Dim recCmp As CLine = CType(.GetElm(ii), CLine)

				If IsNothing(recCmp.PosAreaTo) = False _
				  AndAlso v_acsChkRecList.ElmExists(recCmp.PosAreaTo.LinkData) = True Then Return True
			Next
		End With

		Return False		'not found
	End Function
#End Region
#End Region

	''' <summary>
	''' v_bIsInDt chooses whether in-arrows or out-arrows are compared. Arrows linked here but not
	''' in v_recChkPosArea go to v_lstAdd, and the reverse go to v_lstDel.
	''' </summary>
	Public Sub GetDiffList(ByVal v_recChkPosArea As CRect, ByVal v_lstDel As Util.CList, ByVal v_lstAdd As Util.CList, ByVal v_bIsInDt As Boolean)
		'get comparing class
		Dim lcsCmpLinkArrowList As CLineList = Nothing
		Dim lcsRefLinkArrowList As CLineList = Nothing
		If v_bIsInDt Then
			lcsCmpLinkArrowList = Me.PosDirInList                       'Source
			If Not IsNothing(v_recChkPosArea) Then lcsRefLinkArrowList = v_recChkPosArea.PosDirInList          'destination
		Else
			lcsCmpLinkArrowList = Me.PosDirOutList                      'Source
			If Not IsNothing(v_recChkPosArea) Then lcsRefLinkArrowList = v_recChkPosArea.PosDirOutList         'destination
		End If

		' With no area to compare against, every link of this area counts as added and nothing
		' counts as deleted.
		If (IsNothing(v_recChkPosArea) = True) Then
			With lcsCmpLinkArrowList
				For iiArw As Integer = 0 To .Count - 1
					Dim recRef As CBaseElm = .GetLinkRec(iiArw)
					v_lstAdd.Add(recRef, vbNullString)
				Next
			End With
			Return
		End If

		'Search Delete Arrow
		With lcsRefLinkArrowList
			For iiArw As Integer = 0 To .Count - 1
				Dim recRef As CBaseElm = .GetLinkRec(iiArw)
				If lcsCmpLinkArrowList.LinkRecExists(recRef) = False Then v_lstDel.Add(recRef, vbNullString)
			Next

		End With

		'Search Add Arrow
		With lcsCmpLinkArrowList
			For iiArw As Integer = 0 To .Count - 1
				Dim recRef As CBaseElm = .GetLinkRec(iiArw)
				If lcsRefLinkArrowList.LinkRecExists(recRef) = False Then v_lstAdd.Add(recRef, vbNullString)
			Next
		End With
	End Sub

	''' <summary>Remove no link record in Pos Array</summary>
	''' <returns>Is updated</returns>
	Public Overrides Function RemoveNoLinkPos() As Boolean
		'chk all Pos Link on InList
		Dim fRet As Boolean
		With PosDirInList
			Dim ii As Integer = 0
			' The index only moves on when nothing was removed, because a removal shifts the next
			' record into the same index.
			Do While ii < .Count
				Dim recWk As CFigure = CType(.GetElm(ii), CFigure)
				If IsNothing(recWk.LinkData) = True Then
					.RemoveRec(ii)
					fRet = True
				Else
					ii += 1
				End If
			Loop
		End With

		'chk all Pos Link on OutList
		With PosDirOutList
			Dim ii As Integer = 0
			Do While ii < .Count
				Dim recWk As CFigure = CType(.GetElm(ii), CFigure)
				If IsNothing(recWk.LinkData) = True Then
					.RemoveRec(ii)
					fRet = True
				Else
					ii += 1
				End If
			Loop
		End With
		Return fRet
	End Function

	'**************************************************************
	'Other(Diff, Copy)
	'**************************************************************

	''' <summary>Function to save data to XML</summary>
	''' <param name="v_ndGroup">[Set/Get:CXml.Node]Node value is set</param>
	''' <remarks></remarks>
	Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)	'it is not push/pop log
		MyBase.SetInfoToNode(v_ndGroup)

		With m_tanRectangle
			' Written as "X,Y,Width,Height", for example "10,20,100,80". GetInfoByNode reads the
			' parts back in this order.
			v_ndGroup.AddData("AREA", CStr(.Location.X) & "," _
										   & CStr(.Location.Y) & "," _
										   & CStr(.Size.Width) & "," _
										   & CStr(.Size.Height))
		End With

		'ARW input
		v_ndGroup.AddData("IN_ARW", m_acsPosDirInList.GetKeyByCommaAry())

		'ARW output
		v_ndGroup.AddData("OUT_ARW", m_acsPosDirOutList.GetKeyByCommaAry())

		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)	'it is not push/pop log
	End Sub

	''' <summary>Funtion to get model data from XML Node</summary>
	''' <param name="v_ndGroup">[Set/Get:CXml.Node]Node value is set</param>
	''' <remarks></remarks>
	Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)	'it is not push/pop log

		MyBase.GetInfoByNode(v_ndGroup)

		Dim nd As NodeTree = v_ndGroup

		'Pos point
		If nd.ChildExists("AREA") = True Then
			Dim ary() As String = nd.GetStrAryFromCommaAry("AREA", ",")
			m_tanRectangle = New Rectangle(CInt(ary(0)), CInt(ary(1)), CInt(ary(2)), CInt(ary(3)))
		Else
			'for Old Version
			Dim sglRefX As Integer = pChgInt(nd.GetChildVal("POINT_X"))
			Dim sglRefY As Integer = pChgInt(nd.GetChildVal("POINT_Y"))
			Dim sglRefW As Integer = pChgInt(nd.GetChildVal("SIZE_WIDTH"))
			Dim sglRefH As Integer = pChgInt(nd.GetChildVal("SIZE_HEIGHT"))
			m_tanRectangle = New Rectangle(sglRefX, sglRefY, sglRefW, sglRefH)
		End If

		'ARW input
		If nd.ChildExists("IN_ARW") = True Then
			m_acsPosDirInList.SetMdlKey(nd.GetStrAryFromCommaAry("IN_ARW", ","))
		ElseIf nd.ChildExists("POS_IN_LIST") = True Then
			'for Old Version
			m_acsPosDirInList.GetMdlKey(v_ndGroup, "POS_IN_LIST")
		End If

		'ARW output
		If nd.ChildExists("OUT_ARW") = True Then
			m_acsPosDirOutList.SetMdlKey(nd.GetStrAryFromCommaAry("OUT_ARW", ","))
		ElseIf nd.ChildExists("POS_OUT_LIST") = True Then
			'for Old Version
			m_acsPosDirOutList.GetMdlKey(v_ndGroup, "POS_OUT_LIST")
		End If
		nd = Nothing
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)	'it is not push/pop log

	End Sub

	''' <summary>Compare data to model</summary>
	''' <param name="v_mdlData">Model to compare</param>
	''' <returns>[True]Different with model, [False]Same with Model</returns>	
	''' <remarks></remarks>
	Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
		If MyBase.HasDiff(v_mdlData) = True Then Return True		'if base was updated, return true

		Dim recMdl As CRect = CType(v_mdlData, CRect)

		'Pos point
		If recMdl.m_tanRectangle <> Me.m_tanRectangle Then Return True

		Return False		'Is same
	End Function

	''' <summary>Copy property(Different)</summary>
	''' <param name="v_mdlData">Property to Copy</param>
	Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)	'it is not push/pop log
		MyBase.Copy(v_mdlData)
		Dim recData As CRect

		recData = CType(v_mdlData, CRect)

		'Pos point
		recData.m_tanRectangle = Me.m_tanRectangle

		'link model
		m_acsPosDirInList.Clone(recData.m_acsPosDirInList)
		m_acsPosDirOutList.Clone(recData.m_acsPosDirOutList)

		recData = Nothing
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)	'it is not push/pop log

	End Sub

	''' <summary>Apply relation of links to this model</summary>
	Public Overrides Sub ApplyPosLink()
		' The lists are taken as authoritative, and each arrow's end is pointed back at this area.
		With PosDirInList
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaTo = Me
			Next
		End With

		With PosDirOutList
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaFrom = Me
			Next
		End With
	End Sub

	Public Overrides Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
		'UP(Set Dir Link)
		MyBase.SetCloneDataLink(v_bReverse)
		Dim recLinkData As CLine
		Dim recCloneLink As CLine

		With New CLineList
			'Set Area from/to data
			.MoveList(Me.PosDirInList)			'get move datas id array
			' The loop reads from the temporary list while it appends to PosDirInList, so the list
			' being iterated is never the one being added to. Arrows with no clone are not added
			' back.
			For ii As Integer = 0 To .Count - 1
				recLinkData = CType(.GetElm(ii), CLine)		'get DirIn Cloned Data
				recCloneLink = CType(GetCloneLink(recLinkData, v_bReverse), CLine)
				If IsNothing(recCloneLink) = True Then Continue For		'no cloned data. maybe deleted data.

				recCloneLink.PosAreaTo = Me

				'set to Area DirIn
				PosDirInList.AddRecordWithoutKey(recCloneLink)
			Next

			.MoveList(Me.PosDirOutList)			'get move datas id array
			' Same as the in-arrows, but the clone's PosAreaFrom is set and it is added to
			' PosDirOutList.
			For ii As Integer = 0 To .Count - 1
				recLinkData = CType(.GetElm(ii), CLine)		'get DirOut Cloned Data
				recCloneLink = CType(GetCloneLink(recLinkData, v_bReverse), CLine)
				If IsNothing(recCloneLink) = True Then Continue For		'no cloned data. maybe deleted data.

				recCloneLink.PosAreaFrom = Me

				'set to Area DirOut
				PosDirOutList.AddRecordWithoutKey(recCloneLink)
			Next
		End With
	End Sub

	Public Overloads Sub SetMdlLink(ByVal v_acsPosDirList As CLineList)
		'connect dir area from/to
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)	'it is not push/pop log
		MyBase.SetMdlLink()

		' The in-list is resolved against v_acsPosDirList first, and then each found arrow gets
		' this area as its PosAreaTo.
		With m_acsPosDirInList
			.GetLinkMdl(v_acsPosDirList)
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaTo = Me
			Next
		End With

		With m_acsPosDirOutList
			.GetLinkMdl(v_acsPosDirList)
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaFrom = Me
			Next
		End With
		m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)	'it is not push/pop log
	End Sub


	''' <summary>Cut link. (To) become invalid (&lt; 0) value</summary>
	Public Overrides Sub CutLink()
		MyBase.CutLink()
		ClearPosLink()

	End Sub

	''' <summary>Clear links with direction(arrow)</summary>
	Public Sub ClearPosLink()
		'clear area link
		With PosDirInList
			For ii As Integer = 0 To .Count - 1
				CType(PosDirInList.GetElm(ii), CLine).PosAreaTo = Nothing
			Next
		End With

		With PosDirOutList
			' Each arrow's back-reference is cleared before the lists are emptied at 552, because
			' once the lists are cleared these arrows can no longer be reached from this area.
			For ii As Integer = 0 To .Count - 1
				CType(PosDirOutList.GetElm(ii), CLine).PosAreaFrom = Nothing
			Next
		End With

		PosDirInList.ClearRec()
		PosDirOutList.ClearRec()
	End Sub

	''' <summary>Clear links with array/rectangle</summary>
	''' <param name="v_acsAreaList">[I/O]List to clear</param>
	''' <param name="v_acsDirList">[I/O]List to clear</param>
	Public Sub ClearParentRefLink(ByVal v_acsAreaList As CRectList, ByVal v_acsDirList As CLineList)
		' Only references equal to this area are cleared. Parents pointing at other areas stay as
		' they are.
		With v_acsAreaList
			For ii As Integer = 0 To .Count - 1
				Dim recMdl As CFigure = CType(.GetElm(ii), CFigure)
				If Me.Equals(recMdl.ParentPosArea) Then recMdl.ParentPosArea = Nothing
			Next
		End With
		With v_acsDirList
			For ii As Integer = 0 To .Count - 1
				Dim recMdl As CFigure = CType(.GetElm(ii), CFigure)
				If Me.Equals(recMdl.ParentPosArea) Then recMdl.ParentPosArea = Nothing
			Next
		End With
	End Sub

	'Display Data
	Public Overrides Sub InitDispObj()
		'UP
		MyBase.InitDispObj()
		With DispItemAsBox
			.LinkObj = Me
			.Rect = Area
			' A negative ZOrder leaves the box's own index unchanged.
			If ZOrder >= 0 Then .ZOrderIdx = Me.ZOrder
			ReflectToDispObj()
		End With
	End Sub

	Public Overrides Sub ReflectToDispObj()	'View Pos is changed from Model Pos.
		MyBase.ReflectToDispObj()
		Dim dispElm As CElm = Me.DispItemAsBox
		dispElm.Txt = Me.Title
		dispElm.LabelTxt = ""	'ex net_in or whatever you can want.
	End Sub

	''' <summary>Reflect this MDL item and its children </summary>
	Public Sub ReflectToDispObjWithChild()
		Me.ReflectToDispObj()

		With Me.DispItemAsBox
			'Update dispItem
			For ii As Integer = 0 To .ChildItemCnt - 1
				Dim itmChild As CElm = .ChildItemGet(ii)	'Area Item
				' Only box children that are not memo items are treated as CRect. The call
				' recurses through every nested box.
				If itmChild.ItemKind <> CElm.EItemKind.BLOCK Then Continue For
				If itmChild.IsMemoItem = True Then Continue For		'memo item
				Dim recChild As CRect = CType(itmChild.LinkObj, CRect)
				recChild.ReflectToDispObjWithChild()

			Next
		End With
	End Sub

	Public Overloads Sub ReflectItemLink()
		' Incoming arrows are linked by their end and outgoing arrows by their start.
		For Each recWk As CLine In Me.PosDirInList
			Me.DispItemAsBox.LinkWithArrow(CType(recWk.DispItem, CElmLine), TField.EArrowLinkEdge.EndOfArrow)
		Next

		For Each recWk As CLine In Me.PosDirOutList
			Me.DispItemAsBox.LinkWithArrow(CType(recWk.DispItem, CElmLine), TField.EArrowLinkEdge.StartOfArrow)
		Next
	End Sub

	''' <summary>
	''' A top-level box gives 0, and each parent above it adds 1.
	''' </summary>
	Protected Function pGetNestedLevel() As Integer
		Dim iLevel As Integer = 0
		Dim itmParent As CElm = Me.DispItemAsBox.ParentItem
		Do Until IsNothing(itmParent) = True
			itmParent = itmParent.ParentItem
			iLevel += 1
		Loop

		Return iLevel
	End Function

	''' <summary>Delete All Links</summary>
	Public Overrides Sub DeleteOprt()
		'Clear Pos Link with Area
		With PosDirInList
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaTo = Nothing
			Next
			.ClearRec()
		End With

		With PosDirOutList
			For ii As Integer = 0 To .Count - 1
				CType(.GetElm(ii), CLine).PosAreaFrom = Nothing
			Next
			.ClearRec()
		End With

		PosDirInList.ClearRec()
		PosDirOutList.ClearRec()

		'super delete
		MyBase.DeleteOprt()
	End Sub

	''' <summary>Correct value (Remove some link. the link is not in DirList) on Pos Array</summary>
	''' <param name="v_acsDirList">[I/Out]Array value to correct</param>
	Public Sub CorrectPosLink(ByVal v_acsDirList As CLineList)
		'chk Pos Link on InList
		With PosDirInList
			Dim ii As Integer = 0
			' The index only advances when the arrow is kept, so the record that slides into a
			' removed slot is still checked. Arrows missing from v_acsDirList are dropped from
			' this area's list.
			Do While ii < .Count
				Dim recWk As CLine = CType(.GetElm(ii), CLine)
				If v_acsDirList.ElmExistsByObj(recWk) = False Then
					.RemoveRecByObj(recWk)
				Else
					ii += 1
				End If
			Loop
		End With

		'chk Pos Link on OutList
		With PosDirOutList
			Dim ii As Integer = 0
			Do While ii < .Count
				Dim recWk As CLine = CType(.GetElm(ii), CLine)
				If v_acsDirList.ElmExistsByObj(recWk) = False Then
					.RemoveRecByObj(recWk)
				Else
					ii += 1
				End If
			Loop
		End With
	End Sub

	''' <summary>Get Edit Form instance to edit(update) class properties</summary>
	''' <returns>Form to edit properties</returns>
	Public Overrides Function CreateEditForm() As FBaseEdit
		Return Nothing	'not used. 
	End Function

	''' <summary>Get data for debug</summary>
	''' <returns>Data for debug</returns>
	''' <remarks></remarks>
	Public Overrides Function DbgGetDumpData() As String
		Return DbgGetDefInfo() _
		  + vbCrLf + vbTab + "(IN Link) = " _
		  & pDbgGetLinkInfo(PosDirInList) _
		  + vbCrLf + vbTab + "(OUT Link) = " _
		  & pDbgGetLinkInfo(PosDirOutList) _
		  + vbCrLf
	End Function

	Private Function pDbgGetLinkInfo(ByVal v_acsDirList As CLineList) As String
		Dim strResult As String = ""
		With v_acsDirList
			For ii As Integer = 0 To .Count - 1
				Dim recWk As CLine = CType(.GetElm(ii), CLine)
				' Entries are comma-separated. An empty list gives an empty string.
				If ii > 0 Then strResult &= ","
				strResult &= recWk.DbgGetDefInfo()
			Next
		End With
		Return strResult
	End Function

#Region "Create New Instance"
	Friend Shared Function GetNewRec() As CBaseElm
		Return New CRect
	End Function

	Protected Overrides Function pCreateClone() As CBaseElm
		Return GetNewRec()
	End Function

	Protected Sub New()
		m_oLogger = CMainCtrl.GetLogger("MdlAcs.Pos.Area.Rec")
		m_acsPosDirInList = New CLineList
		m_acsPosDirOutList = New CLineList

		m_ePosKind = EPosKind.AREA

		' The counter is shared by all instances, so each new area gets the next debug number,
		' starting at 0.
		m_iDbgIdx = ms_iDbgCurIdx	'for Debug
		ms_iDbgCurIdx += 1			'for Debug
	End Sub
#End Region
End Class
End Namespace
