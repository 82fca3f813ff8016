' Models a behavior component whose body is a logic element held by a private action-group object.
' It turns that logic into generated function code, search text and XML. Code generation pushes
' the effector's replacement info onto a stack, prepares the logic's counters and variable code,
' generates the logic's code, and then substitutes replacement targets before filling a CFunc
' declaration. The parent worker link decides IsPrc and drives the lookup of elements used in the
' code, which UpdateUsingElmList caches after SetCodeForSearching refreshes the search text.
' Loading and copying end with ResetExpList, and linking ends with SetRefToChild and MakeStdElm,
' so that the group's references and standard elements match the current logic.
Imports Util
Imports Util.CXml
Imports Models.Logics.Exp
Imports CodeStruct.SimpleCode
Imports Models.CodeGen

Namespace Mdl.Behavior

    Public Class CBehavior
        Inherits CComponent

        ''' <summary>
        ''' Nested action group whose only change is how a delay count is described, which it takes
        ''' from the shared word resource.
        ''' </summary>
        Private Class CActionGrpInfo
            Inherits CActionGrp

            Public Overrides Function MakeDlyCntDscn(ByVal v_sCnt As String) As String
                Return CWordRes.Inst.DLY_DSCN(v_sCnt)
            End Function
        End Class

        ''' <summary>
        ''' Uses the same logger name as CBehaviorList.
        ''' </summary>
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.InPrc.Acs")

        Private m_recParentPrc As Worker.CWorker = Nothing

        ''' <summary>
        ''' Owns the logic element: ElementLogic, code generation, copying and serialization all go
        ''' through this one group, which the constructor, InitOprt and GetInfoByNode point back at
        ''' this behavior.
        ''' </summary>
        Private m_oActionGrpInfo As New CActionGrpInfo

        Public Property ElementLogic() As CLogicElement
            Get
                Return m_oActionGrpInfo.ElementLogic
            End Get
            Set(ByVal value As CLogicElement)
                m_oActionGrpInfo.ElementLogic = value
            End Set
        End Property

        ''' <summary>
        ''' Comma-joined argument declarations as built by MakeExpByCode; saved under ARG and
        ''' compared in HasDiff.
        ''' </summary>
        Private m_sArg As String = ""
        Public Property Arg() As String
            Get
                Return m_sArg
            End Get
            Set(ByVal value As String)
                m_sArg = value
            End Set
        End Property

        ''' <summary>
        ''' Carried over by Copy, but neither written by SetInfoToNode nor compared by HasDiff.
        ''' </summary>
        Private m_iSplitterPos As Integer = 0
        Public Property SplitterPos() As Integer
            Get
                Return m_iSplitterPos
            End Get
            Set(ByVal value As Integer)
                m_iSplitterPos = value
            End Set
        End Property

        ''' <summary>
        ''' Like SplitterPos, this flag is only carried over by Copy and is not serialized or
        ''' compared here.
        ''' </summary>
        Private m_bDataListIsShown As Boolean = True
        Public Property DataListIsShown() As Boolean
            Get
                Return m_bDataListIsShown
            End Get
            Set(ByVal value As Boolean)
                m_bDataListIsShown = value
            End Set
        End Property

        Public Property ParentPrc() As Worker.CWorker
            Get
                Return m_recParentPrc
            End Get
            Set(ByVal value As Worker.CWorker)
                m_recParentPrc = value
            End Set
        End Property

        ''' <summary>
        ''' Cached generated code, refreshed only by SetCodeForSearching, so the ForSearching checks
        ''' read stale text until that runs.
        ''' </summary>
        Private m_sCodeForSearching As String = ""
        Public Property CodeForSearching() As String
            Get
                Return m_sCodeForSearching
            End Get
            Set(ByVal value As String)
                m_sCodeForSearching = value
            End Set
        End Property

        ''' <summary>
        ''' Elements found in the cached code; UpdateUsingElmList rebuilds it and MakeViewCode uses
        ''' it to replace titles.
        ''' </summary>
        Private m_acsUsingElmList As New CNodeList
        Public ReadOnly Property UsingElmList() As CNodeList
            Get
                Return m_acsUsingElmList
            End Get
        End Property

        ''' <summary>
        ''' The setter ignores its value, so the icon always comes from resources.
        ''' </summary>
        Public Overrides Property IconImage() As Drawing.Icon
            Get
                Return My.Resources.ResMdlIcon.behavior
            End Get
            Set(ByVal v_icoImage As Drawing.Icon)
            End Set
        End Property

        Public Overrides ReadOnly Property IconImageKey() As String
            Get
                Return "behavior"
            End Get
        End Property

        Public Overrides ReadOnly Property MdlDscn() As String
            Get
                Return CWordRes.Inst.BEHAVIOR()
            End Get
        End Property

        ''' <summary>
        ''' True only when a parent worker is set and this very object is that worker's Logic; a
        ''' nested behavior that merely belongs to the worker returns False.
        ''' </summary>
        Public Function IsPrc() As Boolean
            If IsNothing(ParentPrc) = False AndAlso _
                Me.Equals(ParentPrc.Logic) Then

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A subclass returning True here makes HasDiff and Copy skip the logic element, and makes
        ''' HasDiff skip Arg as well.
        ''' </summary>
        Public Overridable Function IsDfd() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Fills this behavior from a parsed function block: its name (also used as the
        ''' description), attribute code, body and argument list.
        ''' </summary>
        Public Sub MakeExpByCode(ByVal v_oFunc As CodeStruct.CodeElm.CBlockFunc)
            Nm = v_oFunc.Nm
            Dscn = Nm
            PreAttr = v_oFunc.GetAttrCode()
            PostAttr = v_oFunc.PostAttr
            ' Expects the logic's first positioned action to exist; the body is written only when
            ' that action is a code action, and otherwise the function contents are not stored.
            Dim oAction As CActionBase = DirectCast(m_oActionGrpInfo.ElementLogic.ActionPosList.GetElm(0), _
                CLogicElement.CPosAction).Action()
            If oAction.ElmType = CActionBase.EElmType.CODE Then
                DirectCast(oAction, _
                    CActionCode).Code = v_oFunc.GetContentsCode()
            End If
            ' Two argument declarations A and B give "A,B", because the comma is appended only
            ' once the buffer already holds text.
            Dim sbArg As New CStrBuff
            For Each oArg As CodeStruct.CodeElm.CUnitVarDeclr In v_oFunc.Arguments
                If sbArg.Len() > 0 Then
                    sbArg.Append(",")
                End If
                sbArg.Append(oArg.GetCode())
            Next
            Arg = sbArg.ToString()
        End Sub

        Public Sub SetCodeForSearching()
            ' Any failure during code generation is swallowed, and the previous search text stays
            ' in place.
            Try
                m_sCodeForSearching = m_oActionGrpInfo.ElementLogic.MakeCode()
            Catch ex As Exception
                Return
            End Try
        End Sub

        ''' <summary>
        ''' Collects the logic's state elements into a temporary list, has each one rebuild its
        ''' standard element for the given language style, and then clears the list.
        ''' </summary>
        Public Sub MakeStdElm(ByVal v_bIsJavaLike As Boolean)
            Dim acsStdList As New CBaseList
            m_oActionGrpInfo.ElementLogic.GetStdList(acsStdList)
            For Each mdlStd As CLogicState In acsStdList
                mdlStd.MakeStdElm(v_bIsJavaLike)
            Next
            acsStdList.ClearRec()
        End Sub

        ''' <summary>
        ''' Empty code is returned unchanged, without scanning the using list.
        ''' </summary>
        Public Function MakeViewCode(ByVal v_sCode As String) As String
            If v_sCode.Length = 0 Then
                Return v_sCode
            Else
                Return Me.m_acsUsingElmList.ReplaceTitleOnCode(v_sCode)
            End If
        End Function

        ''' <summary>
        ''' Builds standalone code on a fresh stack: parent effectors are pushed first, this
        ''' behavior's info is pushed and popped inside SetFuncCodeInfo, and PopAll empties the
        ''' stack before the function text is produced.
        ''' </summary>
        Public Overrides Function MakeCode() As String
            Dim oRepStack As New CRepStack()
            Dim oFunc As New CFunc
            Me.SetEffectorFromParent(oRepStack)
            Me.SetFuncCodeInfo(oFunc, oRepStack)
            oRepStack.PopAll()
            Return oFunc.MakeCode()
        End Function

        Public Sub SetFuncCodeInfo(ByVal v_oFunc As CFunc, _
            ByVal v_oRepStack As CRepStack)
            ' Sets a shared flag on the simple-code controller, so the setting also applies to
            ' code built after this call.
            CodeStruct.SimpleCode.CCtrl.IsJava = MyCtrl.MyPrj.IsJavaLike

            Dim recRep As CMdlEffector.RepInfo = Me.Effector.MakeRepInfo()
            ' Pushed before the inner code is generated so that the stack's replacements apply to
            ' it, and popped at the end so the caller's stack is left as it was.
            v_oRepStack.Push(recRep)
            v_oFunc.RepStack = v_oRepStack
            ' Counter info and variable and constant code are prepared before the logic's code is
            ' generated.
            Me.ElementLogic.MakeCounterInfo(MyCtrl, CodeStruct.SimpleCode.CCtrl.IsJava)
            Me.ElementLogic.SetVarConstCodeForBehavior(v_oFunc)
            Dim sInner As String = Me.ElementLogic.MakeCode()
            ' Replacement runs only when the stack has targets; otherwise the generated text is
            ' used as it is.
            If v_oRepStack.HasTarget() Then
                sInner = v_oRepStack.Replace(sInner)
            End If
            With v_oFunc
                .SetDeclare(Me.Nm, Me.Arg, Me.PreAttr, Me.PostAttr)
                .InnerCode = sInner
                ' Static behaviors are emitted as private functions, and all others as public.
                If Me.IsStatic() Then
                    .Scope = EScope.SC_PRIVATE
                Else
                    .Scope = EScope.SC_PUBLIC
                End If
            End With
            v_oRepStack.Pop()
        End Sub

        ''' <summary>
        ''' Uses only this behavior's own replacement info rather than a stack of parents, and wraps
        ''' the code in a function block that carries the name, description, attributes and note.
        ''' </summary>
        Public Function MakeFuncModule(ByVal v_oGenMgr As CodeGen.CBase) As CodeGen.CCom.MakeBlock.FuncModule
            Dim recRep As CMdlEffector.RepInfo = Me.Effector.MakeRepInfo()

            Me.ElementLogic.MakeCounterInfo(MyCtrl, MyCtrl.MyPrj.IsJavaLike())
            Dim sInner As String = Me.ElementLogic.MakeCode()
            ' A target count of zero skips replacement.
            If recRep.TargetCnt() > 0 Then
                sInner = recRep.Replace(sInner)
            End If

            Dim recFunc As CodeGen.CCom.MakeBlock.FuncModule = CodeGen.CCom.MakeBlock.FuncBlock( _
                Me.Nm, Me.Dscn(), Me.PreAttr, Me.PostAttr(), "", Me.Note)
            recFunc.AddCode(sInner)
            Return recFunc
        End Function

        ''' <summary>
        ''' The order matters: the search text is regenerated first, and then the list is cleared
        ''' and refilled from it.
        ''' </summary>
        Public Sub UpdateUsingElmList()
            SetCodeForSearching()
            m_acsUsingElmList.ClearRec()
            Me.GetAllUsingElmOnCode(m_sCodeForSearching, m_acsUsingElmList)
        End Sub

        Public Sub GetAllUsingElmOnCode(ByVal v_sCode As String, ByVal v_acsMdlList As CBaseList)
            ' Empty code or a missing parent worker adds nothing to the list.
            If v_sCode.Length = 0 OrElse IsNothing(Me.ParentPrc) Then
                Return
            End If
            ' Adds the logic names used in the code, then data elements taken from the worker's
            ' full data without standard elements.
            With Me.ParentPrc
                .GetUsingLogicOnCode(v_sCode, v_acsMdlList)
                .UseDtInfo.FullDataWithoutStdElm.GetUsingElmOnCode(v_sCode, v_acsMdlList)
            End With
        End Sub

        ''' <summary>
        ''' Each state action rewrites model names in turn, so the output of one feeds the next;
        ''' non-state actions are skipped.
        ''' </summary>
        Public Function ExchangeStdVarNmToCodeNm(ByVal v_sCode As String) As String
            Dim sCode As String = v_sCode
            With m_oActionGrpInfo.ElementLogic.ActionPosList
                For i = 0 To .Count - 1
                    Dim mdlPos As CLogicElement.CPosAction = .GetElm(i)
                    If mdlPos.Action().ElmType() = CActionBase.EElmType.STATE Then
                        sCode = DirectCast(mdlPos.Action(), CLogicState).ExchangeMdlNmToCodeNm(sCode)
                    End If
                Next
            End With
            Return sCode
        End Function

        ''' <summary>
        ''' Checks the base component first, and only on a miss generates the logic code and
        ''' searches it for the name as a word.
        ''' </summary>
        Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
            If MyBase.ChkNmOnCode(v_sNm) Then
                Return True
            End If
            Return Me.pSearchWord(m_oActionGrpInfo.ElementLogic.MakeCode(), v_sNm)
        End Function

        ''' <summary>
        ''' Uses pSearchStr instead of pSearchWord on freshly generated code, and does not consult
        ''' the base component.
        ''' </summary>
        Public Function HasThisNmOnCode(ByVal v_sNm As String) As Boolean
            Return Me.pSearchStr(m_oActionGrpInfo.ElementLogic.MakeCode(), v_sNm)
        End Function

        ''' <summary>
        ''' Reads the cached search text, so call SetCodeForSearching or UpdateUsingElmList first to
        ''' get current results.
        ''' </summary>
        Public Function ChkNmOnCodeForSearching(ByVal v_sNm As String) As Boolean
            Return Me.pSearchWord(Me.CodeForSearching, v_sNm)
        End Function

        Public Function HasThisNmOnCodeForSearching(ByVal v_sNm As String) As Boolean
            Return Me.pSearchStr(Me.CodeForSearching, v_sNm)
        End Function

        ''' <summary>
        ''' Returns the base count plus the logic element's count; both append to the same list.
        ''' </summary>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, _
            ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
            Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList) + _
                Me.ElementLogic.MakeSearchInfoList( _
                v_sSearch, v_lstInfoList, Me)
        End Function

        ''' <summary>
        ''' Throws after the base info has been added when this behavior is its worker's own logic.
        ''' </summary>
        Public Overrides Sub AddRelInfo(ByVal v_oCtrl As CCtlr)
            MyBase.AddRelInfo(v_oCtrl)
            If Me.IsPrc() Then
                Throw New Exception("–¢‘Î‰ž")
            End If
        End Sub

        Public Overrides Sub Refactoring(ByVal v_mdlBefData As CBaseElm)
        End Sub

        ''' <summary>
        ''' The logic goes under an EXP group and the arguments under ARG; GetInfoByNode reads back
        ''' the same names.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                ElementLogic.SetInfoToNode(.AddGroup("EXP"))
                .AddData("ARG", m_sArg)
            End With
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                ' A missing EXP child leaves the current logic element untouched.
                If .ChildExists("EXP") Then
                    ElementLogic.GetInfoByNode(.GetChild("EXP"))
                End If
                m_sArg = .GetChildVal("ARG")
            End With
            ' Points the group at this behavior before rebuilding its expression list; a failure
            ' during the rebuild is swallowed so that loading still completes.
            m_oActionGrpInfo.Behavior = Me
            Try
                m_oActionGrpInfo.ResetExpList()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' After the base links, child references and logic links are restored, and standard
        ''' elements are then rebuilt for the project's language style.
        ''' </summary>
        Public Overrides Sub SetMdlLink()
            MyBase.SetMdlLink()
            With m_oActionGrpInfo
                .SetRefToChild()
                .ElementLogic.SetMdlLink()
            End With
            Me.MakeStdElm(MyCtrl.MyPrj.IsJavaLike())
        End Sub

        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            Else
                ' Logic and Arg are compared only when IsDfd is False.
                Dim mdlConts As CBehavior = v_mdlData
                If Me.IsDfd() = False Then
                    If m_oActionGrpInfo.ElementLogic.HasDiff(mdlConts.ElementLogic) Then
                        Return True
                    End If
                    If m_sArg <> mdlConts.m_sArg Then
                        Return True
                    End If
                End If
                Return False
            End If
        End Function

        Public Overrides Function CloneForNewRecord() As CBaseElm
            ' The clone is detached from any parent worker.
            Dim mdlConts As CBehavior = MyBase.CloneForNewRecord()
            mdlConts.m_recParentPrc = Nothing
            Return mdlConts
        End Function

        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            ' Copies this object's state into v_mdlData, not the reverse, so the target receives
            ' this behavior's parent worker and fields.
            With DirectCast(v_mdlData, CBehavior)
                .m_recParentPrc = m_recParentPrc
                If Me.IsDfd() = False Then
                    ' Follows the same direction: this logic is copied into the target's logic,
                    ' and the target's group then relinks its children.
                    m_oActionGrpInfo.ElementLogic.Copy(.m_oActionGrpInfo.ElementLogic)
                    .m_oActionGrpInfo.SetRefToChild()
                End If
                .m_sArg = m_sArg
                .m_iSplitterPos = m_iSplitterPos
                .m_bDataListIsShown = m_bDataListIsShown
                ' The target's expression list is rebuilt and, when the target has a parent
                ' worker, that worker's standard-use info is reset.
                .m_oActionGrpInfo.ResetExpList()
                If (.ParentPrc IsNot Nothing) Then
                    .ParentPrc.ResetUseStdInfo()
                End If
            End With
        End Sub

        ''' <summary>
        ''' False only when the logic element is Nothing.
        ''' </summary>
        Public Function HasExp() As Boolean
            If IsNothing(ElementLogic) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Deletes the logic's operations when it exists, then commits this record.
        ''' </summary>
        Public Overrides Sub DeleteOprt()
            If Me.HasExp() Then
                m_oActionGrpInfo.ElementLogic.DeleteOprt()
            End If
            Commit()
        End Sub

        ''' <summary>
        ''' Renames occurrences both in the open edit form, when the form shows the old name, and in
        ''' the stored logic, with notifications suppressed until after Commit.
        ''' </summary>
        Public Sub ReplaceNmOnCode(ByVal v_sBefNm As String, _
            ByVal v_sAftNm As String)
            ' Checked before any replacement, so the form test still sees the old name.
            Dim bReplacingEditCode As Boolean = pChkDtUsedForEditingCode(v_sBefNm)
            MyCtrl.DoNotNotify = True
            If bReplacingEditCode Then
                DirectCast(Me.EditingForm, FrmBehavior).ReplaceNmOnCode(v_sBefNm, v_sAftNm)
            End If
            With Me.m_oActionGrpInfo
                .ElementLogic.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
            End With
            Commit()
            MyCtrl.DoNotNotify = (False)
        End Sub

        Public Sub ReplaceValGrpOnDt(ByVal v_recDt As Worker.Dt.CDt, _
            ByVal v_recValGrpBef As Worker.Dt.CEnum, _
            ByVal v_recValGrpAf As Worker.Dt.CEnum)
            Dim bReplacingEditCode As Boolean = _
                pChkDtUsedForEditingCode(v_recDt.Nm)
            ' Nothing happens unless the logic reports a replacement. When the form's code uses
            ' the data name and the form needs an update, the replacement is applied to the logic
            ' a second time, then the record is committed, the form is redisplayed and this
            ' behavior is queued for review.
            If Me.m_oActionGrpInfo.ElementLogic.ReplaceValGrpOnDt( _
                v_recDt, v_recValGrpBef, v_recValGrpAf) Then

                MyCtrl.DoNotNotify = True
                If bReplacingEditCode Then
                    If Me.EditingForm.RequireUpdate() Then
                        Me.m_oActionGrpInfo.ElementLogic.ReplaceValGrpOnDt( _
                            v_recDt, v_recValGrpBef, v_recValGrpAf)
                    End If
                End If
                Commit()
                MyCtrl.DoNotNotify = False
                If bReplacingEditCode Then
                    ViewEditForm()
                    MyCtrl.ReviewRecList.AddRecWithKeychk(Me)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Logic titles are replaced first, and the base component's replacements then apply to
        ''' that result.
        ''' </summary>
        Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
            Dim sCode As String = v_sCode
            sCode = Me.m_oActionGrpInfo.ElementLogic.ReplaceTitleOnCode(sCode)
            Return MyBase.ReplaceTitleOnCode(sCode)
        End Function

        ''' <summary>
        ''' Fails on the base check before the logic is checked at all.
        ''' </summary>
        Public Overrides Function ChkForGen(ByVal v_oChkCtrl As CodeGen.CChk) As Boolean
            If Not MyBase.ChkForGen(v_oChkCtrl) Then
                Return False
            End If
            Return Me.m_oActionGrpInfo.ElementLogic.ChkForGen(v_oChkCtrl)
        End Function

        ''' <summary>
        ''' False when no edit form is open; otherwise asks the form whether its current code
        ''' contains the name.
        ''' </summary>
        Protected Function pChkDtUsedForEditingCode(ByVal v_sBefNm As String) As Boolean
            If IsEditing() = False Then
                Return False
            End If
            If DirectCast(Me.EditingForm, FrmBehavior).ChkNmOnCode(v_sBefNm) Then
                Return True
            End If
            Return False
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return New FrmBehavior
        End Function

        ''' <summary>
        ''' A new behavior defaults to a non-class, void component with default logic and a freshly
        ''' built expression list.
        ''' </summary>
        Public Overrides Sub InitOprt()
            MyBase.InitOprt()
            IsClass = False
            Me.m_oActionGrpInfo.Behavior = Me
            Me.m_oActionGrpInfo.ElementLogic().SetDefaultInfo()
            Me.m_oActionGrpInfo.ResetExpList()
            PreAttr = "void"
        End Sub

        ''' <summary>
        ''' Refuses a new expression once the group holds 50 and shows a warning; at 49, one more is
        ''' still allowed.
        ''' </summary>
        Public Function CanCreateNewExpByBE() As Boolean
            If m_oActionGrpInfo.ExpList.Count >= 50 Then
                CMsgMgr.ViewWarn(CMainEditionMsgRes.CNT_RESTRICTION_LOGIC_EXP)
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' A single-element logic is drawn from that element's expression; otherwise the whole
        ''' logic is drawn.
        ''' </summary>
        Public Function GetExpImage() As Drawing.Bitmap
            With m_oActionGrpInfo.ElementLogic()
                If .IsSingleElm() Then
                    Return .GetSingleElmExp().MakeBmpImage()
                Else
                    Return .MakeBmpImage()
                End If
            End With
        End Function

        ''' <summary>
        ''' Standard elements are rebuilt only after a successful base update.
        ''' </summary>
        Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
            If MyBase.UpdateOprt(v_mdlUpdateInfo) = False Then
                Return False
            End If
            MakeStdElm(MyCtrl.MyPrj.IsJavaLike())
            Return True
        End Function

        ''' <summary>
        ''' Factory used by pCreateClone and by the list, since the constructor is Protected.
        ''' </summary>
        Public Shared Function GetNewRec() As CBaseElm
            Return New CBehavior()
        End Function

        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As CTreeNode)
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' Links the action group back to this instance and its children during construction, so
        ''' later calls find those links already set.
        ''' </summary>
        Protected Sub New()
            m_bIsElementConts = True
            IsClass = False
            With m_oActionGrpInfo
                .Behavior = Me
                .SetRefToChild()
            End With
        End Sub

    End Class

End Namespace
