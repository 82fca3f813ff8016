' Holds a condition table: one target string per column, plus a CObjTbl grid of CActionCond cells
' whose rows are patterns and whose columns match the targets. The row and column editing methods
' keep the target array as long as the grid's column count, and DebguClmChk checks that rule.
' MakeCode turns each row into a single condition by joining its cells with &&. The search,
' replace, save, load, copy and diff methods all process the targets first and then every cell. A
' new instance has no targets until ResetTbl, AddClm or GetInfoByNode supplies them.
Option Strict On
Imports BoxView
Imports Models.CodeGen
Imports Models.Mdl
Imports Models.Mdl.CBaseElm
Imports Models.Mdl.Worker.Dt
Imports Util
Imports Util.CXml
Imports Util.CCommon


Namespace Logics.Exp
Public Class CCodeTblCond
   Inherits CCodeTblBase

#Region "Property"
   '''=============================================================================================
   '''   private member
   '''=============================================================================================
   Private m_saTargetAry() As String
   ''' <summary>
   ''' Grid indexed as (pattern row, target column), so RowCnt is PtrnCnt and ClmCnt must equal
   ''' TargetCnt.
   ''' </summary>
   Private m_oCondTbl As CObjTbl

   '''=============================================================================================
   '''   Target
   '''=============================================================================================
   '''*******************************************************************************
   ''' <summary>
   '''   count of target
   ''' <para>
   '''   If count of target is 0,then invalid DCT
   ''' </para>
   ''' </summary>
   '''*******************************************************************************
   Public Overrides ReadOnly Property TargetCnt() As Integer
      Get
         Return m_saTargetAry.Length
      End Get
   End Property

   Public Overrides ReadOnly Property PtrnCnt() As Integer
      Get
         Return m_oCondTbl.RowCnt
      End Get
   End Property

   Default Public Overrides Property Target(v_iClm As Integer) As Object
      Get
         ' Throws IndexOutOfRangeException for a column outside 0 to TargetCnt - 1. The setter
         ' turns the value into a string with CStr.
         Return m_saTargetAry(v_iClm)
      End Get
      Set(v_oCode As Object)
         m_saTargetAry(v_iClm) = CStr(v_oCode)
      End Set
   End Property

   Public ReadOnly Property TargetAry() As String()
      Get
         Return m_saTargetAry
      End Get
   End Property

   '''=============================================================================================
   '''   "under judgement index value" at row, clm
   '''=============================================================================================
   Public Property Cond(v_iRow As Integer, v_iClm As Integer) As CActionCond
      Get
         ' The DirectCast throws if a cell holds some other type. A cell cleared to Nothing
         ' returns Nothing.
         Return DirectCast(m_oCondTbl.Val(v_iRow, v_iClm), CActionCond)
      End Get
      Set(v_oCond As CActionCond)
         m_oCondTbl.Val(v_iRow, v_iClm) = v_oCond
      End Set
   End Property

   Public Overrides Property Cell(v_iRow As Integer, v_iClm As Integer) As Object
      Get
         Return Cond(v_iRow, v_iClm)
      End Get
      Set(v_oCode As Object)
         Cond(v_iRow, v_iClm) = CType(v_oCode, CActionCond)
      End Set
   End Property
#End Region

   ''' <summary>
   ''' Reset table
   ''' </summary>
   Public Overrides Sub ResetTbl(v_iTargetCnt As Integer, v_iPtrnCnt As Integer)
      ' A target count of 0 gives ReDim (-1), an empty array, so TargetCnt becomes 0 and the fill
      ' loops do not run.
      ReDim m_saTargetAry(v_iTargetCnt - 1)
      For ix As Integer = 0 To v_iTargetCnt - 1
         m_saTargetAry(ix) = ""
      Next

      ' The grid takes the pattern count as rows and the target count as columns, the reverse
      ' order of this method's parameters.
      m_oCondTbl.ResetTbl(v_iPtrnCnt, v_iTargetCnt)
      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            ' Cells made here get only default info and no parent link. SetLogicRefWithChild or
            ' Copy can add the link later.
            Dim recCond As CActionCond = DirectCast(CActionCond.GetNewRec, CActionCond)
            recCond.SetDefaultInfo()
            m_oCondTbl.Val(iRow, iClm) = recCond
         Next
      Next
   End Sub


   ''' <summary>
   ''' 行を追加する
   ''' </summary>
   Public Overrides Sub AddRow()
      m_oCondTbl.AddRow()

      ' Treats the last row as the one just added by CObjTbl.AddRow and fills each of its columns
      ' with a linked default condition.
      Dim iRow As Integer = PtrnCnt - 1
      For iClm As Integer = 0 To TargetCnt - 1
         Cond(iRow, iClm) = pMakeNewCond()
      Next
   End Sub



   Public Overrides Sub AddClm()
      m_oCondTbl.AddClm()

      ' The column count read after AddClm is the new count. For example, 2 columns become 3, and
      ' cells and targets are written at index 2.
      Dim iClmCnt As Integer = m_oCondTbl.ClmCnt
      For iRow As Integer = 0 To m_oCondTbl.RowCnt - 1
         m_oCondTbl.Val(iRow, iClmCnt - 1) = pMakeNewCond()
      Next

      ' The target array grows by going through a temporary copy, so ["a","b"] becomes
      ' ["a","b",""] and keeps the same length as the grid.
      Dim saTargetAry(iClmCnt - 1) As String
      CCommon.CopyStrAry(m_saTargetAry, saTargetAry)
      saTargetAry(iClmCnt - 1) = ""
      ReDim m_saTargetAry(iClmCnt - 1)
      CCommon.CopyStrAry(saTargetAry, m_saTargetAry)

   End Sub

   '''*******************************************************************************
   ''' <summary>
   '''   TF判定の要素を作成する
   ''' </summary>
   '''*******************************************************************************
   Private Function pMakeNewCond() As CActionCond
      Dim recCond As CActionCond
      recCond = DirectCast(CActionCond.GetNewRec, CActionCond)
      ' The parent link is set before SetDefaultInfo, so the default setup can already use the
      ' logic reference.
      recCond.SetParentBehaviorInfoWithChild(Me.m_recLogicRef)
      recCond.SetDefaultInfo()
      Return recCond
   End Function


   Public Overrides Sub RemoveRow(v_iRow As Integer)
      ' Targets belong to columns, so removing a row leaves the target array unchanged.
      m_oCondTbl.RemoveRow(v_iRow)
   End Sub


   Public Overrides Sub RemoveClm(v_iClm As Integer)
      For iRow As Integer = 0 To m_oCondTbl.RowCnt - 1
         ' Each cell in the column is set to Nothing before the column itself is removed.
         m_oCondTbl.Val(iRow, v_iClm) = Nothing
      Next
      m_oCondTbl.RemoveClm(v_iClm)
      ' Moves later targets one place to the left. For example, removing column 1 from
      ' ["a","b","c"] leaves ["a","c","c"], and the step below rebuilds the array at the grid's
      ' new column count of 2.
      For ix As Integer = v_iClm To m_saTargetAry.Length - 2
         m_saTargetAry(ix) = m_saTargetAry(ix + 1)
      Next

      Dim iClmCnt As Integer = m_oCondTbl.ClmCnt
      Dim saTargetAry(iClmCnt - 1) As String
      CCommon.CopyStrAry(m_saTargetAry, saTargetAry)
      ReDim m_saTargetAry(iClmCnt - 1)
      CCommon.CopyStrAry(saTargetAry, m_saTargetAry)
   End Sub


   Public Overrides Sub SwapRow(v_iRow1 As Integer, v_iRow2 As Integer)
      m_oCondTbl.SwapRow(v_iRow1, v_iRow2)
   End Sub


   Public Overrides Sub SwapClm(v_iClm1 As Integer, v_iClm2 As Integer)
      m_oCondTbl.SwapClm(v_iClm1, v_iClm2)
      ' The targets are swapped along with the grid columns so that each target stays above its
      ' own cells.
      Dim sTarget As String = m_saTargetAry(v_iClm1)
      m_saTargetAry(v_iClm1) = m_saTargetAry(v_iClm2)
      m_saTargetAry(v_iClm2) = sTarget
   End Sub


   ''' <summary>
   ''' Set ref unit of action information
   ''' </summary>
   Public Overrides Sub SetLogicRefWithChild(v_recLogicRef As CActionGrp)
      MyBase.SetLogicRefWithChild(v_recLogicRef)
      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            ' Updates every cell, including cells made by ResetTbl, which had no link until now.
            Me.Cond(iRow, iClm).SetParentBehaviorInfoWithChild(v_recLogicRef)
         Next
      Next
   End Sub


   '''==========================================================================================
   ''' <summary>
   '''   CodeGen by choice[row, clm]
   ''' </summary>
   '''==========================================================================================
   Public Overrides Function MakeCode() As Util.CList
      Dim lstRowCode As CList = New CList

      '   1行づつコードを作成する
      For iRow As Integer = 0 To PtrnCnt - 1
         Dim oRowCode As CStrBuff = New CStrBuff
         For iClm As Integer = 0 To TargetCnt - 1
            Dim clmCode As String = ""

            Dim recCond As CActionCond = Me.Cond(iRow, iClm)
            ' A target that is not blank is passed to the cell so it can build its code against
            ' that target. A blank target makes the cell build its code alone.
            If TargetAry(iClm).Trim.Length > 0 Then
               clmCode = recCond.MakeCodeWithTarget(TargetAry(iClm))
            Else
               clmCode = recCond.MakeCode()
            End If
            recCond = Nothing

            ' Cells whose code is blank are skipped. With more than one target, each code is put
            ' in parentheses, so cells "a > 0" and "b" give "( a > 0 ) && ( b )". With one target
            ' the code is used as it is.
            If clmCode.Trim.Length > 0 Then
               If oRowCode.Len > 0 Then oRowCode.Append(" && ")
               If Me.TargetCnt > 1 Then
                  clmCode = "( " & clmCode & " )"
               End If
               oRowCode.Append(clmCode)
            End If
         Next
         ' One entry is added for each row, even when every cell is blank, so the list count
         ' always equals PtrnCnt. The list keeps row order.
         lstRowCode.Add(oRowCode.ToString, Nothing)
      Next

      Return lstRowCode
   End Function


   '''*******************************************************************************
   ''' <summary>
   '''   変数宣言コードへの登録
   ''' </summary>
   ''' <param name="v_oFunc">
   '''   変数宣言コードを登録する先の関数
   ''' </param>
   '''*******************************************************************************
   Public Overrides Sub MakeVarConstCodeAndRegist(v_oFunc As CodeStruct.SimpleCode.CFunc)
      MyBase.MakeVarConstCodeAndRegist(v_oFunc)

      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            ' Each cell adds its own variable and constant declarations to the same function after
            ' the base has added its own.
            Cond(iRow, iClm).SetVarConstCodeForBehavior(v_oFunc)
         Next
      Next
   End Sub

   ''' <summary>
   ''' <para>Restore from code</para>
   ''' </summary>
   Public Overrides Sub ImportCode(v_sCode As String, v_iRow As Integer, v_iClm As Integer)
      Me.Cond(v_iRow, v_iClm).ImportCode(v_sCode)
   End Sub


   Public Overrides Sub ImportCond(v_recCond As CActionCond)
      ' Replaces only cell (0,0) with the given object reference. The other cells do not change.
      Me.Cond(0, 0) = v_recCond
   End Sub


   ''' <summary>
   ''' Get code at (v_iRow, v_iClm)
   ''' </summary>
   ''' <param name="v_iRow"></param>
   ''' <param name="v_iClm"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Overrides Function GetCode(v_iRow As Integer, v_iClm As Integer) As String
      Return Me.Cond(v_iRow, v_iClm).MakeCode
   End Function


   Public Overrides Function GetCodeOrImage(v_iRow As Integer, v_iClm As Integer, v_szSize As Size) As Object
      Dim recCond As CActionCond = Me.Cond(v_iRow, v_iClm)
      ' Text cells return their view code. Other cells build their own code or image at the given
      ' size.
      If recCond.IsText = True Then
         Return recCond.MakeViewCode
      Else
         Return recCond.GetCodeOrImage(v_szSize)
      End If
   End Function

   Public Overrides Function GetCodeOrImageOfTarget(v_iClm As Integer, v_szSize As Size) As Object
      ' Returns the target string; the size argument is not used.
      Return Me.TargetAry(v_iClm)
   End Function

   Public Function MakeCodeForCase(v_iClm As Integer) As CList
      Dim lstRowCode As CList = New CList

      '   1行づつコードを作成する
      For iRow As Integer = 0 To PtrnCnt - 1
         ' Builds one column down all rows without the column's target, and blank codes are kept.
         ' This differs from MakeCode, which applies targets and skips blank cells.
         Dim sClmCode As String = Cond(iRow, v_iClm).MakeCode()
         lstRowCode.Add(sClmCode, Nothing)
      Next

      Return lstRowCode
   End Function

   Public Function MakeCodeAry(v_iRow As Integer) As String()
      ' Gives one row's cell codes in column order, without targets and without joining them.
      Dim rCodeRow(Me.TargetCnt - 1) As String

      '   1行づつコードを作成する
      For iClm As Integer = 0 To Me.TargetCnt - 1
         Dim sClmCode As String = Me.Cond(v_iRow, iClm).MakeCode()
         rCodeRow(iClm) = sClmCode
      Next

      Return rCodeRow
   End Function


   Public Overrides Function ReplaceValGrpOnDt(
         v_recDt As CDt _
         , v_recValGrpBef As CEnum _
         , v_recValGrpAf As CEnum _
         ) As Boolean

      Dim bHasChange As Boolean = False

      For ix As Integer = 0 To m_saTargetAry.Length - 1
         Dim sTarget As String = m_saTargetAry(ix)
         ' The Dt's ReplaceValGrpOnCode replaces the value group inside each target string. A
         ' change is counted only if the string actually differs afterwards.
         m_saTargetAry(ix) = v_recDt.ReplaceValGrpOnCode( _
               sTarget, v_recValGrpBef, v_recValGrpAf _
               )
         If m_saTargetAry(ix) <> sTarget Then bHasChange = True
      Next

      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            ' There is no early exit, so every cell is processed even after a change has been
            ' found.
            If Me.Cond(iRow, iClm).ReplaceValGrpOnDt( _
                  v_recDt, v_recValGrpBef, v_recValGrpAf _
                  ) = True Then
               bHasChange = True
            End If
         Next
      Next

      Return bHasChange
   End Function

   ''' <summary>
   ''' trace same information
   ''' </summary>
   ''' <param name="v_sSearch">
   ''' [in]search an information when class is same with search information
   ''' </param>
   ''' <param name="v_lstInfoList">
   ''' [io]trace result is stored into this list
   ''' </param>
   ''' <param name="v_mdlViewData">
   ''' [in]parent model objec
   ''' </param>
   ''' <returns>
   '''   >0    trace data count
   '''   =0    trace data none
   ''' </returns>
   ''' <remarks></remarks>
   Public Overrides Function MakeSearchInfoList(
         ByVal v_sSearch As String _
         , ByVal v_lstInfoList As CComMdlViewInfoList _
         , ByVal v_mdlViewData As CBaseElm _
         ) As Integer

      Dim iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

      For ix As Integer = 0 To m_saTargetAry.Length - 1
         Dim sTarget As String = m_saTargetAry(ix)
         ' The count is the base count plus the matches found in each target plus the results of
         ' each cell, in that order.
         iCnt = iCnt + Me.pSearchStrAndAddToList( _
               m_saTargetAry(ix), v_sSearch, v_lstInfoList, v_mdlViewData _
               )
      Next
      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            iCnt = iCnt + Me.Cond(iRow, iClm).MakeSearchInfoList( _
                  v_sSearch, v_lstInfoList, v_mdlViewData _
                  )
         Next
      Next

      Return iCnt
   End Function


   ''' <summary>
   ''' replace information
   ''' </summary>
   ''' <param name="v_sSearch">
   ''' [in]replace key string
   ''' </param>
   ''' <param name="v_sReplace">
   ''' [in]replace string
   ''' </param>
   ''' <returns>
   '''   >=0   count of replace
   ''' </returns>
   ''' <remarks></remarks>
   Public Overrides Function ReplaceMdlInfo(
         ByVal v_sSearch As String _
         , ByVal v_sReplace As String _
         ) As Integer

      Dim iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)
      For ix As Integer = 0 To m_saTargetAry.Length - 1
         Dim sRepTarget As String = ""
         ' pSearchStrRep writes the replaced text into sRepTarget. The target is updated only when
         ' that text differs, and the replacement count is summed no matter what.
         iCnt = iCnt + Me.pSearchStrRep(m_saTargetAry(ix), v_sSearch, v_sReplace, sRepTarget)
         If m_saTargetAry(ix) <> sRepTarget Then
            m_saTargetAry(ix) = sRepTarget
         End If
      Next
      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            iCnt = iCnt + Me.Cond(iRow, iClm).ReplaceMdlInfo(v_sSearch, v_sReplace)
         Next
      Next
      Return iCnt
   End Function


   Public Overrides Function ReplaceStrOnCode( _
         v_sBefNm As String, _
         v_sAftNm As String, _
         v_bWordRep As Boolean _
         ) As Boolean
      Dim bRepOk As Boolean = False
      For ix As Integer = 0 To m_saTargetAry.Length - 1
         Dim sTarget As String = m_saTargetAry(ix)
         If v_bWordRep = True Then
            ' In word mode CSrchRep.ReplaceWord is used. Otherwise String.Replace replaces every
            ' case-sensitive occurrence of the substring.
            m_saTargetAry(ix) = CSrchRep.ReplaceWord( _
                  m_saTargetAry(ix), v_sBefNm, v_sAftNm _
                  )
         Else
            m_saTargetAry(ix) = m_saTargetAry(ix).Replace(v_sBefNm, v_sAftNm)
         End If
         If sTarget <> m_saTargetAry(ix) Then bRepOk = True
      Next
      For iPtrn As Integer = 0 To PtrnCnt - 1
         For iTarget As Integer = 0 To TargetCnt - 1
            ' The cells are processed after the targets. Any single change in the targets or in a
            ' cell makes the result True.
            If Me.Cond(iPtrn, iTarget).ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then
               bRepOk = True
            End If
         Next
      Next
      Return bRepOk
   End Function


   Public Overrides ReadOnly Property TitleIsInvalid As Boolean
      Get
         Return True
      End Get
   End Property


   '''=============================================================================================
   '''   save and read by NodeTree module
   '''=============================================================================================
   Public Overrides Sub SetInfoToNode(v_ndGroup As NodeGroup)
      MyBase.SetInfoToNode(v_ndGroup)

      ' Both counts are saved before the data so that GetInfoByNode can size the table before it
      ' reads targets and cells.
      v_ndGroup.AddData("TARGET_CNT", CStr(m_saTargetAry.Length))
      v_ndGroup.AddData("PTRN_CNT", CStr(PtrnCnt))
      ' The targets are written as one delimited value, with "/#" given as the separator.
      v_ndGroup.AddStrAryAsCommaAry(m_saTargetAry, "TARGET", "/#")

      '   search data
      Dim ndArySel As NodeArray = v_ndGroup.AddArrayOfArray("SELECTION")
      For iRow As Integer = 0 To PtrnCnt - 1
         ' SELECTION holds one REC array per pattern row, and each REC holds one group per target
         ' column, in column order.
         Dim ndArySelRow As NodeArray = ndArySel.AddArray("REC", NodeArray.AryDtKind.GroupAry)
         For iClm As Integer = 0 To TargetCnt - 1
            Me.Cond(iRow, iClm).SetInfoToNode(ndArySelRow.AddGroup())
         Next
      Next
   End Sub

   Public Overrides Sub GetInfoByNode(v_ndGroup As NodeTree)
      Try
         MyBase.GetInfoByNode(v_ndGroup)

         '   search data
         Dim iPtrnCnt As Integer = CInt(v_ndGroup.GetChildVal("PTRN_CNT"))
         Dim iTargetCnt As Integer = CInt(v_ndGroup.GetChildVal("TARGET_CNT"))
         ' The table is rebuilt at the saved size before the cells are read, so that Cond(iPatrn,
         ' iTrg) exists for each stored entry.
         Me.ResetTbl(iTargetCnt, iPtrnCnt)

         Dim saTargetAry() As String = v_ndGroup.GetStrAryFromCommaAry("TARGET", "/#")
         ' An empty stored target list leaves the blank targets made by ResetTbl in place.
         If saTargetAry.Length > 0 Then
            CopyStrAry(saTargetAry, m_saTargetAry)
         End If

         Dim ndArySel As NodeArray = DirectCast(v_ndGroup.GetChild("SELECTION"), NodeArray)
         Dim ndSelRecList As CList = ndArySel.ChildNodes
         ' The loops follow the stored node counts. If those counts are larger than PTRN_CNT or
         ' TARGET_CNT, indexing throws and the catch ends the load.
         For iPatrn As Integer = 0 To ndSelRecList.Count - 1
            Dim ndArySelRow As NodeArray = DirectCast(ndSelRecList(iPatrn), NodeArray)
            Dim recChildList As CList = ndArySelRow.ChildNodes
            For iTrg As Integer = 0 To recChildList.Count - 1
               Me.Cond(iPatrn, iTrg).GetInfoByNode(DirectCast(recChildList(iTrg), NodeGroup))
            Next
         Next

      Catch ex As Exception
          '   skip read
      End Try
   End Sub

   ''' <summary>
   ''' Copy
   ''' </summary>
   ''' <param name="v_mdlData"></param>
   Public Overrides Sub Copy(v_mdlData As CBaseElm)
      MyBase.Copy(v_mdlData)

      Dim sndData As CCodeTblCond = DirectCast(v_mdlData, CCodeTblCond)

      ' Copies this object into the argument: the argument is reset to this object's size, and
      ' then it receives this object's targets.
      sndData.ResetTbl(Me.TargetCnt, Me.PtrnCnt)
      CCommon.CopyStrAry(Me.m_saTargetAry, sndData.m_saTargetAry)

      For iRow As Integer = 0 To PtrnCnt - 1
         For iClm As Integer = 0 To TargetCnt - 1
            ' Each cell pair is passed to CActionCond.Copy, with this object's cell as the caller
            ' and the argument's cell as the parameter.
            Me.Cond(iRow, iClm).Copy(sndData.Cond(iRow, iClm))
         Next
      Next

      sndData = Nothing
   End Sub


   Public Overrides Function HasDiff( _
         v_mdlData As CBaseElm _
         ) As Boolean

      If MyBase.HasDiff(v_mdlData) = True Then Return True

      Dim sndData As CCodeTblCond = DirectCast(v_mdlData, CCodeTblCond)
      ' A difference in target count or row count returns True before any content is compared.
      If sndData.m_saTargetAry.Length <> Me.m_saTargetAry.Length Then Return True
      If sndData.m_oCondTbl.RowCnt <> Me.m_oCondTbl.RowCnt Then Return True

      ' When CMainCtrl.NoCodeDiffChk is True, only these sizes are compared, and target or cell
      ' content does not count as a difference.
      If CMainCtrl.NoCodeDiffChk = False Then
         ' The targets are compared as strings joined with spaces. So ["a b","c"] and ["a","b c"]
         ' both give "a b c" and count as equal.
         If Join(sndData.m_saTargetAry, " ") <> Join(Me.m_saTargetAry, " ") Then Return True
         For iRow As Integer = 0 To PtrnCnt - 1
            For iClm As Integer = 0 To TargetCnt - 1
               If sndData.Cond(iRow, iClm).HasDiff(Me.Cond(iRow, iClm)) = True Then
                  Return True
               End If
            Next
         Next
      End If

      sndData = Nothing
      Return False
   End Function

   '''=======================================================================================
   ''' <summary>
   ''' create new edit form
   ''' </summary>
   ''' <returns>
   '''   =Nothing :default is not created
   ''' </returns>
   '''=======================================================================================
   Public Overrides Function CreateEditForm() As FBaseEdit
      '   recommend to use edit window
      Return Nothing
   End Function

   Friend Shared Function GetNewRec() As CBaseElm
      Return New CCodeTblCond
   End Function

   Protected Overrides Function pCreateClone() As CBaseElm
      Return GetNewRec()
   End Function

   Public Sub New()
      ' Starts with an empty target array so that TargetCnt and the loops that use Length work
      ' before ResetTbl.
      ReDim m_saTargetAry(-1)
      m_oCondTbl = New CObjTbl
   End Sub

   Public Overrides Sub SetMdlLink()
   End Sub

   '''*************************************************************************************
   ''' <summary>
   ''' Debug chk
   ''' </summary>
   ''' <returns>
   '''   True:debug ok   False:debug ng
   ''' </returns>
   '''*************************************************************************************
   Public Overrides Function DebguClmChk() As Boolean
      ' Checks the rule that the number of targets matches the number of grid columns, which
      ' AddClm, RemoveClm and ResetTbl keep.
      If Me.TargetCnt <> Me.m_oCondTbl.ClmCnt Then Return False
      Return True
   End Function
End Class
End Namespace
