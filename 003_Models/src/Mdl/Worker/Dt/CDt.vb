' Describes one data element that can also act as a group of other data elements. It holds the
' access mode, data type, symbol, value group, default value, IO kind and a child list. The symbol
' is rebuilt from access mode, data type and name by UpdateSymbolNm, which runs after InitOprt,
' after a copy and, for NoPf projects, after ChangeDefNm. AddChild detaches a child from its CFlow
' and sets its Grp back-reference. Divide does the reverse, handing each child back to a flow.
' SetInfoToNode and GetInfoByNode write and read the same tags, and checks for generation recurse
' into every child.
Option Strict On
Option Explicit On

Imports Util
Imports Models.CodeGen.CComFmt
Imports Models.Mdl.Tmg.Tsk.CWorkerGroupDt.GroupDt
Imports Models.Mdl.Tmg.Tsk

Namespace Mdl.Worker.Dt
    Public MustInherit Class CDt : Inherits Models.Mdl.Worker.Dt.CDtBase

        ''' <summary>
        ''' Logger used only for the trace entries written around XML saving and loading.
        ''' </summary>
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Dt.Rec")

        ''' <summary>
        ''' Set by ChangeDefNm in NoPf projects, and saved, loaded, copied and compared in HasDiff
        ''' like the other fields.
        ''' </summary>
        Private m_bIsUserDefine As Boolean = False
        ''' <summary>データアクセス方法</summary>
        Private m_eAccessMode As CComEnumValue.AccessMode = CComEnumValue.AccessMode.VAR
        ''' <summary>データタイプ</summary>
        Private m_sDataType As String = ""
        ''' <summary>シンボル名</summary>
        Private m_sSymbol As String = ""
        ''' <summary>値定数群</summary>
        Private m_recValGrp As CEnum
        ''' <summary>デフォルト値</summary>
        Private m_recDefVal As CEnum.CIoValInf
        ''' <summary>デフォルト値(入力途中の値を含む)</summary>
        Private m_sDefValInput As String = ""
        ''' <summary>IO種別</summary>
        Private m_eIo As CComEnumValue.IoKind = CType(-1, CComEnumValue.IoKind)


        ''' <summary>IO種別</summary>
        Public Property Io() As CComEnumValue.IoKind
            Get
                Return m_eIo
            End Get
            Set(ByVal value As CComEnumValue.IoKind)
                m_eIo = value
            End Set
        End Property
        ''' <summary>ID番号の標題</summary>
        Public ReadOnly Property IoDscn() As String
            Get
                ' Passes the IO kind as an integer, so an unset kind looks up description -1.
                Return CMainCtrl.GetEnumDscn(CComEnumValue.EEnumKind.IO_KIND, CInt(m_eIo))
            End Get
        End Property
        Public Sub ChangeDefNm()
            Dim sSub As String = Nm
            If Nm.IndexOf("_") >= 0 Then
                sSub = Nm.Substring(Nm.IndexOf("_") + 1)
            End If
            If Io = CComEnumValue.IoKind.I Then
                Nm = "DI_" & sSub
            Else
                Nm = "DO_" & sSub
            End If
            ' The description is overwritten with the new name, so any earlier description is
            ' lost.
            Dscn = Nm

            ' Only NoPf projects mark the element as user-defined and regenerate the symbol.
            ' Elsewhere the symbol keeps the old name.
            If MyCtrl.MyPrj.NoPf Then
                IsUserDefine = True
                UpdateSymbolNm()
            End If
        End Sub
        Public Property IsUserDefine() As Boolean
            Get
                Return m_bIsUserDefine
            End Get
            Set(ByVal value As Boolean)
                m_bIsUserDefine = value
            End Set
        End Property
        ''' <summary>データアクセス方法</summary>
        Public Property AccessMode() As CComEnumValue.AccessMode
            Get
                Return m_eAccessMode
            End Get
            Set(ByVal value As CComEnumValue.AccessMode)
                m_eAccessMode = value
            End Set
        End Property
        ''' <summary>データタイプ</summary>
        Public Property DataType() As String
            Get
                Return m_sDataType
            End Get
            Set(ByVal value As String)
                m_sDataType = value
            End Set
        End Property
        ''' <summary>シンボル名</summary>
        Public Property Symbol() As String
            Get
                Return m_sSymbol
            End Get
            Set(ByVal value As String)
                m_sSymbol = value
            End Set
        End Property
        ''' <summary>値定数群</summary>
        Public Property ValGrp() As CEnum
            Get
                Return m_recValGrp
            End Get
            Set(ByVal value As CEnum)
                m_recValGrp = value
            End Set
        End Property
        ''' <summary>デフォルト値</summary>
        Public Property DefVal() As CEnum.CIoValInf
            Get
                Return m_recDefVal
            End Get
            Set(ByVal value As CEnum.CIoValInf)
                m_recDefVal = value
            End Set
        End Property
        ''' <summary>デフォルト値(入力途中の値を含む)</summary>
        Public Property DefValInput() As String
            Get
                Return m_sDefValInput
            End Get
            Set(ByVal value As String)
                m_sDefValInput = value
            End Set
        End Property
        ''' <summary>定数であることを返します。</summary>
        Public ReadOnly Property IsFunc() As Boolean
            Get
                ' True only for the FUNC access mode. IsOutputFunc builds on this.
                If AccessMode = CComEnumValue.AccessMode.FUNC Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
        ''' <summary>デフォルト値を文字列化します。</summary>
        Public Function GetDefVal() As String
            ' With no DefVal object, the raw text typed so far is returned. ChkForGen treats a
            ' zero-length result as a missing default.
            If IsNothing(DefVal) Then
                Return DefValInput
            End If

            ' An empty value name is only logged. The full name is still returned.
            If DefVal.Nm.Length = 0 Then
                CMsgMgr.Dbg("DEBUG:DefValNm='' in RecIoDt.GetDefVal()")
            End If
            Return DefVal.FullNm
        End Function
        ''' <summary>デフォルト値を文字列化します。</summary>
        Public Function GetViewDefVal() As String
            ' Same fallback as GetDefVal, but returns the value's Title for display instead of its
            ' full name.
            If IsNothing(DefVal) Then
                Return DefValInput
            End If

            Return DefVal.Title
        End Function

        ''' <summary>子Dt群</summary>
        Private m_acsDtList As New CDtBaseList
        ''' <summary>子Dt群</summary>
        Public ReadOnly Property DtList() As CDtBaseList
            Get
                Return m_acsDtList
            End Get
        End Property
        ''' <summary>Grpが持つ子供の種別</summary>
        Private m_eChildKind As CDtBase.EObjType
        ''' <summary>Grpが持つ子供の種別</summary>
        Public Shadows Property ChildKind() As CDtBase.EObjType
            Get
                Return m_eChildKind
            End Get
            Set(ByVal value As CDtBase.EObjType)
                m_eChildKind = value
            End Set
        End Property
        ''' <summary>
        ''' The cast throws if the node is not a CDtBase. The child's AryCnt is reset to 0 and its
        ''' old flow is released on both sides. That flow is left with no entity and is later pruned
        ''' by CFlowList.DelInvalidFlow or MakeXmlNode.
        ''' </summary>
        Public Overrides Sub AddChild(ByVal v_recBase As Mdl.CNode)
            Dim recDt As CDtBase = CType(v_recBase, CDtBase)
            recDt.Grp = Me
            recDt.AryCnt = 0
            If Not IsNothing(recDt.Flow) Then recDt.Flow.ReleaseEntity()
            recDt = Nothing
            Me.DtList.AddRec(v_recBase)
        End Sub
        ''' <summary>
        ''' Only clears the back-reference. The removed element has no flow afterwards, so the
        ''' caller must attach one, as Divide does.
        ''' </summary>
        Public Sub RemoveChild(ByVal v_recBase As CDtBase)
            v_recBase.Grp = Nothing
            Me.DtList.RemoveRec(v_recBase)
        End Sub
        Public Function CreateNewChild() As CDtBase
            Throw New Exception("未対応")
        End Function
        ''' <summary>
        '子グループの入出力種別
        ''' </summary>
        Public Function ChildIo() As CComEnumValue.IoKind
            ' Reads the IO kind of the first child only and assumes that child is a CDt. An empty
            ' list gives -1.
            If DtList.Count > 0 Then
                Dim dtc As CDt = CType(DtList.GetElm(0), CDt)
                Return dtc.Io
            Else
                Return CType(-1, CComEnumValue.IoKind)
            End If
        End Function
        ''' <summary>
        'グループからDtを分離する処理です。
        '</summary>
        Public Function Divide() As CList
            ' Removes children from the end one by one. Each child removed while others remain
            ' gets a clone of this group's flow, which is added under the same parent node. The
            ' last one removed, the first child, takes over this group's own flow. For children A,
            ' B, C: C and B get new flows, A replaces the group on the original flow, and the
            ' returned list holds those two new flows. It expects at least one child and a flow
            ' with a parent.
            Dim lstFlow As New CList
            With DtList
                Dim dtc As CDtBase
                Do
                    dtc = CType(.GetLastElm, CDtBase)
                    Me.RemoveChild(dtc)
                    If .Count = 0 Then
                        Exit Do
                    End If
                    Dim recFlow As CFlow = CType(Flow.Clone, CFlow)
                    recFlow.DtEntity = dtc
                    lstFlow.Add(recFlow)
                    Flow.ParentNode.AddChild(recFlow)

                    ' Setting DtEntity on the clone has already pointed the child's Flow at it
                    ' before this notification.
                    MyCtrl.NotifyExtDtAddRemove(dtc, False)
                Loop

                Flow.DtEntity = dtc

                MyCtrl.NotifyExtDtAddRemove(dtc, False)
            End With

            Return lstFlow
        End Function
        ''' <summary>
        'グループに子供を追加する処理です。
        '</summary>
        Public Sub AddToGrp(ByVal v_recFlow As CFlow)
            Dim recDt As CDtBase = v_recFlow.DtEntity
            Me.AddChild(recDt)
            Commit()
            v_recFlow.DeleteOprt()
        End Sub
        ''' <summary>
        'グループ間のDt移動処理です。
        '</summary>
        Public Sub MoveChild(ByVal v_recIo As CDtBase, ByVal v_recGrpTo As CDt)
            ' Goes through AddChild, so the moved element also gets its AryCnt reset and any flow
            ' released.
            Me.RemoveChild(v_recIo)
            v_recGrpTo.AddChild(v_recIo)
        End Sub
        ''' <summary>
        'グループ間にDtコピー処理です。
        '</summary>
        Public Sub CopyChild(ByVal v_recDt As CDtBase)
            ' A CDt child's copy brings its own children with it, because MakeCopyDataAndAdd
            ' recurses.
            Dim recNew As CDtBase = CType(v_recDt.MakeCopyDataAndAdd, CDtBase)

            Me.AddChild(recNew)
        End Sub

        ''' <summary>
        ''' In this class MakeSymbolNm returns an empty string for every mode except VAR. Unless a
        ''' subclass overrides it, a non-VAR copy therefore gets an empty symbol here.
        ''' </summary>
        Public Overrides Function MakeCopyDataAndAdd() As Mdl.CNode
            Dim recNew As CDt = CType(MyBase.MakeCopyDataAndAdd(), CDt)
            If recNew.AccessMode <> CComEnumValue.AccessMode.VAR Then
                recNew.UpdateSymbolNm()
            End If

            ' Clears whatever list the base copy produced, then deep-copies each child. Adding the
            ' copies through AddChild points their Grp at the new group rather than this one.
            recNew.m_acsDtList.ClearRec()
            With m_acsDtList
                For imcA As Integer = 0 To .Count - 1
                    Dim recA As CDtBase = CType(.GetElm(imcA), CDtBase)
                    recNew.AddChild(recA.MakeCopyDataAndAdd())
                Next
            End With

            Return recNew
        End Function
        Public Overrides Function MakeCopyDtFromExtDt() As CBaseElm
            Dim recNew As CDt = CType(GetNewRec, CDt)

            Throw New Exception("未対応")
        End Function

        ''' <summary>
        ''' Deletes the child records along with this element. CFlow.DeleteOprt reaches the same
        ''' child deletion through DeleteOprtSub.
        ''' </summary>
        Public Overrides Sub DeleteOprt()
            MyBase.DeleteOprt()

            Me.m_acsDtList.DeleteRec()
        End Sub
        Public Overrides Sub DeleteOprtSub()
            MyBase.DeleteOprtSub()
            Me.m_acsDtList.DeleteRec()
        End Sub

        ''' <summary>
        ''' After the base sync, the child list is rebuilt as a clone of the target's list.
        ''' </summary>
        Public Overrides Sub SynchronusModel(ByVal v_recTargetData As CBaseElm)
            MyBase.SynchronusModel(v_recTargetData)

            Dim recTarget As CDt = CType(v_recTargetData, CDt)

            Me.m_acsDtList.ClearRec()
            Me.m_acsDtList.Clone(recTarget.m_acsDtList)

        End Sub
        ''' <summary>Symbol名称を設定します。</summary>
        Public Overridable Function MakeSymbolNm(ByVal v_eAccess As CComEnumValue.AccessMode, ByVal v_sDataType As String, ByVal v_sNm As String) As String
            Dim sWord As String = ""
            If v_eAccess = CComEnumValue.AccessMode.VAR Then
                sWord = Models.CodeGen.CComFmt.Com2.GetVarSymbolNm(v_sDataType, v_sNm)
            End If

            Return sWord
        End Function
        ''' <summary>Copy時のSymbol名称を設定します。</summary>
        Public Function MakeCopySymbolNm(ByVal v_recTask As CWorkerGroup) As String
            Dim sWord As String = ""
            If AccessMode <> CComEnumValue.AccessMode.VAR Then
                sWord = Models.CodeGen.CComFmt.Com2.GetVarSymbolNm(DataType, Nm)
            Else
                sWord = Symbol
            End If
            Return sWord & "_" & v_recTask.Nm
        End Function
        Public Function GetDtFncOutOprt(ByVal v_sDtExtVal As String) As String
            ' Replaces every occurrence of "value" in the function symbol, case-sensitively, with
            ' the given text.
            Return GetDtFncOutSymbol().Replace("value", v_sDtExtVal)
        End Function
        Public Function ExchangeCodeToOutFunc(ByVal v_sCode As String) As String
            ' Returns the code unchanged when the name does not appear even as a substring.
            If v_sCode.IndexOf(Nm) < 0 Then Return v_sCode

            Dim sFncSymbol As String = GetDtFncOutSymbol()
            Return ClsMdlCom.ReplaceSettingToFunction(v_sCode, Nm, sFncSymbol, "value")
        End Function
        Public Function GetDtFncOutSymbol() As String
            Return Models.CodeGen.CComFmt.Com2.ModFuncNm(Symbol)
        End Function

        Public Overridable Sub UpdateSymbolNm()
            Symbol = MakeSymbolNm(AccessMode, DataType, Nm)
        End Sub
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
            Dim imcCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList)
            ' Adds any hit in the symbol to the count found by the base fields.
            imcCnt += pSearchStrAndAddToList(m_sSymbol, v_sSearch, v_lstInfoList)
            Return imcCnt
        End Function
        Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
            Dim imcCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)
            ' The symbol field is rewritten in place, and its replacement count is added to the
            ' base count.
            imcCnt += pSearchStrRep(m_sSymbol, v_sSearch, v_sReplace, m_sSymbol)
            Return imcCnt
        End Function

        ''' <summary>
        ''' Maps a value's full name to its Value through the value group. With no group, or no
        ''' matching value, it returns the SimuVal property rather than the argument.
        ''' </summary>
        Public Overrides Function RealSimuVal(ByVal v_sSimuVal As String) As String
            If Not IsNothing(ValGrp) Then
                Dim recIoVal As CEnum.CIoValInf
                recIoVal = CType(ValGrp.GetValByFullNm(v_sSimuVal), CEnum.CIoValInf)
                If IsNothing(recIoVal) Then
                    Return SimuVal
                Else
                    Return recIoVal.Value
                End If
            Else
                Return SimuVal
            End If
        End Function

        Public Overrides Sub InitOprt()
            MyBase.InitOprt()

            ' The default data type depends on the project. Java-like projects use the
            ' DATA_TYPE_DEF constant, others the description of DATA_TYPE entry 0.
            If MyCtrl.MyPrj.IsJavaLike Then
                m_sDataType = Models.CodeGen.CComFmt.DATA_TYPE_DEF
            Else
                m_sDataType = CMainCtrl.GetEnumDscn(CComEnumValue.EEnumKind.DATA_TYPE, 0)
            End If

            ' The value group starts as the controller's boolean constant group, and the default
            ' becomes the second entry of its value list. With no such group, both stay Nothing.
            m_recValGrp = CType(Me.MyCtrl.GetBoolCnst, CEnum)
            If Not IsNothing(m_recValGrp) Then
                m_recDefVal = CType(m_recValGrp.ValList.GetElm(1), CEnum.CIoValInf)
            End If

            ' Runs last so the symbol reflects the data type just chosen.
            UpdateSymbolNm()
        End Sub
        Public Overrides Sub AddRelInfo(ByVal v_oCtrl As CCtlr)
            MyBase.AddRelInfo(v_oCtrl)
            If DtList.Count > 0 Then
                DtList.AddRelInfo(v_oCtrl)
            End If
        End Sub
        ''' <summary>生成可能かを検査し問題がある場合はエラーリストに登録する</summary>
        ''' <returns>True:生成可能</returns>
        Public Overrides Function ChkForGen(ByVal v_oChkCtrl As CodeGen.CChk) As Boolean
            ' Keeps checking after a failure, so every problem of this element and of all its
            ' children reaches the error list in one pass.
            Dim bRtn As Boolean = MyBase.ChkForGen(v_oChkCtrl)

            If Symbol.Length = 0 Then
                v_oChkCtrl.AddErrMsg(Me, CCodeGenMsgRes.NO_SYMBOL_DT)
                bRtn = False
            End If

            ' A default value is required only when the IO kind is O.
            If GetDefVal.Length = 0 AndAlso pDefValNeed() Then
                v_oChkCtrl.AddErrMsg(Me, CCodeGenMsgRes.NO_DT_DEFVAL)
                bRtn = False
            End If

            With DtList
                For imcA As Integer = 0 To .Count - 1
                    Dim recDt As CDtBase = CType(.GetElm(imcA), CDtBase)
                    If Not recDt.ChkForGen(v_oChkCtrl) Then
                        bRtn = False
                    End If
                Next
            End With

            Return bRtn
        End Function
        Public Overrides Function ChkElmUsedOnCode(ByVal v_sCode As String) As Boolean
            If MyBase.ChkElmUsedOnCode(v_sCode) Then Return True

            For Each recDt As CDtBase In DtList
                If recDt.ChkElmUsedOnCode(v_sCode) Then Return True
            Next

            Return False
        End Function
        Public Overrides Function ChkTaskDtForGen(ByVal v_bFrom As Boolean, ByVal v_recTaskDt As CWorkerGroupDt.GroupDt, ByVal v_oChkCtrl As CodeGen.CChk) As Boolean
            Dim bRtn As Boolean = MyBase.ChkTaskDtForGen(v_bFrom, v_recTaskDt, v_oChkCtrl)

            Dim recCopyInf As CopyInf
            ' Picks the copy settings for the side being checked: CopyInfFr when copying from,
            ' CopyInfTo when copying to.
            If v_bFrom Then
                recCopyInf = v_recTaskDt.CopyInfFr
            Else
                recCopyInf = v_recTaskDt.CopyInfTo
            End If

            If Not recCopyInf.ChkForGen(v_oChkCtrl) Then
                bRtn = False
            End If

            ' On the copy-to side, external data must have a default value whatever its IO kind.
            If Not v_bFrom Then
                If Me.IsExtDt AndAlso GetDefVal.Length = 0 Then
                    v_oChkCtrl.AddErrMsg(Me, CCodeGenMsgRes.NO_DT_DEFVAL)
                    bRtn = False
                End If
            End If

            Return bRtn
        End Function

        ''' <summary>
        ''' The value group and the default value are saved as keys, not content. GetInfoByNode only
        ''' records those keys, and rebuilds the child list with its child kind.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            ' Tag names written here must match those read in GetInfoByNode.
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

            MyBase.SetInfoToNode(v_ndGroup)

            With v_ndGroup
                ' Enums and the Boolean are stored as CStr text and read back with CInt and CBool.
                .AddData("IS_USER_DEFINE", CStr(m_bIsUserDefine))
                .AddData("ACCESS_MODE", CStr(m_eAccessMode))
                .AddData("DATA_TYPE", m_sDataType)
                .AddData("SYMBOL_NAME", m_sSymbol)
                pSetInfoToXmlNodeAsKey(v_ndGroup, m_recValGrp, "CNST_GRP")
                pSetInfoToXmlNodeAsKey(v_ndGroup, m_recDefVal, "DEFAULT_VALUE")
                .AddData("DEFAULT_VALUE_STR", m_sDefValInput)
                .AddData("IO", CStr(m_eIo))
                .AddData("CHILD_KIND", CStr(m_eChildKind))

                ' Children go into the "DT_LST" array group and are rebuilt on load with the saved
                ' CHILD_KIND.
                m_acsDtList.SetInfoToNode(.AddGrpArray("DT_LST"))
            End With

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        ''' <summary>変数に値を転記します。</summary>
        ''' <param name="v_ndGroup">XMLノード</param>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

            MyBase.GetInfoByNode(v_ndGroup)
            ' Only the saved keys are recorded here. The value group and default value objects are
            ' not set by this method.
            pAddKeyFromXml(v_ndGroup, "CNST_GRP")
            pAddKeyFromXml(v_ndGroup, "DEFAULT_VALUE")

            ' A missing IS_USER_DEFINE tag keeps the current value. The numeric tags use CInt
            ' without a check, so an empty ACCESS_MODE, IO or CHILD_KIND throws
            ' InvalidCastException.
            If v_ndGroup.GetChildVal("IS_USER_DEFINE").Length > 0 Then m_bIsUserDefine = CBool(v_ndGroup.GetChildVal("IS_USER_DEFINE"))
            m_eAccessMode = CType(CInt(v_ndGroup.GetChildVal("ACCESS_MODE")), CComEnumValue.AccessMode)
            m_sDataType = v_ndGroup.GetChildVal("DATA_TYPE")
            m_sSymbol = v_ndGroup.GetChildVal("SYMBOL_NAME")
            m_sDefValInput = v_ndGroup.GetChildVal("DEFAULT_VALUE_STR")
            m_eIo = CType(CInt(v_ndGroup.GetChildVal("IO")), CComEnumValue.IoKind)
            ' Must be read before the list is created, because it selects the type of every child.
            m_eChildKind = CType(CInt(v_ndGroup.GetChildVal("CHILD_KIND")), CDtBase.EObjType)
            m_acsDtList.CreateRecByType(CType(v_ndGroup.GetChild("DT_LST"), Util.CXml.NodeTree), m_eChildKind, MyCtrl)

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        Public Overrides Sub SetMdlLink()
            MyBase.SetMdlLink()

            pGetLinkKey("CNST_GRP")

            Throw New Exception("未対応")
        End Sub

        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            ' Returns at the first difference. The referenced value group and default value are
            ' compared with pMdlEqualChk, and the children through ChkDiff.
            If MyBase.HasDiff(v_mdlData) Then Return True

            Dim recTarget As CDt = CType(v_mdlData, CDt)

            If recTarget.m_eAccessMode <> Me.m_eAccessMode Then Return True
            If recTarget.m_sDataType <> Me.m_sDataType Then Return True
            If recTarget.m_bIsUserDefine <> Me.m_bIsUserDefine Then Return True
            If recTarget.m_sDefValInput <> Me.m_sDefValInput Then Return True
            If recTarget.m_sSymbol <> Me.m_sSymbol Then Return True
            If pMdlEqualChk(recTarget.m_recValGrp, Me.m_recValGrp) = False Then Return True
            If pMdlEqualChk(recTarget.m_recDefVal, Me.m_recDefVal) = False Then Return True

            If recTarget.m_eIo <> Me.m_eIo Then Return True
            If Me.m_acsDtList.ChkDiff(recTarget.m_acsDtList) Then Return True

            Return False
        End Function
        ''' <summary>モデルのコピーを行います。</summary>
        ''' <param name="v_mdlData">コピー元のモデルを設定します。</param>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            ' The cast throws unless the source is a CDt.
            CopyOfDtInfo(CType(v_mdlData, CDt))
        End Sub
        ''' <summary>モデルのコピーを行います。</summary>
        ''' <param name="v_recDt">コピー元のモデルを設定します。</param>
        Public Sub CopyOfDtInfo(ByVal v_recDt As CDt)
            MyBase.Copy(v_recDt)

            With v_recDt
                m_bIsUserDefine = .m_bIsUserDefine
                m_eAccessMode = .m_eAccessMode
                m_sDataType = .m_sDataType
                m_sSymbol = .m_sSymbol
                m_recValGrp = .m_recValGrp
                m_recDefVal = .m_recDefVal
                m_sDefValInput = .m_sDefValInput
                m_eIo = .m_eIo
                m_eChildKind = .m_eChildKind

                ' The child list is cloned from the source after all scalar fields are taken.
                m_acsDtList.Clone(.m_acsDtList)
            End With
        End Sub
        Public Overrides Function IsOutputFunc() As Boolean
            ' True only for a FUNC access element whose IO kind is O. Both operands are evaluated
            ' because And does not short-circuit.
            If IsFunc And Io = CComEnumValue.IoKind.O Then
                Return True
            Else
                Return False
            End If
        End Function
        Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
            Dim sWork As String = v_sCode
            ' The value names are replaced only when ChkNmHit finds the group name in the code.
            ' The child list then applies its own replacements to the result.
            sWork = Util.CSrchRep.ReplaceWord(sWork, Nm, DefTitle)

            If Not IsNothing(ValGrp) Then
                With ValGrp
                    If .ChkNmHit(sWork) Then
                        For imcA As Integer = 0 To .ValList.Count - 1
                            Dim recVal As CEnum.CIoValInf = CType(.ValList.GetElm(imcA), CEnum.CIoValInf)
                            sWork = Util.CSrchRep.ReplaceWord(sWork, recVal.FullNm, recVal.Title)
                        Next
                    End If
                End With
            End If


            sWork = DtList.ReplaceTitleOnCode(sWork)

            Return sWork
        End Function
        ''' <summary>
        ''' For each word-match of this element's name, it finds the next old-group value after it.
        ''' If the text between them, trimmed, is under three characters (such as "=="), that value
        ''' is swapped for the entry at the same index in the new group, clamped to its last index.
        ''' Example: "x == G_B" with old values G_A, G_B and new values H_A only: index 1 is clamped
        ''' to 0, giving "x == H_A". An empty new group gives -1, and the value is replaced with an
        ''' empty string.
        ''' </summary>
        Public Function ReplaceValGrpOnCode(ByVal v_sCode As String, _
                    ByVal v_recValGrpBef As CEnum, ByVal v_recValGrpAf As CEnum) As String
            Dim sWork As String = v_sCode
            Dim imIdx As Integer = 0
            imIdx = CSrchRep.SearchWordOnCCode(sWork, Nm, imIdx, False)

            While imIdx >= 0
                Dim sWord As Integer = sWork.IndexOf(v_recValGrpBef.Nm, imIdx)
                If sWord < 0 Then Exit While

                Dim imEnd As Integer = CSrchRep.SearchWordEndIdx(sWork, sWord, False, False)
                Dim sVal As String = CSrchRep.SubStr(sWork, sWord, imEnd)
                Dim imFind As Integer = v_recValGrpBef.HasVal(sVal)
                If imFind >= 0 Then
                    Dim imDiffLength As Integer = CSrchRep.SubStr(sWork, imIdx + Nm.Length, sWord - 1).Trim.Length
                    If imDiffLength < 3 Then
                        Dim sValFull As String = ""
                        Dim bcsValGrp As CEnumBase.ValAcs = v_recValGrpAf.ValList
                        If bcsValGrp.Count <= imFind Then
                            imFind = bcsValGrp.Count - 1
                        End If
                        If imFind >= 0 Then
                            sValFull = CType(bcsValGrp.GetElm(imFind), CEnumBase.ValInf).FullNm
                        End If

                        sWork = CSrchRep.ReplaceByIdx(sWork, sWord, imEnd, sValFull)
                        ' Searching resumes after the inserted text, so the new value is not
                        ' scanned again.
                        imIdx = sWord + sValFull.Length
                    Else
                        ' The gap is too long to count as a comparison, so the search continues
                        ' from the value's position.
                        imIdx = sWord
                    End If
                Else
                    ' The word is not a value of the old group, so the search skips past this
                    ' occurrence of the name.
                    imIdx += Nm.Length
                End If

                imIdx = CSrchRep.SearchWordOnCCode(sWork, Nm, imIdx, False)
            End While
            Return sWork
        End Function

        Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As Mdl.CBaseElm) As Boolean
            Throw New Exception("未対応")
        End Function
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function
        Public Overrides ReadOnly Property ElmNm() As String
            Get
                Return CWordRes.Inst.ELM_NM_DT
            End Get
        End Property
        Protected Function pDefValNeed() As Boolean
            If Io = CComEnumValue.IoKind.O Then Return True Else Return False
        End Function

        ''' <summary>
        ''' Instances come only from subclasses, since the class is MustInherit and this constructor
        ''' is protected.
        ''' </summary>
        Protected Sub New()
        End Sub
    End Class

End Namespace
