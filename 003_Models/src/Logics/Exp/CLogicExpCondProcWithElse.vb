' Adds an else branch to a condition-and-process element, so its code becomes an if with an
' optional else. The condition and the main process come from the base class, and m_recElseProcExp
' holds the branch that runs when the condition is false. Each override calls the base member
' first and then applies the same step to the else branch: defaults, parent links, declarations,
' counters, copy, diff, save, load, search and replace. For display, the element lays out a
' four-row, three-column table with the condition at the top and the T and F branches in the rows
' below.
Imports BoxView
Imports Models.Mdl
Imports Models.Mdl.Sb
Imports Util
Imports Models.Mdl.CBaseElm
Imports Models.Mdl.Worker.Dt
Imports Models.CodeGen
Imports Util.CXml
Imports Models.CodeGen.CCom.MakeBlock


Namespace Logics.Exp
''' <summary>
'''  Behavior of cond unit has proc and else proc
''' </summary>
''' <remarks></remarks>
Public Class CLogicExpCondProcWithElse
   Inherits CActionCondProc


   Private m_recElseProcExp As CLogicElement
   Public Property ElseProcExp As CLogicElement
      Get
         Return m_recElseProcExp
      End Get
      Set(v_recElseProcExp As CLogicElement)
         m_recElseProcExp = v_recElseProcExp
      End Set
   End Property

   Public Overrides ReadOnly Property ExpSymbol() As String
      Get
         Return "If"
      End Get
   End Property

   Public Sub MakeByCode(v_sCond As String, v_sCode As String, v_sElseCode As String)
      ' The condition, the process and the else branch each rebuild themselves from their own code
      ' string, in that order.
      Me.Cond.ImportCode(v_sCond)
      Me.ProcExp.ImportCode(v_sCode)
      Me.ElseProcExp.ImportCode(v_sElseCode)
   End Sub

   Public Overrides Sub SetParentBehaviorInfoToChild()
      MyBase.SetParentBehaviorInfoToChild()
      ' Gives the else branch the same parent behavior info that the base gives its own children.
      m_recElseProcExp.SetParentBehaviorInfoWithChild(Me.ParentBehaviorInfo)
   End Sub

   Public Overrides Sub SetDefaultInfo()
      MyBase.SetDefaultInfo()
      m_recElseProcExp.SetDefaultInfo()
      m_recElseProcExp.SetParentBehaviorInfoWithChild(Me.ParentBehaviorInfo)
      With MyBase.TblSize
         ' Sets up 4 rows and 3 columns to match the (3, 2) arrays in MakeTblItem. Row 0 holds the
         ' condition, row 1 has a height of 0 so it is hidden, and rows 2 and 3 hold the T and F
         ' branches. Column 0 has a width of 0, column 1 (width 30) holds the T and F labels, and
         ' column 2 (width 200) holds the code.
         .SetRowClm(3 + 1, 2 + 1)
         .CellHeightAry(0) = 100
         .CellHeightAry(1) = 0
         .CellHeightAry(2) = 100
         .CellHeightAry(3) = 100

         .CellWidthAry(0) = 0
         .CellWidthAry(1) = 30
         .CellWidthAry(2) = 200
      End With
   End Sub

   ''' <summary>
   '''  Create unit of edit control
   ''' </summary>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Overrides Function CreateEditCtrl() As TActionBase
      Return New TActionCondProcWithElse
   End Function


   Public Overrides Function MakeCode() As String
      Dim ifModule As IfModule = New IfModule()
      ' The condition and the main process form the if part.
      ifModule.AddIfElse(Me.Cond.MakeCode(), Me.ProcExp.MakeCode())
      Dim sElseCode As String = Me.ElseProcExp.MakeCode()
      ' An else branch whose code is blank or only whitespace adds no else clause, so the result
      ' is then a plain if.
      If sElseCode.Trim.Length > 0 Then
         ifModule.AddElse(sElseCode)
      End If
      Return ifModule.GetCode()
   End Function


   Public Overrides Sub SetVarConstCodeForBehavior( _
         v_oFunc As CodeStruct.SimpleCode.CFunc _
         )
      '   set ProcExp variant decral
      MyBase.SetVarConstCodeForBehavior(v_oFunc)

      m_recElseProcExp.SetVarConstCodeForBehavior(v_oFunc)
   End Sub


   Public Overrides Sub MakeCounterInfo(v_oMdlCtrl As CCtlr, ByVal v_bIsJavaLike As Boolean)
      MyBase.MakeCounterInfo(v_oMdlCtrl, v_bIsJavaLike)
      Me.m_recElseProcExp.MakeCounterInfo(v_oMdlCtrl, v_bIsJavaLike)
   End Sub


   ''' <summary>
   ''' Copy
   ''' </summary>
   ''' <param name="v_mdlData"></param>
   Public Overrides Sub Copy(v_mdlData As CBaseElm)
      MyBase.Copy(v_mdlData)

      Dim sndData As CLogicExpCondProcWithElse = DirectCast(v_mdlData, CLogicExpCondProcWithElse)
      ' Gives the argument a clone of this object's else branch rather than a shared reference.
      ' The clone's parent is then set to the argument's own parent info.
      sndData.m_recElseProcExp = DirectCast(Me.m_recElseProcExp.Clone, CLogicElement)
      sndData.m_recElseProcExp.ParentBehaviorInfo = sndData.ParentBehaviorInfo
      sndData = Nothing
   End Sub

   Public Overrides Function HasDiff( _
         v_mdlData As CBaseElm _
         ) As Boolean
      Dim bDiff As Boolean = False
      If MyBase.HasDiff(v_mdlData) = True Then
         bDiff = True
      ElseIf DirectCast(v_mdlData, CLogicExpCondProcWithElse).m_recElseProcExp.HasDiff( _
            DirectCast(Me.m_recElseProcExp, CBaseElm) _
            ) = True Then
         bDiff = True
      Else
         bDiff = False
      End If

      Return bDiff
   End Function

   Public Overrides Sub SetInfoToNode(v_ndGroup As NodeGroup)
      MyBase.SetInfoToNode(v_ndGroup)

      With v_ndGroup
         ' The else branch is saved in its own ELSE_PROC_EXP group after the base data.
         Me.m_recElseProcExp.SetInfoToNode(.AddGroup("ELSE_PROC_EXP"))
      End With
   End Sub

   Public Overrides Sub GetInfoByNode(v_ndGroup As NodeTree)
      MyBase.GetInfoByNode(v_ndGroup)

      With v_ndGroup
         ' Data without an ELSE_PROC_EXP group loads without error and keeps the else branch it
         ' already had.
         If .ChildExists("ELSE_PROC_EXP") = True Then
            Me.m_recElseProcExp.GetInfoByNode(DirectCast(.GetChild("ELSE_PROC_EXP"), NodeTree))
         End If
      End With
   End Sub

   Public Overrides Sub SetMdlLink()
      MyBase.SetMdlLink()
      Me.m_recElseProcExp.SetMdlLink()
   End Sub


   Public Overrides Sub ExchangeExpInf(v_eTypeFr As EElmType, v_recExpFr As CActionBase)
      MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)
   End Sub

   Protected Overrides Sub pMakeViewItem(v_oItemMgr As CElmMgr)

      '   Make If table
      Dim ifTblElm As CElmTableImg = Me.MakeTblItem(DirectCast(Me.TblSize.Clone, CTblSize))
      v_oItemMgr.AddItem(ifTblElm)
   End Sub

   Protected Overrides Sub pMakeViewItem(v_oItemMgr As CElmMgr, v_szSize As Size)
      ' The zoomed version builds the table from TblSize scaled to the requested size.
      Dim oModTblSize As CTblSize = Me.TblSize.ZoomedSize(v_szSize)
      Dim ifTblElm As CElmTableImg = Me.MakeTblItem(oModTblSize)
      v_oItemMgr.AddItem(ifTblElm)
   End Sub


   '''=================================================================================
   ''' <summary>
   '''   get layout table info in object
   ''' </summary>
   ''' <returns></returns>
   '''=================================================================================
   Public Overrides Function MakeTblItem(
         ByVal v_oModTblSize As CTblSize _
         ) As CElmTableImg

      Dim oTbl As New CElmTableImg

      With v_oModTblSize
         oTbl.InitCellSize(.CellWidthAry, .CellHeightAry)
      End With

      '   set cond
      Dim oStrAry(3, 2) As Object           ' element string
      Dim oColorAry(3, 2) As Object
      With v_oModTblSize
         ' The condition is drawn at the table's full width and the height of row 0.
         Dim oTblSize As New Size( _
                     v_oModTblSize.GetTotalWidth, .CellHeightAry(0)
                     )
         oStrAry(0, 2) = Me.Cond.GetCodeOrImage(oTblSize)
         ' Only string results are wrapped with the symbol, and only when symbol view is on. For
         ' example, "a > 0" becomes "If ( a > 0 )". Image results are left unchanged.
         If oStrAry(0, 2).GetType.Equals(GetType(String)) = True And m_bNoSymbolView = False Then
            oStrAry(0, 2) = Me.ExpSymbol & " ( " & oStrAry(0, 2) & " )"
         End If
         oColorAry(0, 2) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_COND)

         ' Row 2 is the true branch and row 3 is the false branch. Each row has its label in
         ' column 1 and its branch code or image in column 2, sized to that cell.
         oStrAry(2, 1) = "T"
         oColorAry(2, 1) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.COND_T)
         oStrAry(2, 2) = Me.ProcExp.GetCodeOrImage( .GetCellSize(2, 2) )
         oColorAry(2, 2) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)

         oStrAry(3, 1) = "F"
         oColorAry(3, 1) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.COND_F)
         oStrAry(3, 2) = Me.ElseProcExp.GetCodeOrImage( .GetCellSize(3, 2) )
         oColorAry(3, 2) = Me.GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)
      End With

      oTbl.SetByTbl(oStrAry)
      oTbl.SetColorTbl(oColorAry)
      oTbl.SetAlign(2, 1, CElmTable.ETextAlign.TOP_LEFT)
      oTbl.SetAlign(3, 1, CElmTable.ETextAlign.TOP_LEFT)

      Return oTbl
   End Function

   Public Overrides Sub Extract(v_rctMine As Rectangle, v_oItemMgr As CElmMgr)
      ' Only a branch that is not text is extracted. Both branches use this element's rectangle
      ' moved 10 to the right of its right edge and 10 below its top, with the size unchanged.
      If Me.ProcExp.IsText = False Then
         Dim rctProc As Rectangle = v_rctMine
         rctProc.Location = New System.Drawing.Point(v_rctMine.Right + 10, v_rctMine.Top + 10)
         Me.ProcExp.Extract(rctProc, v_oItemMgr)
      End If

      If Me.ElseProcExp.IsText = False Then
         Dim rctProc As Rectangle = v_rctMine
         rctProc.Location = New System.Drawing.Point(v_rctMine.Right + 10, v_rctMine.Top + 10)
         Me.ElseProcExp.Extract(rctProc, v_oItemMgr)
      End If
   End Sub

   Public Overrides Function MakeSearchInfoList(
         ByVal v_sSearch As String, _
         ByVal v_lstInfoList As CComMdlViewInfoList, _
         ByVal v_mdlViewData As CBaseElm _
         ) As Integer
      ' The match count is the base count plus the else branch's count.
      Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
            Me.m_recElseProcExp.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
   End Function

   Public Overrides Function ReplaceMdlInfo(
         ByVal v_sSearch As String, _
         ByVal v_sReplace As String _
         ) As Integer
      Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
            Me.m_recElseProcExp.ReplaceMdlInfo(v_sSearch, v_sReplace)
   End Function

   ''' <summary>
   ''' replace title on code
   ''' </summary>
   ''' <param name="v_sCode"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
      Dim sRep As String = v_sCode
      sRep = MyBase.ReplaceTitleOnCode(sRep)
      ' The code passes through the base title replacement first and then through the else
      ' branch's replacement.
      sRep = m_recElseProcExp.ReplaceTitleOnCode(sRep)
      Return sRep
   End Function


   Protected Overrides Function pReplaceNmOnCodeSub( _
         v_sBefNm As String, _
         v_sAftNm As String, _
         v_bWordRep As Boolean _
         ) As Boolean

      Dim bRepOk As Boolean = False
      ' Both parts are always processed, so the else branch is still processed after the base
      ' reports a replacement.
      If MyBase.pReplaceNmOnCodeSub(v_sBefNm, v_sAftNm, v_bWordRep) = True Then bRepOk = True

      If m_recElseProcExp.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then
         bRepOk = True
      End If

      Return bRepOk
   End Function

   ''' <summary>
   ''' replace value group
   ''' </summary>
   ''' <param name="v_recDt">Dt of target</param>
   ''' <param name="v_recValGrpBef">replace before value group</param>
   ''' <param name="v_recValGrpAf">replace after value group</param>
   ''' <returns>true:change exists false:change none</returns>
   Protected Overrides Function pReplaceValGrpOnDt( _
         v_recDt As CDt _
         , v_recValGrpBef As CEnum _
         , v_recValGrpAf As CEnum _
         ) As Boolean

      Dim bChgRslt As Boolean = False
      If MyBase.pReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then
         bChgRslt = True
      End If

      ' The else branch is processed even when the base already reported a change, and either
      ' change makes the result True.
      If m_recElseProcExp.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then
         bChgRslt = True
      End If

      Return bChgRslt
   End Function

   Protected Overrides Function pCreateClone() As CBaseElm
      Return GetNewRec()
   End Function

   Friend Shared Function GetNewRec() As CBaseElm
      Return New CLogicExpCondProcWithElse
   End Function

   Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
      Return CApConf.ELogicExpColor.COND_WITH_ELSE_UNIT
   End Function

   Public Sub New()
      ' Marks the element as an if/else type and creates the else branch. SetDefaultInfo, Copy and
      ' the other overrides rely on that branch existing.
      m_eElmType = EElmType.G_IF_ELSE
      Me.m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_COND_TF
      m_recElseProcExp = DirectCast(CLogicElement.GetNewRec, CLogicElement)
   End Sub
End Class
End Namespace
