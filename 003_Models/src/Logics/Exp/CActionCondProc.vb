' Models a conditional action made of a condition (CActionCond) and a body (CLogicElement). The
' element creates both in its constructor and deep-copies them in Copy. Parent propagation,
' defaults, XML persistence, search, replacement and comparison go to both children. Import,
' variable setup, counter info, title replacement and extraction go only to the body. Its display
' is a two-row, one-column table: the condition row, prefixed with the If symbol when it is text,
' above the body row, with an empty row collapsed to 3 pixels.
Imports System.Drawing
Imports CodeStruct.SimpleCode
Imports Models.CodeGen
Imports Models.Mdl.Worker
Imports Util

Namespace Logics.Exp
	Public Class CActionCondProc
		Inherits CActionGeneralProc


		''' <summary>
		''' When True, a text condition is shown without the symbol prefix; the constructor sets it
		''' to False.
		''' </summary>
		Protected m_bNoSymbolView As Boolean

		Private m_recCond As CActionCond
		Private m_recProcExp As CLogicElement

		Public Overrides ReadOnly Property ExpSymbol() As String
			Get
				Return "If"
			End Get
		End Property

		Public Property Cond() As CActionCond
			Get
				Return Me.m_recCond
			End Get
			Set( ByVal Value As CActionCond )
				Me.m_recCond = Value
			End Set
		End Property
		Public Property ProcExp() As CLogicElement
			Get
				Return Me.m_recProcExp
			End Get
			Set( ByVal Value As CLogicElement )
				Me.m_recProcExp = Value
			End Set
		End Property

		Public Overrides ReadOnly Property IsTblItem() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides Function HasCode() As Boolean

			' Both children are created in the constructor, so neither check meets Nothing unless
			' a setter has replaced a child.
			If Me.m_recCond.HasCode() = True Then Return True
			If Me.m_recProcExp.HasCode() = True Then Return True
			Return False

		End Function

		Public Overrides Sub SetParentBehaviorInfoToChild()

			MyBase.SetParentBehaviorInfoToChild()
			Me.m_recCond.SetParentBehaviorInfoWithChild( Me.ParentBehaviorInfo )
			Me.m_recProcExp.SetParentBehaviorInfoWithChild( Me.ParentBehaviorInfo )

		End Sub

		Public Overrides Sub SetDefaultInfo()

			MyBase.SetDefaultInfo()

			Me.m_recCond.SetDefaultInfo()
			Me.m_recProcExp.SetDefaultInfo()

			' Pushed again after the children's defaults so they keep the current group.
			Me.SetParentBehaviorInfoToChild()

			With Me.TblSize
				' Two rows in one column: 40 pixels for the condition, 50 for the body, and 200
				' wide.
				.SetRowClm( 2, 1 )
				.CellHeightAry( 0 ) = 40
				.CellHeightAry( 1 ) = 50
				.CellWidthAry( 0 ) = 200
			End With

		End Sub

		Public Overrides Function CreateEditCtrl() As TActionBase
			Return New TActionCondProc()
		End Function

		Public Overrides Sub Copy( ByVal v_mdlData As Mdl.CBaseElm )

			MyBase.Copy( v_mdlData )

			Dim exp As CActionCondProc = CType( v_mdlData, CActionCondProc )
			exp.m_recCond = CType( Me.m_recCond.Clone(), CActionCond )
			' MyBase.Copy has already given exp this element's group, so the cloned children join
			' the same group.
			exp.Cond.ParentBehaviorInfo = exp.ParentBehaviorInfo
			exp.m_recProcExp = CType( Me.m_recProcExp.Clone(), CLogicElement )
			exp.ProcExp.ParentBehaviorInfo = exp.ParentBehaviorInfo

		End Sub

		Public Overrides Function HasDiff( ByVal v_mdlData As Mdl.CBaseElm ) As Boolean

			With CType( v_mdlData, CActionCondProc )

				If MyBase.HasDiff( v_mdlData ) = True Then
					' A difference found by the base comparison counts only if ChkDiffByPercent
					' also reports a table-size difference; the children are compared in every
					' case.
					If Me.TblSize.ChkDiffByPercent( .TblSize ) = True Then
						Return True
					End If
				End If

				If .m_recCond.HasDiff( Me.m_recCond ) = True Then Return True

				If .m_recProcExp.HasDiff( Me.m_recProcExp ) = True Then Return True

			End With

			Return False

		End Function

		Public Overrides Sub SetInfoToNode( ByVal v_ndGroup As CXml.NodeGroup )

			MyBase.SetInfoToNode( v_ndGroup )

			With v_ndGroup
				' The group names COND and PROC_EXP must match those read in GetInfoByNode.
				Me.m_recCond.SetInfoToNode( .AddGroup( "COND" ) )
				Me.m_recProcExp.SetInfoToNode( .AddGroup( "PROC_EXP" ) )
			End With

		End Sub

		Public Overrides Sub GetInfoByNode( ByVal v_ndGroup As Util.CXml.NodeTree )

			MyBase.GetInfoByNode( v_ndGroup )

			With v_ndGroup
				' A missing group leaves that child as it is, so older data without one still
				' loads.
				If .ChildExists( "COND" ) = True Then
					Me.m_recCond.GetInfoByNode( .GetChild( "COND" ) )
				End If
				If .ChildExists( "PROC_EXP" ) = True Then
					Me.m_recProcExp.GetInfoByNode( .GetChild( "PROC_EXP" ) )
				End If
			End With

		End Sub

		Public Overrides Sub SetMdlLink()

			MyBase.SetMdlLink()

			Me.m_recCond.SetMdlLink()
			Me.m_recProcExp.SetMdlLink()

		End Sub

		Public Overrides Function MakeCode() As String
			Dim ifm As New CCom.MakeBlock.IfModule()
			' Generates one if block with the condition's code as the test and the body's code
			' inside it.
			ifm.AddIfElse( Me.m_recCond.MakeCode, Me.m_recProcExp.MakeCode() )
			Return ifm.GetCode()
		End Function

		Public Overrides Sub SetVarConstCodeForBehavior( ByVal v_oFunc As CFunc )
			Me.m_recProcExp.SetVarConstCodeForBehavior( v_oFunc )
		End Sub

		Public Overrides Sub MakeCounterInfo( ByVal v_oMdlCtrl As Mdl.CCtlr, ByVal v_bIsJavaLike As Boolean )

			Me.m_recProcExp.MakeCounterInfo( v_oMdlCtrl, v_bIsJavaLike )

		End Sub

		Public Overrides Sub ExchangeExpInf( ByVal v_eTypeFr As EElmType, ByVal v_recExpFr As CActionBase )

			Select Case v_eTypeFr

				' Condition-and-body kinds hand over their children by reference, not by clone, so
				' both elements then share them. Other kinds are passed to the body, which
				' converts them through code text.
				Case EElmType.G_IF, EElmType.G_IF_ELSE, EElmType.LOOP_WHILE
					With CType( v_recExpFr, CActionCondProc )
						Me.m_recCond = .Cond
						Me.m_recProcExp = .ProcExp
					End With
				Case Else

					Me.m_recProcExp.ExchangeExpInf( v_eTypeFr, v_recExpFr )

			End Select

		End Sub

		Public Overrides Sub ImportCode( ByVal v_sCode As String )

			' Imported code always lands in the body; MakeByCode fills the condition too.
			Me.m_recProcExp.ImportCode( v_sCode )

		End Sub

		Public Sub MakeByCode( ByVal v_sCond As String, ByVal v_sCode As String )

			Me.m_recCond.ImportCode( v_sCond )
			Me.m_recProcExp.ImportCode( v_sCode )

		End Sub


		Public Overrides Sub GetStdList( ByVal v_acsStdList As Mdl.CBaseList )
			Me.m_recProcExp.GetStdList( v_acsStdList )
		End Sub

		'----------------------------------------------------------------------------------------
        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
            ' A clone is passed because MakeTblItem edits the size it receives, which would
            ' otherwise change the stored TblSize.
            Dim oBlkTbl As BoxView.CElmTableImg = Me.MakeTblItem((Me.TblSize.Clone()))
            v_oItemMgr.AddItem(oBlkTbl)
        End Sub

        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As Size)
            ' The zoomed size is a separate object, so MakeTblItem's edits leave TblSize
            ' unchanged.
            Dim tsTmp As Mdl.Sb.CTblSize = Me.TblSize.ZoomedSize(v_szSize)
			Dim oBlkTbl As BoxView.CElmTableImg = Me.MakeTblItem( tsTmp )
			v_oItemMgr.AddItem(oBlkTbl)
		End Sub

        Public Overrides Function MakeTblItemIfTbl() As BoxView.CElmTableImg
            Return Me.MakeTblItem((Me.TblSize.Clone()))
        End Function

        Public Overridable Function MakeTblItem( ByVal v_oModTblSize As Mdl.Sb.CTblSize ) As BoxView.CElmTableImg

			Dim oCondProcTbl As New BoxView.CElmTableImg()

			'-------------------------------------------------------------------
			With v_oModTblSize
				' The first column and first row each lose one pixel before the cells are set.
				.CellWidthAry( 0 ) -= 1
				.CellHeightAry( 0 ) -= 1

				' An empty row shrinks to 3 pixels and the other row takes the rest of the total
				' height. The condition is checked first, so if both are empty the condition row
				' is the one collapsed.
				If Me.m_recCond.HasContents() = False Then
					.CellHeightAry( 0 ) = 3
					.CellHeightAry( 1 ) = .GetTotalHeight - 3
				ElseIf Me.m_recProcExp.HasContents() = False Then
					.CellHeightAry( 1 ) = 3
					.CellHeightAry( 0 ) = .GetTotalHeight - 3
				End If

				oCondProcTbl.InitCellSize( .CellWidthAry, .CellHeightAry )
			End With
			'-------------------------------------------------------------------
			Dim oCondBkImgs( 1, 0 ) As Object
			' Both arrays are two rows by one column: the first holds each cell's content, the
			' second its background color.
			Dim oCondProcBkImgs( 1, 0 ) As Object

			With v_oModTblSize

				oCondBkImgs( 0, 0 ) = Me.m_recCond.GetCodeOrImage( .GetCellSize( 0, 0 ) )
				' Only a string result gets the prefix. Example: a condition whose code is x > 0
				' becomes "If ( x > 0 )", while an image result is left alone.
				If oCondBkImgs( 0, 0 ).GetType().Equals( GetType( System.String ) ) And Not m_bNoSymbolView Then
					oCondBkImgs( 0, 0 ) = Me.ExpSymbol & " ( " & oCondBkImgs( 0, 0 ) & " )"
				End If
				' Condition row and body row use different configured colors, so they stay apart
				' even when both show text.
				oCondProcBkImgs( 0, 0 ) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_COND)

				oCondBkImgs( 1, 0 ) = Me.m_recProcExp.GetCodeOrImage( .GetCellSize( 1, 0 ) )
				oCondProcBkImgs( 1, 0 ) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)

			End With

			oCondProcTbl.SetByTbl( oCondBkImgs )
			oCondProcTbl.SetColorTbl( oCondProcBkImgs )

			Return oCondProcTbl
		End Function

		'----------------------------------------------------------------

		Public Overrides Sub DrawSymbol( ByVal g As Graphics, ByVal v_rctArea As Rectangle )
			MyBase.DrawSymbol( g, v_rctArea )
			Me.pDrawIfSymbol( g, v_rctArea )

		End Sub

		Public Overrides Function MakeSearchInfoList( ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm ) As Integer

			Dim iCnt As Integer

			iCnt = MyBase.MakeSearchInfoList( v_sSearch, v_lstInfoList, v_mdlViewData )
			iCnt += Me.m_recCond.MakeSearchInfoList( v_sSearch, v_lstInfoList, v_mdlViewData )
			iCnt += Me.m_recProcExp.MakeSearchInfoList( v_sSearch, v_lstInfoList, v_mdlViewData )

			Return iCnt

		End Function


		Public Overrides Sub Extract( ByVal v_rctMine As Drawing.Rectangle, ByVal v_oItemMgr As BoxView.CElmMgr )

			' Only a body shown as a drawing is extracted. It is placed at the same size, 300
			' pixels right of this element's right edge and 10 pixels lower: from (10, 20, 100,
			' 50) it goes to (410, 30).
			If Me.ProcExp.IsText = False Then
				Dim rct As Rectangle = v_rctMine
				rct.Location = New Point( v_rctMine.Right + 300, v_rctMine.Top + 10 )
				Me.ProcExp.Extract( rct, v_oItemMgr )
			End If

		End Sub

		'----------------------------------------------------------------

		Public Overrides Function ReplaceMdlInfo( ByVal v_sSearch As String, ByVal v_sReplace As String ) As Integer

			Dim iCnt As Integer

			iCnt = MyBase.ReplaceMdlInfo( v_sSearch, v_sReplace )

			iCnt += Me.m_recCond.ReplaceMdlInfo( v_sSearch, v_sReplace )

			iCnt += Me.m_recProcExp.ReplaceMdlInfo( v_sSearch, v_sReplace )

			Return iCnt

		End Function

		Public Overrides Function ReplaceTitleOnCode( ByVal v_sCode As String ) As String

			Dim sAft As String = v_sCode

			sAft = Me.m_recProcExp.ReplaceTitleOnCode( sAft )

			Return sAft

		End Function

        Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean

            Dim blChanged As Boolean = False

            ' Both children are always tried, without stopping at the first change, so a name is
            ' replaced in condition and body alike.
            If Me.m_recCond.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then
                blChanged = True
            End If

            If Me.m_recProcExp.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then
                blChanged = True
            End If

            Return blChanged

        End Function

        Protected Overrides Function pReplaceValGrpOnDt(ByVal v_recDt As Dt.CDt, ByVal v_recValGrpBef As Dt.CEnum, ByVal v_recValGrpAf As Dt.CEnum) As Boolean

            Dim blChanged As Boolean = False


            ' As in pReplaceNmOnCodeSub, both children are processed and one flag reports whether
            ' either changed.
            If Me.m_recCond.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then
                blChanged = True
            End If

            If Me.m_recProcExp.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then
                blChanged = True
            End If


            Return blChanged

        End Function


        '--------   基本動作   --------
        'コピーの実行
        Protected Overrides Function pCreateClone() As Mdl.CBaseElm
            ' Creates the blank instance used when this element is cloned.
            Return CActionCondProc.GetNewRec()
        End Function

        Public Shared Function GetNewRec() As Mdl.CBaseElm
			Return New CActionCondProc()
		End Function

		Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
			Return CApConf.ELogicExpColor.COND_UNIT
		End Function


        ''' <summary>
        ''' The constructor is protected, so new instances come from GetNewRec.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            m_bNoSymbolView = False
            Me.m_eElmType = EElmType.G_IF
            Me.m_sMdlDscn = CWordResLogics.Inst().ELM_LOGIC_COND()

            ' Both children exist from construction, which the forwarding methods rely on.
            Me.m_recCond = CType( CActionCond.GetNewRec(), CActionCond )
            Me.m_recProcExp = CType( CLogicElement.GetNewRec(), CLogicElement )

        End Sub
    End Class

End Namespace
