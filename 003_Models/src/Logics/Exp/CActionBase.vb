' Holds the common model and display logic for one action element of a logic expression: its
' element kind, the action group it belongs to and a link to a code element. Subclasses supply
' code through MakeCode and ImportCode. From that code the base builds what the user sees: display
' text in MakeViewCode, where calls to DLY_FNC_NM are rewritten through the parent group, and
' bitmaps or box-view items. The IsText, IsSeq, IsTblItem and IsImgItem flags choose between text,
' table and grouped drawing. The nested CViewItem draws the chosen table or group inside its box
' and then the element's symbol. The parent group must be set through
' SetParentBehaviorInfoWithChild before display text can use the parent's rewriting.
Imports Models.Mdl.Worker
Imports CodeStruct.SimpleCode
Imports Models.CodeGen
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Util

Namespace Logics.Exp
	''' <summary>
	''' Many members are empty hooks or return neutral values (False, Nothing, an empty string), so
	''' a subclass overrides only what its kind of action needs.
	''' </summary>
	Public MustInherit Class CActionBase
		Inherits Mdl.CSubElm
		Public Enum EElmType
			'===アクションの宣言
			ELM
			STATE
			TRUTH
			G_IF
			G_IF_ELSE
			G_MULTI_COND
			G_CASE
			LOOP_WHILE
			LOOP_FOR
			CODE
		End Enum

		''' <summary>
		''' Set by subclass constructors and compared in HasDiff, so two elements of different kinds
		''' always count as different.
		''' </summary>
		Protected m_eElmType As EElmType

		''' <summary>
		''' Copy hands this same group reference to the copy rather than cloning it, so original and
		''' copy point at one group.
		''' </summary>
		Private m_recParentBehaviorInfo As CActionGrp
		Private m_oCodeElmRef As CodeStruct.CodeElm.CBase
		'=====================================================================================

		Public Const DLY_FNC_NM As String = "_dly"

		'-------------------------------------------------------------------------------------
		'	プロパティ：ステートメント・種別取得()
		'-------------------------------------------------------------------------------------
		Public ReadOnly Property ElmType() As EElmType
			Get
				Return Me.m_eElmType
			End Get
		End Property

		Public Property ParentBehaviorInfo() As CActionGrp
			Get
				Return Me.m_recParentBehaviorInfo
			End Get
			Set( ByVal Value As CActionGrp )
				Me.m_recParentBehaviorInfo = Value
			End Set
		End Property

		Public Property CodeElmRef() As CodeStruct.CodeElm.CBase
			Get
				Return Me.m_oCodeElmRef
			End Get
			Set( ByVal Value As CodeStruct.CodeElm.CBase )
				Me.m_oCodeElmRef = Value
			End Set
		End Property

        Public Overridable ReadOnly Property IsGeneral As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsSeq As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsText As Boolean
			Get
				Return False
			End Get
		End Property

        ''' <summary>
        ''' In the base the force flag is ignored and the plain IsText is returned; subclasses may
        ''' give the forced form its own meaning.
        ''' </summary>
        Public Overridable ReadOnly Property IsText( ByVal v_bForce As Boolean ) As Boolean
            Get
                Return IsText
            End Get
        End Property

        Public Overridable ReadOnly Property IsTblItem As Boolean
			Get
				Return False
			End Get
		End Property


        Public Overridable ReadOnly Property IsImgItem As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Defaults to the model description; it is the label shown in the kind item and in group
        ''' symbols.
        ''' </summary>
        Public Overridable ReadOnly Property ExpSymbol() As String
			Get
				Return Me.MdlDscn
			End Get
		End Property
        ''' <summary>
        ''' As with IsText, the base ignores the force flag; SetExpImgToBlkItem asks for the forced
        ''' symbol when a sequence must be drawn as an image.
        ''' </summary>
        Public Overridable ReadOnly Property ExpSymbol( ByVal v_bForce As Boolean ) As String
            Get
                Return Me.ExpSymbol
            End Get
        End Property


        Public Overridable ReadOnly Property ExpId() As String
			Get
				Return "Elm"
			End Get
		End Property

		''' <summary>
		''' A fixed 100 by 70 size, whatever the element contains.
		''' </summary>
		Public Overridable Function CalcElmArea() As Drawing.Point
			'----------------------------------------------------------------
			'	コメント表示などで使用する
			'----------------------------------------------------------------
			Return New Drawing.Point( 100, 70 )
		End Function

		Public Overridable Sub SetDefaultInfo()
		End Sub

		''' <summary>
		''' The element's own reference is set first, because SetParentBehaviorInfoToChild reads
		''' ParentBehaviorInfo to hand the new group to the children.
		''' </summary>
		Public Sub SetParentBehaviorInfoWithChild( ByVal v_recLogicRef As CActionGrp )

			Me.ParentBehaviorInfo = v_recLogicRef

			Me.SetParentBehaviorInfoToChild()

		End Sub

		Public Overridable Sub SetParentBehaviorInfoToChild()

		End Sub

		''' <summary>
		''' The base converts through code text: the source renders its code and this element parses
		''' it, so only what both kinds can express in code carries over. The type argument is not
		''' used here.
		''' </summary>
		Public Overridable Sub ExchangeExpInf( ByVal v_eTypeFr As EElmType, ByVal v_recExpFr As CActionBase )
			Dim sCode As String

			sCode = v_recExpFr.MakeCode()

			Me.ImportCode( sCode )

		End Sub

		Public Overridable Sub ImportCode( ByVal v_sCode As String )
		End Sub

		Public Overridable Sub Extract( ByVal v_rctMine As Drawing.Rectangle, ByVal v_oItemMgr As BoxView.CElmMgr )
		End Sub

		Public Overridable Sub DrawSymbol( ByVal g As Drawing.Graphics, ByVal v_rctArea As Drawing.Rectangle )
		End Sub

		Public Overridable Function GetViewBgColor() As Drawing.Color
			' The color id comes from pGetViewBgColorId, so a subclass changes its background only
			' by overriding that id.
			Return CMainCtrl.AppConfInfo.LogicExpColor( pGetViewBgColorId() )
		End Function

		Public Function GetViewBgColorExt( ByVal v_eColor As CApConf.ELogicExpColor ) As Drawing.Color
			Return CMainCtrl.AppConfInfo.LogicExpColor( v_eColor )
		End Function

		'-------------------------------------------------------------------------------------

		Protected Overridable Function pGetViewBgColorId() As CApConf.ELogicExpColor
			Return CApConf.ELogicExpColor.CODE_DEF
		End Function

        '''-------------------------------------------------------------------------------------
        ''' <summary>自身のコピーを作る</summary>
        '''-------------------------------------------------------------------------------------
        Public Overrides Sub Copy( ByVal v_mdlData As Mdl.CBaseElm )

			MyBase.Copy( v_mdlData )

			' The target must be a CActionBase or the cast throws; only the parent group is added
			' on top of the base copy.
			CType( v_mdlData, CActionBase ).ParentBehaviorInfo = Me.ParentBehaviorInfo

		End Sub

		Public Overrides Function HasDiff( ByVal v_mdlData As Mdl.CBaseElm ) As Boolean
			If MyBase.HasDiff( v_mdlData ) = True Then Return True

			With CType( v_mdlData, CActionBase )

				' Compared only after the base comparison finds no difference.
				If Me.m_eElmType <> .m_eElmType Then Return True

			End With

			Return False

		End Function

		Public Overrides Sub GetInfoByNode( ByVal v_ndGroup As CXml.NodeTree )
			MyBase.GetInfoByNode( v_ndGroup )
		End Sub

		Public Overrides Sub SetInfoToNode( ByVal v_ndGroup As CXml.NodeGroup )
			MyBase.SetInfoToNode( v_ndGroup )
		End Sub

		Public Overridable Sub DebugOprt()
		End Sub

        Public Overrides Function CreateEditForm() As FBaseEdit

            Return Nothing

        End Function


		Public Overridable Function CreateEditCtrl() As TActionBase
			Return Nothing
		End Function

		Public Overridable Function MakeCode() As String
			Return ""
		End Function

		Public Overridable Sub SetVarConstCodeForBehavior( ByVal v_oFunc As CFunc )
		End Sub

		Public Overridable Sub MakeCounterInfo( ByVal v_oMdlCtrl As Mdl.CCtlr, ByVal v_bIsJavaLike As Boolean )

		End Sub

		''' <summary>
		''' Turns generated code into display text. Empty code is returned unchanged, and the parent
		''' behavior may rewrite the code first. With a parent behavior, each call to the delay
		''' function is then replaced by the text from MakeDlyCntDscn, which gets the trimmed argument.
		''' </summary>
		Public Function MakeViewCode( ByVal v_sCode As String ) As String

			'----------------------------------------------------------------
			'	表示用のコードを作成する
			'----------------------------------------------------------------
			Dim sOutCode As String

			' Empty input returns before the parent group is asked to rewrite it.
			If v_sCode.Length = 0 Then
				Return v_sCode
			End If

			sOutCode = v_sCode

			If Me.ParentBehaviorInfo Is Nothing = False Then
				' The parent rewrites the original code; delay calls are then searched in its
				' result.
				sOutCode = Me.ParentBehaviorInfo.Behavior.MakeViewCode( v_sCode )
			End If

			' Delay calls are described through the parent behavior, so without one the code is
			' shown as it is.
			If sOutCode.IndexOf( DLY_FNC_NM ) < 0 OrElse Me.ParentBehaviorInfo Is Nothing Then
				Return sOutCode
			End If

			'=================================================================
			'	_dly()関数がある場合
			'=================================================================
			Dim i As Integer = 0
			' FuncInfo locates the first call to DLY_FNC_NM at or after index i and reports its
			' span and argument text; an EndIdx below zero means none was found.
			Dim typFunc As New CSrchRep.FuncInfo

            Call typFunc.MakeFuncInfo(sOutCode, DLY_FNC_NM, i)

            If typFunc.EndIdx < 0 Then
                Return sOutCode
            End If

            ' After a match has been replaced, the next search starts just after the replacement
            ' text.
            Do
                Dim sDscn As String = Me.ParentBehaviorInfo.MakeDlyCntDscn(typFunc.ArgStr.Trim())
                sOutCode = CSrchRep.ReplaceByIdx(sOutCode, typFunc.StartIdx, typFunc.EndIdx, sDscn)
                ' Resuming after the inserted text, not at the old call's end, keeps offsets valid
                ' after the replacement changed the string's length, and keeps the search from
                ' matching DLY_FNC_NM inside the description itself.
                i = typFunc.StartIdx + sDscn.Length
                typFunc.MakeFuncInfo(sOutCode, DLY_FNC_NM, i)
            Loop While typFunc.EndIdx >= 0

            Return sOutCode
        End Function

        Public Function MakeViewCode() As String
			Return Me.MakeViewCode( Me.MakeCode() )
		End Function

        ''' <summary>アクションを描いて Bitmap を作成する。</summary>
        Public Function MakeBmpImage() As Bitmap
            Dim oItemMgr As BoxView.CElmMgr
            Dim bmp As Bitmap
            ' The background is set before rendering so the bitmap is filled with this element's
            ' color.
            oItemMgr = Me.MakeViewItem()
            oItemMgr.BgColor = Me.GetViewBgColor()
            bmp = oItemMgr.MakeBmpImage()
            Return bmp
        End Function


        ''' <summary>特定の大きさの Bitmap で置き換える。</summary>
        Public Function MakeBmpImage( ByVal v_szSize As Size ) As Bitmap
            Dim oItemMgr As BoxView.CElmMgr
            Dim bmp As Bitmap
            ' The same size goes to both layout and rendering, so the items are fitted to it
            ' rather than drawn at their natural size.
            oItemMgr = Me.MakeViewItem(v_szSize)
            oItemMgr.BgColor = Me.GetViewBgColor()
            bmp = oItemMgr.MakeBmpImage(v_szSize)
            Return bmp
        End Function

        Public Function GetCodeOrImage() As Object
            ' The result is either a String or a Bitmap, so callers must test its runtime type.
            If Me.IsText = True Then
                Return Me.MakeViewCode()
            Else
                ' A clone is rendered instead of this instance.
                Return CType( Me.Clone(), CActionBase ).MakeBmpImage()
            End If
        End Function

        ''' <summary>
        ''' The result is a String (code or the three-dot placeholder) or a CElmGrp; CActionCondProc
        ''' prefixes any string in its condition cell with its symbol, placeholder included.
        ''' </summary>
        Public Overridable Function GetCodeOrImage(ByVal v_szSize As Size) As Object
            If Me.IsText = True Then
                Return Me.MakeViewCode
            End If
            ' With NoNestedSeq set, non-text elements show the placeholder instead of a nested
            ' image.
            If LogicExp.CActionMaker.NoNestedSeq = True Then
                Return "..."
            End If
            Return Me.GetImage(v_szSize)
        End Function

        Public Function GetImage( ByVal v_szSize As Size ) As Object

            Dim oItem As New CViewItem

            oItem.Rect = New Rectangle( 0, 0, v_szSize.Width, v_szSize.Height )
            ' False lets a sequence holding one element show that element instead of a group
            ' symbol.
            Me.SetExpImgToBlkItem( oItem, False )
            Dim oMgr As New BoxView.CElmGrp
            oMgr.Items.Add( oItem )
            Return oMgr

        End Function

        Public Function GetImageTmp( ByVal v_szSize As Size, ByVal v_bMustBeImage As Boolean ) As Image
            ' A bitmap is made when the caller demands one or the element reports IsImgItem.
            Dim blImage As Boolean = v_bMustBeImage
            If blImage = False Then
                blImage = Me.IsImgItem
            End If
            Dim mgr As New BoxView.CElmMgr
            If blImage = True Then
                Dim recClone As CActionBase = CType( Me.Clone(), CActionBase )
                recClone.MakeViewItem( mgr )

                Dim bmp As Bitmap = mgr.MakeBmpImage()
                Dim bmpRet As New Bitmap( v_szSize.Width, v_szSize.Height )
                Dim g As Graphics = Graphics.FromImage( bmpRet )
                Dim br As New SolidBrush( Me.GetViewBgColor() )

                g.FillRectangle( br, 0, 0, v_szSize.Width, v_szSize.Height )
                Dim szHi As Size = v_szSize
                szHi.Height = szHi.Height - 20
                ' Example: for 200 by 100 the rendered view is stretched to 200 by 80 at y = 10,
                ' leaving 10-pixel bands of background color above and below.
                g.DrawImage( bmp, 0, 10, v_szSize.Width, szHi.Height )
                g.Dispose()
                br.Dispose()
                bmp.Dispose()
                Return bmpRet
            End If
            ' Without the image requirement, items are laid out at the requested size and rendered
            ' at that size.
            Me.MakeViewItem( mgr, v_szSize )
            Return mgr.MakeBmpImage( v_szSize )
        End Function

        ''' <summary>
        ''' Fills a view item by a fixed priority: group symbol for a sequence that must be an
        ''' image, then code text, then a table, and otherwise the symbol text with a group view.
        ''' ActionElm is always set so the item can draw this element's symbol.
        ''' </summary>
        Public Sub SetExpImgToBlkItem( ByVal oItem As CViewItem, ByVal v_bMustBeImage As Boolean )

            With oItem
                .ActionElm = Me
                .TblItem = Nothing
                .GrpItem = Nothing
                Dim bmp As Bitmap = Nothing
                .Txt = ""
                Dim blGrpSym As Boolean = False
                Dim recTgt As CActionBase = Me
                If Me.IsSeq = True Then
                    If v_bMustBeImage = True Then
                        blGrpSym = True
                    Else
                        ' A sequence not forced to be an image is unwrapped when it holds a single
                        ' element, and that element is shown in its place.
                        Dim recSeq As CLogicElement = CType( Me, CLogicElement )
                        If recSeq.IsSingleElm() = True Then
                            recTgt = recSeq.GetSingleElmExp()
                        End If
                    End If
                End If
                If blGrpSym = True Then
                    .Txt = recTgt.ExpSymbol(True)
                    .GrpItem = recTgt.MakeViewItemByGrp()
                    GoTo Os_End
                End If
                If recTgt.IsText = True Then
                    .Txt = recTgt.MakeViewCode
                    GoTo Os_End
                End If
                ' The table check reads this element's IsTblItem, while the table itself is built
                ' from recTgt.
                If Me.IsTblItem = True Then
                    .TblItem = recTgt.MakeTblItemIfTbl()
                    GoTo Os_End
                End If
                ' Fallback for anything not text or table: symbol label plus its drawing as a
                ' group.
                .Txt = recTgt.ExpSymbol
                .GrpItem = recTgt.MakeViewItemByGrp()
Os_End:
                .SetImageAsFill( bmp, .TextMargin )
            End With

        End Sub

        Public Overridable Function MakeTblItemIfTbl() As BoxView.CElmTableImg
			Return Nothing
		End Function

		Public Function MakeViewItemByGrp() As BoxView.CElmGrp
            ' A clone is laid out and turned into a group, so this element's own state is not used
            ' for layout.
            Return Me.Clone().MakeViewItem().MakeByItemGrp()
        End Function

		''' <summary>
		''' Non-text elements always count as having contents; text elements count only when their
		''' code is not blank. CActionCondProc uses this to collapse an empty row.
		''' </summary>
		Public Function HasContents() As Boolean
			If Me.IsText = False Then Return True
			If Me.MakeCode().Trim().Length > 0 Then Return True
			Return False
		End Function

		''' <summary>
		''' The diamond is centered on the rectangle's top-left point, not inside the rectangle: it
		''' reaches 10 pixels each way, so it spans 20 by 20. The last segment repeats the first to
		''' close the outline.
		''' </summary>
		Protected Sub pDrawIfSymbol( ByVal g As Graphics, ByVal v_rctArea As Rectangle )
			Dim x As Integer = v_rctArea.X
			Dim y As Integer = v_rctArea.Y
			Dim w As Integer = 10
			Dim h As Integer = 10
			Dim path As New GraphicsPath()
			path.AddLine( New Point( x - w, y ), New Point( x, y - h ) )
			path.AddLine( New Point( x, y - h ), New Point( x + w, y ) )
			path.AddLine( New Point( x + w, y ), New Point( x, y + h ) )
			path.AddLine( New Point( x, y + h ), New Point( x - w, y ) )
			path.AddLine( New Point( x - w, y ), New Point( x, y - h ) )
			Dim br As New SolidBrush( Me.GetViewBgColor() )
			g.FillPath( br, path )
			Dim pn As New Pen( Color.Gray, 1 )
			g.DrawPath( pn, path )
			pn.Dispose()
			br.Dispose()
			path.Dispose()
		End Sub

		''' <summary>
		''' A circle of radius 7 centered 5 pixels left of the area's X: the arc from 270 degrees
		''' and the arc from 90 degrees, each 180 degrees long, join into a full ring.
		''' </summary>
		Protected Sub pDrawLoopSymbol( ByVal g As Graphics, ByVal v_rctArea As Rectangle )
			Dim x As Integer = v_rctArea.X - 5
			Dim y As Integer = v_rctArea.Y
			Dim w As Integer = 7
			Dim h As Integer = 7

			Dim path As New GraphicsPath()
			path.AddArc( New Rectangle( x - w, y - h, ( w * 2 ), ( h * 2 ) ), 270, 180 )
			path.AddArc( New Rectangle( x - w, y - h, ( w * 2 ), ( h * 2 ) ), 90, 180 )
			Dim pn As New Pen( CCommon.GetColor( "a3d6cc" ), 6 )
			pn.StartCap = LineCap.Round
			Dim clc As CustomLineCap = Me.MakeLineCap( pMakeArrowCap() )
			pn.CustomEndCap = clc
			g.DrawPath( pn, path )

			Dim pnAry As New Pen( Color.Gray, 6 )
			Dim ary() As Single = {0.0F, 0.2F, 0.8F, 1.0F}
			pnAry.StartCap = pn.StartCap
			pnAry.CustomEndCap = clc
			' With bands 0 to 0.2 and 0.8 to 1, the gray pen draws only the two edges of the
			' 6-pixel stroke, outlining the colored ring drawn first; both pens share the arrow
			' end cap.
			pnAry.CompoundArray = ary
			g.DrawPath( pnAry, path )
			pnAry.Dispose()
			pn.Dispose()
			clc.Dispose()
			path.Dispose()

		End Sub

		''' <summary>
		''' The polygon is used as the cap's stroke path with no fill path. The caller owns the
		''' returned cap and must dispose it, as pDrawLoopSymbol does.
		''' </summary>
		Public Function MakeLineCap( ByVal pntfPori() As PointF ) As CustomLineCap

			Dim path As New GraphicsPath()

			path.AddPolygon( pntfPori )

			Dim clcSmpl As New CustomLineCap( Nothing, path )
			clcSmpl.SetStrokeCaps( LineCap.Round, LineCap.Round )

			Return clcSmpl
		End Function

		Private Function pMakeArrowCap() As PointF()

			' The bound 7 gives eight points; entries not assigned stay at the origin. Coordinates
			' are in units of pen width, with the row at -0.2 lying back along the line.
			Dim pntfPori( 7 ) As PointF

			pntfPori( 0 ) = New PointF( 0.0F, 0.0F )

			pntfPori( 2 ) = New PointF( 0.1F, -0.2F )
			pntfPori( 3 ) = New PointF( 0.0F, -0.2F )
			pntfPori( 4 ) = New PointF( -0.1F, -0.2F )

			pntfPori( 6 ) = New PointF( 0.0F, 0.0F )

			Return pntfPori
		End Function


		Public Overridable Function HasCode() As Boolean
			Return True
		End Function

		Public Overridable Function ChkForGen( ByVal v_oChkCtrl As CChk ) As Boolean
			Return True
		End Function

		Public Overrides Function ChkNmOnCode( ByVal v_sNm As String ) As Boolean
			' A name counts as used when it is found in the code this element generates.
			Return Me.pSearchWord( Me.MakeCode(), v_sNm )
		End Function

		Public Function ReplaceNmOnCode( ByVal v_sBefNm As String, ByVal v_sAftNm As String ) As Boolean

			' Always whole-word replacement; ReplaceStrOnCode lets the caller choose.
			Return Me.pReplaceNmOnCodeSub( v_sBefNm, v_sAftNm, True )

		End Function

		Public Function ReplaceStrOnCode( ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean ) As Boolean

			Return Me.pReplaceNmOnCodeSub(v_sBefNm, v_sAftNm, v_bWordRep )

		End Function

		Public Function ReplaceValGrpOnDt( ByVal v_recDt As Dt.CDt, ByVal v_recValGrpBef As Dt.CEnum, ByVal v_recValGrpAf As Dt.CEnum ) As Boolean
			Return Me.pReplaceValGrpOnDt( v_recDt, v_recValGrpBef, v_recValGrpAf )
		End Function

		Public Overridable Sub CodeRefactoring( ByVal v_acsLogicList As Mdl.Behavior.CBehaviorList )

		End Sub

		Public Overridable Sub GetStdList( ByVal v_acsStdList As Mdl.CBaseList )

		End Sub

		Public Overridable Sub GetExpElmList( ByVal v_acsElmList As Mdl.CBaseList )

		End Sub

        Public Function GetBgItem( ByVal v_szSize As Size ) As BoxView.CElm
            ' A full-size filled rectangle without frame, ignored by hit testing, used as the
            ' background layer.
            Dim oBoxItem As New BoxView.CElmBox
            oBoxItem.Shape = BoxView.CElmBox.ShapeMode.RECTANGLE
            oBoxItem.Size = v_szSize
            oBoxItem.BgColor = Me.GetViewBgColor()
            oBoxItem.NoBg = False
            oBoxItem.NoFrame = True
            oBoxItem.NoHitCheck = True
            Return oBoxItem
        End Function

        Public Function GetKindItem( ByVal v_szSize As Size ) As BoxView.CElm
            Return Me.GetKindItem(v_szSize, False)
        End Function

        Public Function GetKindItem( ByVal v_szSize As Size, ByVal v_bForce As Boolean ) As BoxView.CElm
            Dim szKind As Size = v_szSize

            ' Large areas get a fixed 22-pixel label row; smaller ones get half the height.
            ' Example: 30 gives 15, while 25 gives 12.5, which CInt rounds to the even 12.
            If szKind.Height > 40 Then
                szKind.Height = 22
            Else
                szKind.Height = CInt(szKind.Height / 2)
            End If
            Dim oBoxItem As New BoxView.CElmBox
            oBoxItem.Txt = Me.ExpSymbol(v_bForce)
            oBoxItem.Size = szKind
            oBoxItem.NoBg = True
            oBoxItem.NoFrame = True
            oBoxItem.NoHitCheck = True
            oBoxItem.AutoSize = True
            Return oBoxItem

        End Function

        ''' <summary>
        ''' Adds background and kind label as memos and returns the space left below the label.
        ''' Example: 200 by 100 with a label that keeps 22 pixels gives 200 by 77.
        ''' </summary>
        Public Function SetBgKindAndGetOffset( ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As Size ) As Size
            Dim oBgItem As BoxView.CElm = Me.GetBgItem(v_szSize)
            Dim oKindItem As BoxView.CElm
            v_oItemMgr.AddMemo(oBgItem)
            oKindItem = Me.GetKindItem(v_szSize)
            v_oItemMgr.AddMemo(oKindItem)
            Dim szOfs As Size = v_szSize
            szOfs.Height -= oKindItem.Rect.Height
            szOfs.Height -= 1
            Return szOfs
        End Function

        Public Sub SetBgKind(ByVal v_oItemMgr As BoxView.CElmMgr)
            v_oItemMgr.BgColor = Me.GetViewBgColor()
            ' A fixed 200 by 100 reference size, so the label height is always 22 here, before any
            ' auto-sizing.
            Dim oKindItem As BoxView.CElm = Me.GetKindItem(New Size(200, 100))
            v_oItemMgr.AddMemo(oKindItem)
        End Sub

        ''' <summary>
        ''' No value is assigned here, so the base returns False; overrides report whether any text
        ''' changed.
        ''' </summary>
        Protected Overridable Function pReplaceNmOnCodeSub( ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean ) As Boolean
		End Function

		Protected Overridable Function pReplaceValGrpOnDt( ByVal v_recDt As Dt.CDt, ByVal v_recValGrpBef As Dt.CEnum, ByVal v_recValGrpAf As Dt.CEnum ) As Boolean
			Return False
		End Function

        Public Overrides Sub SetMdlLink()
        End Sub

        ''' <summary>
        ''' Box item that, besides its text, can show a table or a group inside its content area and
        ''' the owning element's symbol.
        ''' </summary>
        Public Class CViewItem
			Inherits CComBoxviewItemBox

			Private m_elmAction As CActionBase
			Private m_oTblItem As BoxView.CElmTableImg
			Private m_oGrpItem As BoxView.CElmGrp

			Public Property ActionElm() As CActionBase
				Get
					Return Me.m_elmAction
				End Get
				Set( ByVal Value As CActionBase )
					Me.m_elmAction = Value
				End Set
			End Property

			Public Property TblItem() As BoxView.CElmTableImg
				Get
					Return m_oTblItem
				End Get
				Set(value As BoxView.CElmTableImg)
					m_oTblItem = value
				End Set
			End Property

			Public Property GrpItem() As BoxView.CElmGrp
				Get
					Return m_oGrpItem
				End Get
				Set(value As BoxView.CElmGrp)
					m_oGrpItem = value
				End Set
			End Property


			''' <summary>
			''' Draw order is table, then group, then the element's symbol, then the base
			''' foreground, so the symbol sits above the contents.
			''' </summary>
			Protected Overrides Sub pDrawForeGround( ByVal g As Graphics )
                If m_oTblItem Is Nothing = False Then
                    Dim rct As Rectangle = Me.pCalcContsArea()
                    With m_oTblItem
                        .Mgr = Me.Mgr
                        .Rect = rct
                        .DrawUpdate( g )
                    End With
                End If
                If Not GrpItem Is Nothing Then
                    Dim rct As Rectangle = Me.pCalcContsArea()
                    With GrpItem
                        .Mgr = Me.Mgr
                        .Rect = rct
                        .DrawItemToThisArea(g, rct)
                    End With
                End If
                If Me.m_elmAction Is Nothing = False Then
					Me.m_elmAction.DrawSymbol( g, Me.pCalcModArea( Me.ClientArea ) )
				End If
				MyBase.pDrawForeGround( g )
			End Sub

			Private Function pCalcContsArea() As Rectangle
				Dim rct As Rectangle = Me.pCalcModArea( Me.ClientArea )

				If Me.Txt.Length > 0 Then
					' When Txt is non-empty, ActionElm must be set, because its kind label gives
					' the height to skip.
					Dim iHi As Integer = Me.m_elmAction.GetKindItem( rct.Size ).Rect.Height
                    iHi -= 7
                    ' The contents start 7 pixels less than the label height below the top.
                    ' Example: a 22-pixel label in a 100-pixel area leaves 85 pixels starting 15
                    ' pixels down.
                    rct = New Rectangle( rct.Left, rct.Top + iHi, rct.Width, rct.Height - iHi )
                End If
				Return rct
			End Function

            ''' <summary>
            ''' By default the item is a light-yellow rectangle.
            ''' </summary>
            Public Sub New()
                ' Every new item gets these defaults until its creator overrides them.
                Me.BgColor = Color.LightYellow
                Shape = BoxView.CElmBox.ShapeMode.RECTANGLE
            End Sub
		End Class
	End Class
End Namespace
