' A model node that holds a macro list, a formal parameter list and per-instance parameter
' overrides, and resolves parameter values for code generation. A value lookup tries the overrides
' first, then the node's own defaults, then the defaults of the linked reference effector. Setting
' a value records an override only when it changes the resolved value, and SetMdlLink later
' removes overrides that equal a default. MakeRepInfo turns macros and parameters into a RepInfo,
' whose Replace rewrites words in code text. The serialization, copy, diff, search and sync
' overrides handle all three collections alongside the base node. CntrInfo turns _dly calls in
' code lines into counter code.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports CodeStruct.SimpleCode

Namespace Mdl
Public Class CMdlEffector
    Inherits CNode
    Implements CSubParamInf.IEffector


#Region "Member"

    ''' <summary>
    ''' The node that UpdateOprt saves to its own XML file. Copy passes it to the target by
    ''' reference.
    ''' </summary>
    Private m_mdlNodeInf As CNode
    Private m_acsMacroList As New CSubMacroAcs
    Private m_acsParamList As New CSubParamAcs
    ''' <summary>
    ''' Parameter overrides keyed by parameter name, kept in insertion order.
    ''' </summary>
    Private m_lstParamSettings As New Util.CListStr

    ''' <summary>
    ''' Enumeration records. LoadValGrpList replaces the whole list each time it runs.
    ''' </summary>
    Private m_acsIoValGrp As New Models.Mdl.Worker.Dt.CEnumList

#End Region

#Region "Property"

    Property NodeInf() As CNode
        Get
            Return m_mdlNodeInf
        End Get
        Set(ByVal value As CNode)
            m_mdlNodeInf = value
        End Set
    End Property

    ReadOnly Property ParamList() As CSubParamAcs Implements CSubParamInf.IEffector.ParamList
        Get
            Return m_acsParamList
        End Get
    End Property

    ReadOnly Property ParamSettings() As Util.CListStr
        Get
            Return m_lstParamSettings
        End Get
    End Property

    ReadOnly Property MacroList() As CSubMacroAcs
        Get
            Return m_acsMacroList
        End Get
    End Property

    ReadOnly Property ValGrpList() As Worker.Dt.CEnumList
        Get
            Return m_acsIoValGrp
        End Get
    End Property

    '=====================================
    'パラメータ
    '=====================================

    'パラメータの値
    Default Property ParamVal(ByVal v_recParam As CSubParamInf) As String
        Get
            ' Resolves by the record's name, so a record and its name always give the same value.
            Return ParamVal(v_recParam.Nm)
        End Get
        Set(ByVal value As String)
            ParamVal(v_recParam.Nm) = value
        End Set
    End Property
    ''' <summary>
    ''' The lookup order means an override always wins. For a name N with no override, own default
    ''' "3" and reference default "5", the getter returns "3". The result is Nothing only when no
    ''' level knows the name.
    ''' </summary>
    Default Overridable Property ParamVal(ByVal v_sParamNm As String) As String
        Get
            '形式パラメータの値 レコードがなければnothing
            With Me.m_lstParamSettings
                If .Contains(v_sParamNm) = True Then
                    Return .Val(v_sParamNm)
                End If
            End With

            With Me.ParamList
                If .ElmExistsByNm(v_sParamNm) = True Then
                    Return CType(.GetElmByNm(v_sParamNm), CSubParamInf).DefVal
                End If
            End With

            If HasRefLink() = True Then
                With CType(Me.pRefLink, CMdlEffector).ParamList
                    If .ElmExistsByNm(v_sParamNm) = True Then
                        Return CType(.GetElmByNm(v_sParamNm), CSubParamInf).DefVal
                    End If
                End With
            End If

            Return Nothing
        End Get
        Set(ByVal value As String)
            With Me.m_lstParamSettings
                ' An existing override is always overwritten, even with a value that equals the
                ' default.
                If .Contains(v_sParamNm) = True Then
                    .Val(v_sParamNm) = value
                Else
                    ' A new record is added only when the value differs from what the getter
                    ' currently resolves, so assigning the default creates nothing. VB string
                    ' comparison treats Nothing as "", so assigning "" to an unknown name also
                    ' adds nothing.
                    If Me(v_sParamNm) <> value Then
                        .Add(v_sParamNm, value)
                    End If
                End If
            End With
        End Set

    End Property

    Overridable Function GetParamSettings() As Util.CValSelection
        Dim r_oList As New Util.CValSelection

        ' ParamList builds the selection from the current overrides. This class only supplies the
        ' list and the target.
        Me.ParamList.GetParamSettings(Me.m_lstParamSettings, r_oList)

        Return r_oList
    End Function
    ''' <summary>
    ''' Falls back to "," when the delimiter is empty. For items A=1 and B=2 with an empty
    ''' delimiter, the result is "A=1,B=2". A delimiter goes only between items, so one item gives
    ''' no delimiter at all.
    ''' </summary>
    Function GetParamSettingsDscn(ByVal v_sDlmt As String) As String
        Dim l_sDlmt As String = ","
        If v_sDlmt.Length > 0 Then
            l_sDlmt = v_sDlmt
        End If

        Dim l_oList As Util.CValSelection = Me.GetParamSettings
        Dim l_sDscn As String = ""

        With l_oList
            For l_iIdx As Integer = 0 To .Count - 1
                If l_iIdx > 0 Then
                    l_sDscn &= l_sDlmt
                End If

                With .GetItem(l_iIdx)
                    l_sDscn &= .Title & "=" & .Val.ToString
                End With

            Next l_iIdx
        End With

        Return l_sDscn
    End Function

    Overridable Function MakeFullMacroList() As CSubMacroAcs
        Return Me.MacroList.GetInnerReplacedList
    End Function

    ''' <summary>
    ''' Each parameter's resolved value (override, then defaults) is checked with IsGenParam. Only
    ''' accepted values produce code, joined with CRLF and with no trailing line break.
    ''' </summary>
    Function MakeParamCode(ByVal v_acsParamList As CSubParamAcs) As String
        With v_acsParamList
            Dim l_sParam As String = ""
            For l_iPrmIdx As Integer = 0 To .Count - 1
                Dim l_recParam As CSubParamInf = CType(.GetElm(l_iPrmIdx), CSubParamInf)
                With l_recParam
                    Dim l_sPrmVal As String = Me.ParamVal(l_recParam)
                    If .IsGenParam(l_sPrmVal) = True Then
                        If l_sParam.Length > 0 Then
                            l_sParam &= vbCrLf
                        End If

                        '仮パラメータからのコードは生成しない
                        l_sParam &= .MakeParamCode(l_sPrmVal)
                    End If

                End With
            Next l_iPrmIdx

            Return l_sParam
        End With
    End Function


    ''' <summary>
    ''' Gives True when ParamList reports that the name is used in one of its formulas.
    ''' </summary>
    Overridable Function ChkParamUsedInFormula(ByVal v_sParamNm As String) As Boolean
        If Me.ParamList.ChkParamUsedInFormula(v_sParamNm) = True Then
            Return True
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' 計算式を使っている形式パラメータに対し、現在のパラメータ値を適用
    ''' </summary>
    ''' <param name="v_sParamNm">計算式のパラメータ</param>
    Function UpdateFormulaVal(ByVal v_sParamNm As String) As Boolean
        ' Recomputes formula values only when the named parameter feeds a formula. The result is
        ' True when nothing needed updating or the update produced no error text.
        If Me.ChkParamUsedInFormula(v_sParamNm) = True Then
            Return Me.UpdateFormulaVal() = ""
        End If

        Return True
    End Function
    ''' <summary>
    ''' Applies the node's own overrides to the formulas. Returns "" on success, otherwise the error
    ''' text from ParamList.
    ''' </summary>
    Overridable Function UpdateFormulaVal() As String
        Return Me.UpdateFormulaVal(Me, Me.m_lstParamSettings)
    End Function
    Function UpdateFormulaVal(ByVal v_oParamValInfo As CSubParamInf.IEffector, _
                              ByVal v_lstParamSettings As Util.CListStr) As String
        If Me.ParamList.UpdateFormulaVal(v_oParamValInfo, v_lstParamSettings) = False Then
            Return Me.ParamList.GetFormulaErr
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Macros are added before the parameter settings.
    ''' </summary>
    Overridable Function MakeRepInfo() As RepInfo
        Dim r_oRepInfo As New RepInfo

        '■作成された影響情報を返す(コード情報の生成は行わない)
        Me.AddRepInfo(Me.m_acsMacroList, r_oRepInfo)

        Me.AddRepInfo(Me.m_lstParamSettings, r_oRepInfo)

        Return r_oRepInfo
    End Function

    Sub AddRepInfo(ByVal v_lstParamValList As Util.CListStr, ByVal v_oRepInfo As RepInfo)
        Me.ParamList.AddRepInfo(v_lstParamValList, v_oRepInfo)
    End Sub

    Sub AddRepInfo(ByVal v_acsMacroList As CSubMacroAcs, ByVal v_oRepInfo As RepInfo)
        ' Macros are expanded against each other first, so each ModVal added already has inner
        ' macro references replaced. AddInfo replaces an earlier entry with the same name.
        Dim l_acsMacroList As CSubMacroAcs = v_acsMacroList.GetInnerReplacedList
        For Each recMacro As CSubMacroInf In l_acsMacroList
            v_oRepInfo.AddInfo(recMacro.Nm, recMacro.ModVal)
        Next
    End Sub

    ''' <summary>
    ''' After this, every formal parameter has an explicit override equal to its default. A later
    ''' SetMdlLink would remove these again because they match the defaults.
    ''' </summary>
    Sub ResetParamSettings()
        Me.m_lstParamSettings.Clear()
        With Me.ParamList
            For ixParam As Integer = 0 To .Count - 1
                Dim l_recParam As CSubParamInf = CType(.GetElm(ixParam), CSubParamInf)

                With Me.m_lstParamSettings
                    .Add(l_recParam.Nm, l_recParam.DefVal)
                End With
            Next ixParam
        End With
    End Sub

    ''' <summary>
    ''' Turns an unresolved name into "" instead of Nothing, so callers can concatenate the result
    ''' directly.
    ''' </summary>
    Overridable Function GetParamVal(ByVal v_sKeyword As String) As String Implements CSubParamInf.IEffector.GetParamVal
        Dim l_sVal As String = Me(v_sKeyword)
        If IsNothing(l_sVal) = True Then
            Return ""
        End If

        Return l_sVal
    End Function

    ''' <summary>
    ''' True whenever any lookup level knows the name, even when the resolved value is an empty
    ''' string.
    ''' </summary>
    Overridable Function ChkParamVal(ByVal v_sKeyword As String) As Boolean Implements CSubParamInf.IEffector.ChkParamVal
        Dim l_sVal As String = Me(v_sKeyword)
        If IsNothing(l_sVal) = True Then
            Return False
        End If

        Return True
    End Function

#End Region
#Region "Serialize"

    Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, _
                                          ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        ' Total number of matches found in the base node, the macros, the parameters and the
        ' override values.
        Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList) + _
        Me.m_acsMacroList.MakeSearchInfoList(v_sSearch, v_lstInfoList, Me) + _
        Me.m_acsParamList.MakeSearchInfoList(v_sSearch, v_lstInfoList, Me) + _
        Me.pSearchStrAndAddToList(Me.m_lstParamSettings, v_sSearch, v_lstInfoList)

    End Function

    Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
        Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
        Me.m_acsMacroList.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
        Me.m_acsParamList.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
        Me.pSearchStrRep(Me.m_lstParamSettings, v_sSearch, v_sReplace)

    End Function

    ''' <summary>
    ''' Makes this node the parent of both lists again, for example after they were filled outside
    ''' GetInfoByNode.
    ''' </summary>
    Public Overrides Sub InitOprt()
        Me.m_acsMacroList.SetParent(Me)
        Me.m_acsParamList.SetParent(Me)
    End Sub

    ''' <summary>
    ''' Pushes this node's state into the target. The target's overrides are cleared first, so
    ''' afterwards it holds exactly this node's overrides.
    ''' </summary>
    Public Overrides Sub SynchronusModel(ByVal v_recTargetData As CBaseElm)
        MyBase.SynchronusModel(v_recTargetData)

        With CType(v_recTargetData, CMdlEffector)
            Me.m_acsMacroList.SynchronusModel(.m_acsMacroList)
            Me.m_acsParamList.SynchronusModel(.m_acsParamList)

            .m_lstParamSettings.Clear()
            Me.m_lstParamSettings.CopyTo(.m_lstParamSettings)

        End With
    End Sub

    Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
        MyBase.SetInfoToNode(v_ndGroup)

        With v_ndGroup
            .AddChild(Me.m_acsMacroList.MakeXmlNode("MACRO_LIST"))

            .AddChild(Me.m_acsParamList.MakeXmlNode("PARAM_LIST"))

            ' The PARAM_SETTINGS section is written only when overrides exist. Each entry is a
            ' KEY/VAL group in list order, which GetInfoByNode reads back.
            If m_lstParamSettings.Count > 0 Then
                Dim l_ndList As Util.CXml.NodeArray = .AddGrpArray("PARAM_SETTINGS")
                With Me.m_lstParamSettings
                    For ixParam As Integer = 0 To .Count - 1
                        Dim l_ndSetParam As Util.CXml.NodeGroup = l_ndList.AddGroup

                        l_ndSetParam.AddData("KEY", .Key(ixParam))
                        l_ndSetParam.AddData("VAL", .Val(ixParam))
                    Next ixParam
                End With

            End If
        End With
    End Sub

    ''' <summary>
    ''' Each section is read only if present and is appended to the current lists without clearing
    ''' them. SetParent runs even when a section is missing, so both lists always end up parented to
    ''' this node.
    ''' </summary>
    Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
        MyBase.GetInfoByNode(v_ndGroup)

        With v_ndGroup
            If .ChildExists("MACRO_LIST") Then
                With CType(.GetChild("MACRO_LIST"), Util.CXml.NodeArray)
                    For Each l_ndMacroInf As Util.CXml.NodeGroup In .ChildNodes
                        Dim l_recMacroInf As CSubMacroInf = CType(CSubMacroInf.GetNewRec, CSubMacroInf)

                        l_recMacroInf.GetInfoByNode(l_ndMacroInf)

                        Me.m_acsMacroList.AddRec(l_recMacroInf)
                    Next
                End With
            End If
            Me.m_acsMacroList.SetParent(Me)

            If .ChildExists("PARAM_LIST") Then
                With CType(.GetChild("PARAM_LIST"), Util.CXml.NodeArray)
                    For Each l_ndParamInf As Util.CXml.NodeGroup In .ChildNodes
                        Dim l_recParamInf As CSubParamInf = CType(CSubParamInf.GetNewRec, CSubParamInf)

                        l_recParamInf.GetInfoByNode(l_ndParamInf)

                        Me.m_acsParamList.AddRec(l_recParamInf)
                    Next
                End With
            End If
            Me.m_acsParamList.SetParent(Me)

            If .ChildExists("PARAM_SETTINGS") Then
                With CType(.GetChild("PARAM_SETTINGS"), Util.CXml.NodeArray)
                    For Each l_ndSetParam As Util.CXml.NodeTree In .ChildNodes
                        Me.m_lstParamSettings.Add(l_ndSetParam.GetChildVal("KEY"), _
                                                  l_ndSetParam.GetChildVal("VAL"))
                    Next

                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' After linking, overrides equal to a default are removed. The reference effector's defaults
    ''' are checked first, then the node's own. For example, an override N=3 with own default 3 is
    ''' removed, and the getter still yields 3 from that default.
    ''' </summary>
    Public Overrides Sub SetMdlLink()
        Me.m_acsMacroList.SetMdlLink()

        Me.m_acsParamList.SetMdlLink()

        'パラメータ既定値と同じならレコードをなくす
        With Me.ParamSettings
            If .Count <= 0 Then
                Exit Sub
            End If


            If Me.HasRefLink = True Then
                For Each recParam As CSubParamInf In CType(Me.pRefLink, CMdlEffector).ParamList
                    With Me.ParamSettings
                        If .Contains(recParam.Nm) = True Then
                            ' The reference's ParamList is compared directly, so this depends on
                            ' pRefLink being a CMdlEffector whenever HasRefLink is True.
                            If .Item(recParam.Nm).Val = recParam.DefVal Then
                                .Remove(recParam.Nm)
                            End If
                        End If
                    End With
                Next

            End If

            With Me.ParamList
                For Each recParam As CSubParamInf In Me.ParamList
                    With Me.ParamSettings
                        If .Contains(recParam.Nm) = True Then
                            If .Item(recParam.Nm).Val = recParam.DefVal Then
                                .Remove(recParam.Nm)
                            End If
                        End If
                    End With
                Next
            End With
        End With

    End Sub

    ''' <summary>
    ''' Checks the base node first, then macros, parameters and overrides, and stops at the first
    ''' difference found.
    ''' </summary>
    Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
        If MyBase.HasDiff(v_mdlData) = True Then
            Return True
        End If

        With CType(v_mdlData, CMdlEffector)
            If Me.m_acsMacroList.ChkDiff(.m_acsMacroList) = True Then
                Return True
            End If

            If .m_acsParamList.ChkDiff(Me.m_acsParamList) = True Then
                Return True
            End If

            If .m_lstParamSettings.HasDiff(Me.m_lstParamSettings) Then
                Return True
            End If
        End With

        Return False
    End Function

    Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
        MyBase.Copy(v_mdlData)

        ' The macro and parameter lists are copied according to ReverseCopyFlg and then parented
        ' to the target, so the copies do not point back to this node.
        Dim l_mdlData As CMdlEffector = CType(v_mdlData, CMdlEffector)
        With l_mdlData
            .m_mdlNodeInf = Me.m_mdlNodeInf

            Me.m_acsMacroList.Copy(.m_acsMacroList, Me.ReverseCopyFlg)
            .m_acsMacroList.SetParent(l_mdlData)

            Me.m_acsParamList.Copy(.m_acsParamList, Me.ReverseCopyFlg)
            .m_acsParamList.SetParent(l_mdlData)

            Me.m_lstParamSettings.CopyTo(.m_lstParamSettings)

        End With

    End Sub

#End Region
#Region "Operation"

    ''' <summary>
    ''' ReverseCopy applies the edited data first, so the XML file is written with the updated
    ''' state. m_mdlNodeInf must be set before this is called.
    ''' </summary>
    Public Overrides Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
        Me.ReverseCopy(v_mdlUpdateInfo)

        '■独立したXMLファイルに保存
        Me.m_mdlNodeInf.StoreToXmlFile()

        Return True
    End Function

    ''' <summary>
    ''' After the base deletion, the parameter records and the overrides are discarded. The macro
    ''' list is left as it is.
    ''' </summary>
    Public Overrides Sub DeleteOprt()
        MyBase.DeleteOprt()

        'パラメータ値
        Me.m_acsParamList.DeleteRec()

        'パラメータ設定レコード
        Me.m_lstParamSettings.Clear()
    End Sub

    ''' <summary>
    ''' Child keys are reset after the base keys, for both lists.
    ''' </summary>
    Friend Overrides Sub ResetChildKey()
        MyBase.ResetChildKey()

        'マクロリスト
        Me.m_acsMacroList.ResetKey()

        'パラメータリスト
        Me.m_acsParamList.ResetKey()
    End Sub

    ''' <summary>
    ''' Clears the list, then builds one CEnum from each child of the root node, in document order.
    ''' Always returns True.
    ''' </summary>
    Function LoadValGrpList(ByVal v_ndRootNode As Util.CXml.NodeTree) As Boolean
        '項目リストを破棄
        CType(Me.m_acsIoValGrp, CNodeList).DeleteRec()

        For Each l_ndEnum As Util.CXml.NodeTree In v_ndRootNode.ChildNodes
            Dim l_recEnum As Worker.Dt.CEnum = CType(Worker.Dt.CEnum.GetNewRec, Worker.Dt.CEnum)
            l_recEnum.GetInfoByNode(l_ndEnum)
            CType(Me.m_acsIoValGrp, CNodeList).AddRec(l_recEnum)
        Next

        Return True
    End Function

#End Region
#Region "Factory"

    ''' <summary>
    ''' Factory used when deserializing or creating records of this type.
    ''' </summary>
    Friend Shared Function GetNewRec() As CBaseElm
        Return New CMdlEffector
    End Function

    Public Overrides Function CreateEditForm() As FBaseEdit
        Return New FEffector
    End Function

#End Region
#Region "Clone"

    Protected Overrides Function pCreateClone() As CBaseElm
        Return New CMdlEffector
    End Function

#End Region

    ''' <summary>
    ''' A replacement table keyed by the target word. Each entry is a two-element array holding the
    ''' target and its replacement. Replace applies the entries in their stored order.
    ''' </summary>
    Class RepInfo
        Implements CodeStruct.SimpleCode.IReplace

        Private m_lstRepInfo As New Util.CList

        ReadOnly Property TargetCnt() As Integer
            Get
                Return m_lstRepInfo.Count
            End Get
        End Property
        Sub AddInfo(ByVal v_sTargetStr As String, ByVal v_sRepStr As String)
            Dim l_sInfo(1) As String
            l_sInfo(0) = v_sTargetStr
            l_sInfo(1) = v_sRepStr

            With m_lstRepInfo
                ' Removing and then adding moves a repeated target to the end of the order and
                ' gives it the new replacement.
                If .Contains(v_sTargetStr) Then
                    .Remove(v_sTargetStr)
                End If
                .Add(l_sInfo, v_sTargetStr)
            End With
        End Sub
        ''' <summary>
        ''' Uses CRLF as the separator when appending.
        ''' </summary>
        Sub AddInfoByAdding(ByVal v_sTargetStr As String, ByVal v_sRepStr As String)
            AddInfoByAdding(v_sTargetStr, v_sRepStr, vbCrLf)
        End Sub
        Sub AddInfoByAdding(ByVal v_sTargetStr As String, ByVal v_sRepStr As String, ByVal v_sAddStr As String)
            Dim l_sInfo(1) As String
            l_sInfo(0) = v_sTargetStr
            l_sInfo(1) = v_sRepStr

            With m_lstRepInfo
                ' For an existing target with non-empty text, the stored array is fetched and
                ' changed in place, because arrays are references. No re-add is needed. For
                ' example, ("X","a") then ("X","b") gives "a" & vbCrLf & "b". Empty text leaves
                ' the entry unchanged.
                If .Contains(v_sTargetStr) Then
                    If v_sRepStr.Length > 0 Then
                        l_sInfo = DirectCast(.Item(v_sTargetStr), String())
                        l_sInfo(1) &= v_sAddStr & v_sRepStr
                    End If
                Else
                    .Add(l_sInfo, v_sTargetStr)
                End If
            End With
        End Sub

        Function Replace(ByVal v_sCode As String) As String Implements CodeStruct.SimpleCode.IReplace.Replace
            Dim r_sReplacedCode As String = v_sCode

            With m_lstRepInfo
                ' Entries run one after another, so each later replacement works on the output of
                ' the earlier ones. The order of entries can change the result.
                For ixTarget As Integer = 0 To .Count - 1
                    Dim l_sInfo() As String = CType(.Item(ixTarget), String())

                    r_sReplacedCode = Util.CSrchRep.ReplaceWordWithIndent(r_sReplacedCode, _
                                               l_sInfo(0), _
                                               l_sInfo(1))
                Next
            End With

            Return r_sReplacedCode
        End Function

        Function Exists(ByVal v_sNm As String) As Boolean Implements CodeStruct.SimpleCode.IReplace.Exists
            Return Me.m_lstRepInfo.Contains(v_sNm)
        End Function

        Function HasTarget() As Boolean Implements CodeStruct.SimpleCode.IReplace.HasTarget
            If m_lstRepInfo.Count > 0 Then
                Return True
            End If

            Return False
        End Function

    End Class

    ''' <summary>
    ''' Collects code lines and, when they contain _dly calls, builds a counter name, reset and
    ''' count-up operations, and a comparison that replaces each call. The intended order is
    ''' AddCode, then ChkCounterExists, then MakeInfo, then ReplaceCntJudgeOprt or DecideDataType.
    ''' </summary>
    Class CntrInfo
        ''' <summary>
        ''' Placeholder in the comparison template. Each _dly call's argument text is put in its
        ''' place.
        ''' </summary>
        Private Const DLY_ARG As String = "dlyarg"

        Private m_sCntrNm As String = ""
        Private m_sCntJudgeOprt As String = ""
        Private m_bHasCntrOprt As Boolean = False
        ''' <summary>
        ''' Code lines added through AddCode, stored without keys.
        ''' </summary>
        Private m_lstCodeList As New Util.CList

        Public CntrInitOprt As String = ""
        Public CntUpOprt As String = ""

        Private m_oMdlCtrl As CCtlr
        Private m_bIsJavaLike As Boolean = False

        ReadOnly Property HasCntrOprt() As Boolean
            Get
                Return m_bHasCntrOprt
            End Get
        End Property
        ReadOnly Property CounterName() As String
            Get
                Return m_sCntrNm
            End Get
        End Property


        Sub AddCode(ByVal v_sCode As String)
            Me.m_lstCodeList.Add(v_sCode, Nothing)
        End Sub

        ''' <summary>
        ''' Stores the result in m_bHasCntrOprt. MakeInfo does nothing unless this found a complete
        ''' _dly call.
        ''' </summary>
        Function ChkCounterExists() As Boolean
            Dim l_bDlyExists As Boolean = False

            With Me.m_lstCodeList
                For ixCode As Integer = 0 To .Count - 1
                    Dim l_sCode As String = CStr(.Item(ixCode))

                    If Me.pChkDlyStat(l_sCode) = True Then
                        l_bDlyExists = True
                        Exit For
                    End If
                Next ixCode
            End With

            Me.m_bHasCntrOprt = l_bDlyExists

            Return l_bDlyExists
        End Function

        Sub MakeInfo(ByVal v_sDefNm As String, _
                     ByVal v_oMdlCtrl As CCtlr, ByVal v_bIsJavaLike As Boolean)

            If Me.m_bHasCntrOprt = False Then
                Exit Sub
            End If

            Me.m_oMdlCtrl = v_oMdlCtrl
            ' For v_sDefNm "Foo", the counter name is "ucFoo_Cntr".
            Me.m_sCntrNm = "uc" & v_sDefNm & "_Cntr"

            '初期化・カウントアップ処理
            Me.CntrInitOprt = CodeGen.CComFmt.Com2.CnterResetOprt(Me.m_sCntrNm)
            Me.CntUpOprt = CodeGen.CComFmt.Com2.CountupOprt(Me.m_sCntrNm)

            ' The template is a greater-or-equal comparison of the counter against the
            ' placeholder, wrapped in parentheses.
            Me.m_sCntJudgeOprt = "(" & CodeGen.CComFmt.Com2.GtEqFmt(Me.m_sCntrNm, DLY_ARG) & ")"
        End Sub

        ''' <summary>
        ''' Replaces each _dly(...) call with the comparison built from its own argument.
        ''' m_sCntJudgeOprt is only filled by MakeInfo, so MakeInfo must have run first.
        ''' </summary>
        Function ReplaceCntJudgeOprt(ByVal v_sCode As String) As String

            Dim r_sCode As String = v_sCode
            Dim l_iStart As Integer = 0
            Dim l_oFuncInfo As New Util.CSrchRep.FuncInfo

            Do While True
                l_oFuncInfo.MakeFuncInfo(r_sCode, "_dly", l_iStart)

                If l_oFuncInfo.EndIdx < 0 Then
                    Exit Do
                End If

                Dim l_sChgPreOprt As String = Me.m_sCntJudgeOprt.Replace(DLY_ARG, l_oFuncInfo.ArgStr)

                r_sCode = Util.CSrchRep.ReplaceByIdx(r_sCode, _
                                                     l_oFuncInfo.StartIdx, _
                                                     l_oFuncInfo.EndIdx, _
                                                     l_sChgPreOprt)

                ' The search continues after the inserted text, so the new comparison is never
                ' scanned again.
                l_iStart = l_oFuncInfo.StartIdx + l_sChgPreOprt.Length
            Loop

            Return r_sCode
        End Function

        ''' <summary>
        ''' Looks only at lines that contain a _dly call. A line's type replaces the current one
        ''' when CompDataType reports it greater. Returns "" when no line qualifies.
        ''' </summary>
        Function DecideDataType(ByVal v_oRepInfo As CRepStack, ByVal v_bIsJavaLike As Boolean) As String
            Dim l_sDataType As String = ""

            With Me.m_lstCodeList
                For ixCode As Integer = 0 To .Count - 1
                    Dim l_sCode As String = CStr(.Item(ixCode))

                    If Me.pChkDlyStat(l_sCode) = True Then
                        Dim l_sCodeDataType As String = Me.pMakeDataType(l_sCode, v_oRepInfo, v_bIsJavaLike)
                        If l_sDataType.Length > 0 Then
                            If CComAp.CompDataType(l_sCodeDataType, l_sDataType) > 0 Then
                                l_sDataType = l_sCodeDataType
                            End If
                        Else
                            l_sDataType = l_sCodeDataType
                        End If
                    End If
                Next ixCode
            End With

            Return l_sDataType
        End Function

        ''' <summary>
        ''' The quick IndexOf test skips parsing for lines without _dly. A line counts only when
        ''' FuncInfo finds a complete call, that is, when EndIdx is 0 or more.
        ''' </summary>
        Private Function pChkDlyStat(ByVal v_sCode As String) As Boolean

            If v_sCode.IndexOf("_dly") < 0 Then
                Return False
            End If

            Dim l_iStart As Integer = 0
            Dim l_oFuncInfo As New Util.CSrchRep.FuncInfo
            l_oFuncInfo.MakeFuncInfo(v_sCode, "_dly", l_iStart)
            If l_oFuncInfo.EndIdx < 0 Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Takes the largest numeric argument, either a literal or a name that v_oRepInfo resolves
        ''' to a number. Unresolved names are ignored. For arguments "10" and "N" with N resolving
        ''' to "300", GetDataTypeNm receives 300. A maximum of 0 or less gives "".
        ''' </summary>
        Private Function pMakeDataType(ByVal v_sCode As String, _
                                       ByVal v_oRepInfo As CRepStack, _
                                       ByVal v_bIsJavaLike As Boolean) As String
            Dim l_lstCnterVal As Util.CList = Me.pGetCounterVal(v_sCode)

            Dim l_iMaxVal As Integer = -1
            Dim l_sJudgeDataType As String = ""

            For Each l_sCounter As String In l_lstCnterVal
                If Util.CCommon.IsNum(l_sCounter) = True Then
                    Dim l_iVal As Integer = CInt(l_sCounter)
                    l_iMaxVal = Math.Max(l_iMaxVal, l_iVal)
                    Continue For
                End If

                With v_oRepInfo
                    If .Exists(l_sCounter) AndAlso Util.CCommon.IsNum(.Replace(l_sCounter)) Then
                        l_sCounter = .Replace(l_sCounter)
                        l_iMaxVal = Math.Max(l_iMaxVal, CInt(l_sCounter))
                    End If
                End With
            Next


            Dim l_sDataType As String = ""

            If l_iMaxVal <= 0 Then
                Return l_sJudgeDataType
            End If

            l_sDataType = CodeGen.CComFmt.Com2.GetDataTypeNm(l_iMaxVal, v_bIsJavaLike)
            If l_sJudgeDataType.Length <= 0 Then
                Return l_sDataType
            End If

            If CComAp.CompDataType(l_sDataType, l_sJudgeDataType) > 0 Then
                Return l_sDataType
            End If

            Return l_sJudgeDataType
        End Function
        ''' <summary>
        ''' Gathers the trimmed, non-empty arguments of every _dly call. Each search starts one
        ''' character after the previous call ends.
        ''' </summary>
        Private Function pGetCounterVal(ByVal v_sCode As String) As Util.CList
            Dim r_lstCounter As New Util.CList

            Dim l_iStart As Integer = 0
            Dim l_oFuncInfo As New Util.CSrchRep.FuncInfo

            Do While True
                l_oFuncInfo.MakeFuncInfo(v_sCode, "_dly", l_iStart)
                If l_oFuncInfo.EndIdx < 0 Then
                    Exit Do
                End If

                Dim l_sArg As String = l_oFuncInfo.ArgStr.Trim

                If l_sArg.Length > 0 Then
                    r_lstCounter.Add(l_sArg, Nothing)
                End If

                l_iStart = l_oFuncInfo.EndIdx + 1
            Loop

            Return r_lstCounter
        End Function
        Private Enum EDlyStat
            NO_DLY
            DLY_NUM
            DLY_VAR
        End Enum

    End Class

End Class
End Namespace
