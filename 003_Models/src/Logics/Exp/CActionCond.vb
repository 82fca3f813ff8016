' Models a single condition that holds either one code expression (CActionCode) or a logical group
' (CLogicExpCondLogical). A logical group joins an ordered list of further CActionCond objects
' with && or ||, so conditions nest to any depth. CActionCond forwards code generation, drawing,
' search/replace, defaults and serialization to whichever expression it holds, and its IsLogical
' flag decides which type that is. CLogicExpCondLogical loops the same calls over its children and
' also keeps layout data (size, list position, table cell sizes) for its drawing. When loading
' from a node tree, IS_LOGICAL must be read before COND_EXP so that an expression of the right
' type is created before its data is read.
Imports Models.Mdl
Imports Models.Mdl.Sb
Imports Models.Mdl.Worker.Dt
Imports Util
Imports Util.CXml
Imports BoxView
Imports Models.Logics.Exp

Namespace Logics.Exp

    ''' <summary>
    ''' Wrapper whose m_recCondExp is a CActionCode while m_bIsLogical is False and a
    ''' CLogicExpCondLogical while it is True; CondExpAsCode and CondExpAsLogical depend on the two
    ''' matching.
    ''' </summary>
    Public Class CActionCond : Inherits CActionBase
        Private m_bIsLogical As Boolean = False
        Private m_recCondExp As CActionBase
        ''' <summary>
        ''' Only read and written through TmpHasDlyOprt; Copy, HasDiff and serialization in this
        ''' class leave it out.
        ''' </summary>
        Private m_bTmpHasDlyOprt As Boolean = False

        ''' <summary>
        ''' Instances are created through GetNewRec. The flag already starts False, so the IsLogical
        ''' setter changes nothing here and the code expression is assigned on the next line.
        ''' </summary>
        Private Sub New()
            Me.IsLogical = False
            m_recCondExp = DirectCast(CActionCode.GetNewRec(), CActionBase)
        End Sub

        Public Overrides Function CreateEditCtrl() As TActionBase
            Return New TSubActionCondElmBase
        End Function

        ''' <summary>
        ''' A condition has no edit form of its own, so Nothing is returned.
        ''' </summary>
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes this object's state into v_mdlData, which must be a CActionCond. The target
        ''' receives a Clone of the expression rather than the same reference.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)

            With DirectCast(v_mdlData, CActionCond)
                .m_bIsLogical = m_bIsLogical
                .m_recCondExp = DirectCast(m_recCondExp.Clone(), CActionBase)
            End With

        End Sub


        ''' <summary>
        ''' Returns True at the first difference found, checking the base first, then the flag, then
        ''' the expression. When the flags differ it returns before the expressions, which are of
        ''' different types, are compared.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) = True Then Return True
            With DirectCast(v_mdlData, CActionCond)
                If .m_bIsLogical <> m_bIsLogical Then Return True
                If .m_recCondExp.HasDiff(CType(m_recCondExp, CBaseElm)) Then Return True
            End With
            Return False
        End Function

        ''' <summary>
        ''' The flag is written as the CStr text of the Boolean, and the expression goes into its
        ''' own COND_EXP group.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                .AddData("IS_LOGICAL", CStr(m_bIsLogical))
                m_recCondExp.SetInfoToNode(.AddGroup("COND_EXP"))
            End With
        End Sub

        ''' <summary>
        ''' A missing IS_LOGICAL keeps the current flag. A missing COND_EXP keeps the current
        ''' expression. Otherwise pSetCondExp first creates an empty expression whose type matches
        ''' the flag just read, and that expression then loads itself from the node.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                If .ChildExists("IS_LOGICAL") Then
                    m_bIsLogical = CBool(.GetChildVal("IS_LOGICAL"))
                End If
                If .ChildExists("COND_EXP") Then
                    pSetCondExp(m_bIsLogical)
                    m_recCondExp.GetInfoByNode(CType(.GetChild("COND_EXP"), NodeTree))
                End If
            End With
        End Sub

        Public Overrides Function MakeCode() As String
            Return m_recCondExp.MakeCode
        End Function

        Public Function MakeCondList() As CList
            Dim v_lstCond As New CList
            MakeCondList(v_lstCond)
            Return v_lstCond
        End Function
        ''' <summary>
        ''' Flattens the condition into leaf code strings: a logical group recurses into each child,
        ''' and a code leaf adds its code. For a &amp;&amp; (b || c) the list receives a, b and c in
        ''' that order, and the connectives are dropped.
        ''' </summary>
        Public Sub MakeCondList(ByVal v_lstCond As CList)
            If IsLogical Then
                CondExpAsLogical.MakeCondList(v_lstCond)
            Else
                v_lstCond.Add(CondExpAsCode.MakeCode, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' A blank or whitespace-only target falls back to plain MakeCode. For a code leaf the
        ''' target is put in front: target x with code "&gt;= 3" gives "x &gt;= 3", and code "5"
        ''' gives "x == 5". Empty code gives "".
        ''' </summary>
        Public Function MakeCodeWithTarget(ByVal v_sTarget As String) As String
            If v_sTarget.Trim.Length = 0 Then Return MakeCode()

            Dim v_sRes As String = ""
            If IsLogical Then

                v_sRes = CondExpAsLogical.MakeCodeWithTarget(v_sTarget)

            Else
                ' If the stored code already starts with one of these comparison characters, no
                ' "==" is inserted. Only the first character is checked, so "!= 0" gives "x != 0".
                Dim v_sTop As String = "=<>!"
                v_sRes = CondExpAsCode.Code
                If v_sRes.Length > 0 Then
                    If v_sTop.IndexOf(v_sRes(0)) >= 0 Then
                        v_sRes = v_sTarget + " " + v_sRes
                    Else
                        v_sRes = v_sTarget + " == " + v_sRes
                    End If
                End If
            End If

            Return v_sRes
        End Function

        ''' <summary>
        ''' Gives the cell content used by the parent group's table: a drawn group for a logical
        ''' expression, or MakeViewCode for a code leaf.
        ''' </summary>
        Public Overrides Function GetCodeOrImage(ByVal v_szSize As System.Drawing.Size) As Object
            If IsLogical Then
                Return CondExpAsLogical.MakeItemGrp(v_szSize)
            Else
                Return MakeViewCode()
            End If
        End Function

        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As System.Drawing.Size)
            m_recCondExp.MakeViewItem(v_oItemMgr, v_szSize)
        End Sub

        ''' <summary>
        ''' The count is the base class hits plus the expression's hits. ReplaceMdlInfo below sums
        ''' its counts the same way.
        ''' </summary>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
            Dim v_iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            v_iCnt += m_recCondExp.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            Return v_iCnt
        End Function

        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim v_iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)
            v_iCnt += m_recCondExp.ReplaceMdlInfo(v_sSearch, v_sReplace)
            Return v_iCnt
        End Function

        ''' <summary>
        ''' Returns True only when the held expression reports that it replaced something.
        ''' </summary>
        Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim v_bHasRep As Boolean = False

            If m_recCondExp.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) Then v_bHasRep = True

            Return v_bHasRep
        End Function

        Protected Overrides Function pReplaceValGrpOnDt(ByVal v_recDt As CDt, ByVal v_recValGrpBef As CEnum, ByVal v_recValGrpAf As CEnum) As Boolean
            Dim v_bHasRep As Boolean = False

            If m_recCondExp.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) Then v_bHasRep = True

            Return v_bHasRep
        End Function

        ''' <summary>
        ''' Gives a new CActionCond holding an empty code expression with IsLogical False.
        ''' </summary>
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        Friend Shared Function GetNewRec() As CBaseElm
            Return New CActionCond
        End Function

        ''' <summary>
        ''' Has nothing to link at this level, so it does nothing.
        ''' </summary>
        Public Overrides Sub SetMdlLink()
        End Sub
        ''' <summary>
        ''' Discards the current expression and puts in a new, empty one of the requested type. It
        ''' neither sets defaults nor passes on the parent info; the IsLogical setter does both,
        ''' while GetInfoByNode fills the expression from the node instead.
        ''' </summary>
        Private Sub pSetCondExp(ByVal v_bIsLogical As Boolean)
            If v_bIsLogical Then
                m_recCondExp = New CLogicExpCondLogical
            Else
                m_recCondExp = DirectCast(CActionCode.GetNewRec(), CActionBase)
            End If
        End Sub
        ''' <summary>
        ''' The expression is replaced, given defaults and linked to ParentBehaviorInfo only when
        ''' the value actually changes. Switching to the other type and back therefore throws away
        ''' the earlier contents, while setting the same value keeps them.
        ''' </summary>
        Public Property IsLogical() As Boolean
            Get
                Return m_bIsLogical
            End Get
            Set(ByVal value As Boolean)
                If m_bIsLogical <> value Then
                    pSetCondExp(value)
                    m_recCondExp.SetDefaultInfo()
                    m_recCondExp.SetParentBehaviorInfoWithChild(ParentBehaviorInfo)
                End If
                m_bIsLogical = value
            End Set
        End Property

        ''' <summary>
        ''' Resets the held expression to its defaults without changing which kind it is.
        ''' </summary>
        Public Overrides Sub SetDefaultInfo()
            MyBase.SetDefaultInfo()
            m_recCondExp.SetDefaultInfo()
        End Sub

        Public Overrides Sub SetParentBehaviorInfoToChild()
            MyBase.SetParentBehaviorInfoToChild()
            m_recCondExp.SetParentBehaviorInfoWithChild(ParentBehaviorInfo)
        End Sub

        Public ReadOnly Property CondExp() As CActionBase
            Get
                Return m_recCondExp
            End Get
        End Property
        ''' <summary>
        ''' DirectCast throws InvalidCastException when the expression is the logical type, so check
        ''' IsLogical first. The same applies to CondExpAsLogical the other way round.
        ''' </summary>
        Public ReadOnly Property CondExpAsCode() As CActionCode
            Get
                Return DirectCast(m_recCondExp, CActionCode)
            End Get
        End Property
        Public ReadOnly Property CondExpAsLogical() As CLogicExpCondLogical
            Get
                Return DirectCast(m_recCondExp, CLogicExpCondLogical)
            End Get
        End Property

        Public Property TmpHasDlyOprt() As Boolean
            Get
                Return m_bTmpHasDlyOprt
            End Get
            Set(ByVal value As Boolean)
                m_bTmpHasDlyOprt = value
            End Set
        End Property

        ''' <summary>
        ''' IsText, IsTblItem, MakeTblItemIfTbl, HasCode and ImportCode all pass through to
        ''' whichever expression is currently held.
        ''' </summary>
        Public Overrides ReadOnly Property IsText() As Boolean
            Get
                Return m_recCondExp.IsText
            End Get
        End Property
        Public Overrides ReadOnly Property IsTblItem() As Boolean
            Get
                Return m_recCondExp.IsTblItem
            End Get
        End Property
        Public Overrides Function MakeTblItemIfTbl() As CElmTableImg
            Return m_recCondExp.MakeTblItemIfTbl
        End Function
        Public Overrides Function HasCode() As Boolean
            Return m_recCondExp.HasCode
        End Function
        Public Overrides Sub ImportCode(ByVal v_sCode As String)
            m_recCondExp.ImportCode(v_sCode)
        End Sub
    End Class

    ''' <summary>
    ''' A group of child conditions that are all joined by one connective. It stores layout for
    ''' drawing: MySize, ListPos (where the condition table starts) and ListSize (cell sizes, one
    ''' row per condition and one column).
    ''' </summary>
    Public Class CLogicExpCondLogical : Inherits CActionBase
        ''' <summary>
        ''' The numeric values are persisted as integers under the KIND key, so changing them alters
        ''' how saved data is read.
        ''' </summary>
        Public Enum EKind As Integer
            KIND_AND = 0
            KIND_OR = 1
        End Enum

        Private m_eKind As EKind = EKind.KIND_AND
        ''' <summary>
        ''' Every loop casts its items to CActionCond, so only CActionCond objects may be added
        ''' here.
        ''' </summary>
        Private m_lstCondList As New CList
        Private m_szMySize As System.Drawing.Size
        ''' <summary>
        ''' X is both the width of the colored band on the left and the X position of the condition
        ''' table in MakeItemGrp.
        ''' </summary>
        Private m_pntListPos As Point
        ''' <summary>
        ''' ResetSizeAry keeps its row count equal to the number of conditions, so that the cell
        ''' indexes in MakeItemGrp match the list.
        ''' </summary>
        Private m_oListSize As New CTblSize

        Public Overrides Function CreateEditCtrl() As TActionBase
            Return New TSubActionCondElmLogical
        End Function

        ''' <summary>
        ''' Joins the children's code with " &amp;&amp; " or " || ". A child whose code has a space
        ''' after its first character is wrapped in parentheses. Example: AND of "a" and "b &gt; 1"
        ''' gives "a &amp;&amp; ( b &gt; 1 )". An empty list gives "".
        ''' </summary>
        Public Overrides Function MakeCode() As String
            Dim v_sRes As String = ""
            For Each v_recCond As CActionCond In m_lstCondList
                If v_sRes.Length > 0 Then
                    v_sRes += " " + KindCode() + " "
                End If
                Dim v_sWork As String = v_recCond.MakeCode
                If v_sWork.IndexOf(" ") > 0 Then
                    v_sWork = "( " + v_sWork + " )"
                End If
                v_sRes += v_sWork
            Next
            Return v_sRes
        End Function

        ''' <summary>
        ''' Same joining, with each child given the target. Target x, OR, and children "1" and
        ''' "&gt;5" give "( x == 1 ) || ( x &gt;5 )". Because the target adds a space, every
        ''' non-empty child result gets parentheses.
        ''' </summary>
        Public Function MakeCodeWithTarget(ByVal v_sTarget As String) As String
            Dim v_sRes As String = ""
            For Each v_recCond As CActionCond In m_lstCondList
                If v_sRes.Length > 0 Then
                    v_sRes += " " + KindCode() + " "
                End If
                Dim v_sWork As String = v_recCond.MakeCodeWithTarget(v_sTarget)
                If v_sWork.IndexOf(" ") > 0 Then
                    v_sWork = "( " + v_sWork + " )"
                End If
                v_sRes += v_sWork
            Next
            Return v_sRes
        End Function

        ''' <summary>
        ''' Appends leaf codes depth-first in list order into the caller's list.
        ''' </summary>
        Public Sub MakeCondList(ByVal v_lstCond As CList)
            For Each v_recCond As CActionCond In m_lstCondList
                v_recCond.MakeCondList(v_lstCond)
            Next
        End Sub
        ''' <summary>
        ''' KIND_AND gets the AND color, and any other value gets the OR color.
        ''' </summary>
        Public Function GetAndOrColor() As System.Drawing.Color
            If Kind = EKind.KIND_AND Then
                Return GetViewBgColorExt(CApConf.ELogicExpColor.LOGICAL_COND_AND)
            Else
                Return GetViewBgColorExt(CApConf.ELogicExpColor.LOGICAL_COND_OR)
            End If
        End Function

        ''' <summary>
        ''' Builds three items: a colored band ListPos.X wide and as high as the area, a label
        ''' showing &amp;&amp; or ||, and a one-column table at ListPos. Each cell of the table
        ''' holds a child's GetCodeOrImage, so nested groups draw themselves inside their cells.
        ''' </summary>
        Public Function MakeItemGrp(ByVal v_szSize As System.Drawing.Size) As CElmGrp
            Dim v_cGrp As New CElmGrp
            With v_cGrp
                Dim v_oBox As New CElmBox
                v_oBox.Location = New Point(0, 0)
                With v_oBox
                    .Size = New System.Drawing.Point(ListPos.X, v_szSize.Height)
                    .NoBg = False
                    .BgColor = GetAndOrColor()
                    .NoFrame = True
                    .Shape = CElmBox.ShapeMode.RECTANGLE
                End With
                v_cGrp.Items.Add(v_oBox, Nothing, Nothing, Nothing)

                v_oBox = New CElmBox
                With v_oBox
                    ' Places the label about 10 pixels above the vertical middle. The height 60
                    ' gives Y 20 and a label size of ListPos.X+5 by 40. CInt rounds halves to
                    ' even, so the height 45 gives 12.5, which becomes 12.
                    .Location = New Point(1, CInt(v_szSize.Height / 2 - 10))
                    .Size = New Point(ListPos.X + 5, v_szSize.Height - .Location.Y)
                    .NoBg = True
                    .NoFrame = True
                    .Txt = KindStr()
                End With
                v_cGrp.Items.Add(v_oBox, Nothing, Nothing, Nothing)

                Dim v_szWork As Size = v_szSize
                ' The table gets the width left after the band, for example 200 minus 30 gives
                ' 170. When the area is not wider than ListPos.X, the full width is used instead.
                If v_szWork.Width > m_pntListPos.X Then
                    v_szWork.Width -= m_pntListPos.X
                End If

                Dim v_oCellSizeTbl As CTblSize = ListSize.ZoomedSize(v_szWork)
                Dim v_cElmTblImg As New CElmTableImg
                v_cElmTblImg.Location = m_pntListPos
                With v_oCellSizeTbl
                    v_cElmTblImg.InitCellSize(.CellWidthAry, .CellHeightAry)
                End With

                With m_lstCondList
                    ' The arrays have one row per condition and a single column. With an empty
                    ' list the upper bound is -1, which gives zero rows.
                    Dim v_oObjTbl(.Count - 1, 0) As Object
                    Dim v_oColorTbl(.Count - 1, 0) As Object
                    For v_iCnt As Integer = 0 To .Count - 1
                        With DirectCast(.Item(v_iCnt), CActionCond)
                            Dim v_szCell As Size = v_oCellSizeTbl.GetCellSize(v_iCnt, 0)
                            v_oObjTbl(v_iCnt, 0) = .GetCodeOrImage(v_szCell)
                        End With
                        ' Every cell gets the same CODE_COND background, whether the child is a
                        ' code leaf or a nested group.
                        v_oColorTbl(v_iCnt, 0) = GetViewBgColorExt(CApConf.ELogicExpColor.CODE_COND)
                    Next
                    v_cElmTblImg.SetByTbl(v_oObjTbl)
                    v_cElmTblImg.SetColorTbl(v_oColorTbl)
                End With

                v_cGrp.Items.Add(v_cElmTblImg, Nothing, Nothing, Nothing)
            End With

            Return v_cGrp
        End Function

        ''' <summary>
        ''' Adds the group's child items to the manager one by one, not the group object itself.
        ''' </summary>
        Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As System.Drawing.Size)
            Dim v_cGrp As CElmGrp = MakeItemGrp(v_szSize)

            For v_iCnt As Integer = 0 To v_cGrp.ChildItemCnt - 1
                v_oItemMgr.AddItem(v_cGrp.ChildItemGet(v_iCnt))
            Next

        End Sub

        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
            Dim v_iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            For Each v_recCond As CActionCond In m_lstCondList
                v_iCnt += v_recCond.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            Next
            Return v_iCnt
        End Function

        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim v_iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)
            For Each v_recCond As CActionCond In m_lstCondList
                v_iCnt += v_recCond.ReplaceMdlInfo(v_sSearch, v_sReplace)
            Next
            Return v_iCnt
        End Function
        Public Property Kind() As EKind
            Get
                Return m_eKind
            End Get
            Set(ByVal Value As EKind)
                m_eKind = Value
            End Set
        End Property
        Public ReadOnly Property CondList() As CList
            Get
                Return m_lstCondList
            End Get
        End Property
        ''' <summary>
        ''' KindStr supplies the drawn label and KindCode supplies the generated code. They return
        ''' the same text, and both return "" for a value outside the enum.
        ''' </summary>
        Public Function KindStr() As String
            Select Case Kind
                Case EKind.KIND_AND
                    Return "&&"

                Case EKind.KIND_OR
                    Return "||"

                Case Else
                    Return ""
            End Select
        End Function
        Public Function KindCode() As String
            Select Case Kind
                Case EKind.KIND_AND
                    Return "&&"

                Case EKind.KIND_OR
                    Return "||"

                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Every child is visited, with no early exit. The result is True if any child reported a
        ''' replacement.
        ''' </summary>
        Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
            Dim v_bHasRep As Boolean = False
            For Each v_recCond As CActionCond In m_lstCondList
                If v_recCond.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) Then v_bHasRep = True
            Next
            Return v_bHasRep
        End Function

        Protected Overrides Function pReplaceValGrpOnDt(ByVal v_recDt As CDt, ByVal v_recValGrpBef As CEnum, ByVal v_recValGrpAf As CEnum) As Boolean
            Dim v_bHasRep As Boolean = False
            For Each v_recCond As CActionCond In m_lstCondList
                If v_recCond.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) Then
                    v_bHasRep = True
                End If
            Next
            Return v_bHasRep
        End Function

        ''' <summary>
        ''' Toggles the connective; any value other than KIND_AND becomes KIND_AND.
        ''' </summary>
        Public Sub ChangeKind()
            If Me.Kind = EKind.KIND_AND Then
                Me.Kind = EKind.KIND_OR
            Else
                Me.Kind = EKind.KIND_AND
            End If
        End Sub
        Public Overrides ReadOnly Property IsTblItem() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Creates a child with default content, gives it this group's ParentBehaviorInfo, adds it
        ''' at the end and resizes the row table. The child is returned so the caller can edit it.
        ''' </summary>
        Public Function AddCond() As CActionCond
            Dim v_recCond As CActionCond = DirectCast(CActionCond.GetNewRec(), CActionCond)
            v_recCond.SetDefaultInfo()
            v_recCond.SetParentBehaviorInfoWithChild(Me.ParentBehaviorInfo)
            CondList.Add(v_recCond, Nothing)
            Me.ResetSizeAry()
            Return v_recCond
        End Function

        ''' <summary>
        ''' Removes the child by object reference, then resizes the rows to match the new count.
        ''' </summary>
        Public Sub RemoveCond(ByVal v_recCond As CActionCond)
            CondList.RemoveByObj(v_recCond)
            Me.ResetSizeAry()
        End Sub

        ''' <summary>
        ''' Sets AND and adds two default conditions to CondList, then resizes the rows to match, so
        ''' a new group starts with two empty operands.
        ''' </summary>
        Public Overrides Sub SetDefaultInfo()
            MyBase.SetDefaultInfo()
            Kind = EKind.KIND_AND
            With CondList
                Dim v_recCond As CActionCond
                v_recCond = DirectCast(CActionCond.GetNewRec(), CActionCond)
                v_recCond.SetDefaultInfo()
                .Add(v_recCond, Nothing)
                v_recCond = DirectCast(CActionCond.GetNewRec(), CActionCond)
                v_recCond.SetDefaultInfo()
                .Add(v_recCond, Nothing)
            End With
            Me.ResetSizeAry()
        End Sub

        Public Sub ResetSizeAry()
            m_oListSize.SetRowClm(CondList.Count, 1)
        End Sub
        ''' <summary>
        ''' Passes ParentBehaviorInfo to each child, and each child passes it on downward, so the
        ''' whole subtree shares it.
        ''' </summary>
        Public Overrides Sub SetParentBehaviorInfoToChild()
            MyBase.SetParentBehaviorInfoToChild()
            For Each v_recCond As CActionCond In m_lstCondList
                v_recCond.ParentBehaviorInfo = ParentBehaviorInfo
                v_recCond.SetParentBehaviorInfoToChild()
            Next
        End Sub


        ''' <summary>
        ''' The target's list is cleared and refilled with clones of this list's children in the
        ''' same order. Kind, size and list position are assigned directly.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CLogicExpCondLogical)
                .m_eKind = m_eKind
                .m_lstCondList.Clear()
                For Each v_recCond As CActionCond In m_lstCondList
                    .m_lstCondList.Add(v_recCond.Clone(), Nothing)
                Next
                .m_szMySize = m_szMySize
                .m_pntListPos = m_pntListPos
                m_oListSize.Copy(.m_oListSize)
            End With
        End Sub

        ''' <summary>
        ''' Compares the kind, the count, and then each pair of children by position. The layout
        ''' fields MySize, ListPos and ListSize are not compared.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) = True Then Return True
            With DirectCast(v_mdlData, CLogicExpCondLogical)
                If .m_eKind <> m_eKind Then Return True
                If .m_lstCondList.Count <> m_lstCondList.Count Then Return True
                With .m_lstCondList
                    For v_iCnt As Integer = 0 To .Count - 1
                        Dim v_recCondA As CActionCond = DirectCast(.Item(v_iCnt), CActionCond)
                        Dim v_recCondB As CActionCond = DirectCast(m_lstCondList.Item(v_iCnt), CActionCond)
                        If v_recCondA.HasDiff(v_recCondB) = True Then Return True
                    Next
                End With
            End With
            Return False
        End Function

        ''' <summary>
        ''' Reads KIND, COND_LIST, SIZE, LIST_POS and LIST_SIZE without ChildExists checks, so all
        ''' of them are expected to be present. COND_LIST must be a NodeArray, and each of its
        ''' groups becomes a new CActionCond added to CondList.
        ''' </summary>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                m_eKind = CType(CInt(.GetChildVal("KIND")), EKind)
                With DirectCast(.GetChild("COND_LIST"), NodeArray)
                    For Each v_ndCond As NodeGroup In .ChildNodes
                        Dim v_recCell As CActionCond = DirectCast(CActionCond.GetNewRec(), CActionCond)
                        v_recCell.GetInfoByNode(v_ndCond)
                        m_lstCondList.Add(v_recCell, Nothing)
                    Next
                End With
                m_szMySize = .GetSize("SIZE")
                m_pntListPos = .GetPoint("LIST_POS")
                m_oListSize.GetInfoByNode(CType(.GetChild("LIST_SIZE"), NodeTree))
            End With
        End Sub

        ''' <summary>
        ''' Writes the same keys that GetInfoByNode reads, with KIND as the integer text of the enum
        ''' and one group per child in list order.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                .AddData("KIND", CStr(CInt(m_eKind)))
                With .AddGrpArray("COND_LIST")
                    For Each v_recCond As CActionCond In m_lstCondList
                        v_recCond.SetInfoToNode(.AddGroup())
                    Next
                End With
                .AddSize("SIZE", m_szMySize)
                .AddPoint("LIST_POS", m_pntListPos)
                m_oListSize.SetInfoToNode(.AddGroup("LIST_SIZE"))
            End With
        End Sub

        ''' <summary>
        ''' Gives a new group set to AND with an empty condition list and default layout values.
        ''' </summary>
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        Friend Shared Function GetNewRec() As CBaseElm
            Return New CLogicExpCondLogical
        End Function

        Public Property MySize() As Size
            Get
                Return m_szMySize
            End Get
            Set(ByVal value As Size)
                m_szMySize = value
            End Set
        End Property

        Public Property ListPos() As Point
            Get
                Return m_pntListPos
            End Get
            Set(ByVal value As Point)
                m_pntListPos = value
            End Set
        End Property

        Public ReadOnly Property ListSize() As CTblSize
            Get
                Return m_oListSize
            End Get
        End Property
    End Class

End Namespace
