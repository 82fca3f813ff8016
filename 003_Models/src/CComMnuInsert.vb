' A context menu that inserts model elements into a code-edit panel. Helper routines add items
' under a parent key, using item keys built from the parent key plus the element key, and attach
' each element as the item's tag. When an item is clicked, pRaiseClickEvent asks pGetParentMenu
' which group holds the key, then casts the tag to that group's type and passes it to the matching
' insert method on the target panel. SetTargetText must run before any click, because every insert
' path goes through m_pnlTargetPanel.
Option Strict On
Option Explicit On
Imports Util.CLogMgr.ELvl
Imports Util.CLogMgr.Logger
Imports Models.Mdl
Imports Models.Mdl.Behavior
Imports Models.Mdl.Worker
Imports Models.Mdl.Worker.Dt
Imports Models.Mdl.CNode.ENodeType
Imports Models.Mdl.CBaseElm.EMdlElmType
Imports Util.CStr
Imports Util.Debug.CDebug


Public Class CComMnuInsert
    Inherits Util.CMnu

    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Mnu.Insert")

    Private m_eMenuMode As CComMnuInsert.EMenuMode
    Private m_acsStdList As CBehaviorList
    Private m_recPrc As CWorker


    ''' <summary>
    ''' Member names double as menu keys through ToString, both for group parents and for lookups,
    ''' so renaming a member changes the keys the menu stores and matches.
    ''' </summary>
    Private Enum EMenu
        DT
        DT_I
        DT_O
        DT_LOCAL
        EVNT
        EVNT_RAISE
        EVNT_CHECK
        NESTED_LOGIC
        LOGIC_ADD
        LOGIC_SELECT
        STD_STATE
        FE_MODULE

        PF
        PF_MAIN
        PF_PORT
        PF_TMR
        PF_INT
        PF_MDL

        REG_MAIN
        REG_TMR
        REG_INT
        REG_MDL

        EXT_MODULE
        EXT_MODULE_FUNC
        EXT_MODULE_VAL

        DLY_OPRT
    End Enum

    Public Enum EMenuMode
        PF_CONF
        PF_REG
        FE_LOGIC
        FE_MODULE
    End Enum

    Private m_oMdlCtrl As Models.Mdl.CCtlr
    Public Property MenuMode() As EMenuMode
        Get
            Return Me.m_eMenuMode
        End Get
        Set(ByVal value As EMenuMode)
            Me.m_eMenuMode = value

            If IsNothing(m_oMdlCtrl) = True Then
                Dim oMain As Models.Mdl.CCtlr = CMainCtrl.CurMdlCtrl
            End If
        End Set
    End Property



    Private WithEvents m_frmEdit As FBaseEdit
    Private m_pnlTargetPanel As TComMdlCodeEdit

    ''' <summary>
    ''' CType here is a narrowing reference conversion, so a panel that is not a TComMdlCodeEdit
    ''' throws InvalidCastException at runtime rather than being stored.
    ''' </summary>
    Public Sub SetTargetText(ByVal v_pnlCodeEdit As TComCodeEdit)
        Me.m_pnlTargetPanel = CType(v_pnlCodeEdit, TComMdlCodeEdit)
    End Sub

    Private m_bHasDlyOprt As Boolean = False
    ''' <summary>
    ''' Keeps the flag and the visibility of the DLY_OPRT item in step, so reading the property
    ''' matches what the menu shows.
    ''' </summary>
    Public Property HasDlyOprt() As Boolean
        Get
            Return m_bHasDlyOprt
        End Get
        Set(ByVal value As Boolean)
            m_bHasDlyOprt = value
            If value = True Then
                Me.MenuVisible(EMenu.DLY_OPRT.ToString) = True
            Else
                Me.MenuVisible(EMenu.DLY_OPRT.ToString) = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets outside callers pass this key to RaiseEventFromOutside without seeing the private enum.
    ''' </summary>
    Public ReadOnly Property DlyOprtKey() As String
        Get
            Return EMenu.DLY_OPRT.ToString
        End Get
    End Property

    ''' <summary>
    ''' m_recPrc may be Nothing; in that case a LOGIC_SELECT click only inserts the behavior and
    ''' does not register it with a worker.
    ''' </summary>
    Public Sub SetMdlInfo(ByVal v_oMdlCtrl As CCtlr, ByVal v_recPrc As CWorker)
        Me.m_oMdlCtrl = v_oMdlCtrl
        m_recPrc = v_recPrc
    End Sub

    Public Sub MakeMenu(ByVal v_oUsedDt As Sb.CUsedDt)
        Me.ClearMenu()
        Dim oComWordRes As CComWordRes = CComWordRes.Inst
        Dim oMdlWordRes As CWordRes = CWordRes.Inst
    End Sub

    ''' <summary>
    ''' Runs the same dispatch as a real click, so callers can trigger an insert by key and tag
    ''' without the menu being shown.
    ''' </summary>
    Public Sub RaiseEventFromOutside(ByVal v_sMenuKey As String, ByVal v_oTag As Object)
        pRaiseClickEvent(v_sMenuKey, v_oTag)
    End Sub

    Protected Overrides Sub pRaiseClickEvent(ByVal v_sMenuKey As String, ByVal v_oTag As Object)
        ' The switch goes by the group that holds the item, not by the item key itself, because
        ' item keys are parent key plus element key.
        Dim eParent As EMenu = pGetParentMenu(v_sMenuKey)
        Select Case eParent
            Case EMenu.PF_PORT
                Dim oPort As CNode = CType(v_oTag, CNode)
                m_pnlTargetPanel.InsertText(oPort.Nm)

            Case EMenu.EXT_MODULE
                m_pnlTargetPanel.InsertMdlElm(CType(v_oTag, CBaseElm))

            Case EMenu.DT_I
                m_pnlTargetPanel.InsertDtWithIo(CType(v_oTag, CDtBase), True)
            Case EMenu.DT_O
                m_pnlTargetPanel.InsertDtWithIo(CType(v_oTag, CDtBase), False)
            Case EMenu.DT_LOCAL
                m_pnlTargetPanel.InsertMdlElm(CType(v_oTag, CBaseElm))

            Case EMenu.LOGIC_SELECT
                ' Registration with the worker comes before the insert, and the insert happens
                ' even when no worker is set.
                If IsNothing(m_recPrc) = False Then
                    m_recPrc.LogicAdd(CType(v_oTag, CBehavior))
                End If
                m_pnlTargetPanel.InsertLogic(CType(v_oTag, CBehavior))

            Case EMenu.LOGIC_ADD
                pRaiseLogicEvent(v_sMenuKey, v_oTag)

            Case EMenu.STD_STATE
                m_pnlTargetPanel.InsertStdElm(CType(v_oTag, Models.Logics.Exp.CLogicState.CStateGrp))

            Case EMenu.EVNT

            Case EMenu.EVNT_RAISE

            Case EMenu.EVNT_CHECK

            Case EMenu.NESTED_LOGIC

            Case EMenu.FE_MODULE

            Case EMenu.PF

            Case EMenu.PF_MAIN

        End Select


        ' This runs after every branch, including the empty ones, so any clicked item with a tag
        ' still updates the panel's selection.
        If IsNothing(v_oTag) = False Then
            'エレメント更新の可能性があるので、必ず更新（IsDirtyを考慮しない）
            m_pnlTargetPanel.ElmSelected(v_oTag)
        End If
    End Sub

    ''' <summary>
    ''' Tests run in order and the first group that claims the key wins, so if one group sat inside
    ''' another, the inner one must be tested first; PF_PORT is checked before PF for this reason. A
    ''' key claimed by none of the tested groups falls through to LOGIC_ADD, which sends it to
    ''' pRaiseLogicEvent.
    ''' </summary>
    Private Function pGetParentMenu(ByVal v_sMenuKey As String) As EMenu
        If Me.HasThisChildRecv(EMenu.FE_MODULE.ToString, v_sMenuKey) = True Then
            Return EMenu.FE_MODULE
        End If
        If Me.HasThisChildRecv(EMenu.PF_PORT.ToString, v_sMenuKey) = True Then
            Return EMenu.PF_PORT
        End If
        If Me.HasThisChildRecv(EMenu.PF.ToString, v_sMenuKey) = True Then
            Return EMenu.PF
        End If
        If Me.HasThisChildRecv(EMenu.EXT_MODULE.ToString, v_sMenuKey) = True Then
            Return EMenu.EXT_MODULE
        End If
        If Me.HasThisChildRecv(EMenu.DT_I.ToString, v_sMenuKey) = True Then
            Return EMenu.DT_I
        ElseIf Me.HasThisChildRecv(EMenu.DT_O.ToString, v_sMenuKey) = True Then
            Return EMenu.DT_O
        ElseIf Me.HasThisChildRecv(EMenu.DT_LOCAL.ToString, v_sMenuKey) = True Then
            Return EMenu.DT_LOCAL
        ElseIf Me.HasThisChildRecv(EMenu.LOGIC_SELECT.ToString, v_sMenuKey) = True Then
            Return EMenu.LOGIC_SELECT
        ElseIf Me.HasThisChildRecv(EMenu.STD_STATE.ToString, v_sMenuKey) = True Then
            Return EMenu.STD_STATE
        ElseIf Me.HasThisChildRecv(EMenu.EVNT.ToString, v_sMenuKey) = True Then
            Return EMenu.EVNT
        End If

        Return EMenu.LOGIC_ADD
    End Function

    Private Sub pRaiseLogicEvent(ByVal v_sMenuKey As String, ByVal v_oTag As Object)
        Dim oSearch As FBaseListSearch = Nothing

        Dim acsList As CNodeList = CType(v_oTag, CNodeList)

        ' A key that is exactly LOGIC_ADD is rejected. The listed group keys do nothing, and any
        ' other key, such as a fallback key from pGetParentMenu, is forwarded by name to the
        ' panel's RaiseAddedEvent.
        Select Case v_sMenuKey
            Case EMenu.LOGIC_ADD.ToString
                Throw New Exception("未対応")
            Case Else
                Select Case v_sMenuKey
                    Case EMenu.DT.ToString, EMenu.DT_I.ToString, EMenu.DT_O.ToString, EMenu.EVNT.ToString, EMenu.NESTED_LOGIC.ToString, EMenu.LOGIC_ADD.ToString, EMenu.LOGIC_SELECT.ToString
                        '何もしない
                    Case Else
                        Me.m_pnlTargetPanel.RaiseAddedEvent(v_sMenuKey)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Each item key is the parent key joined to the node key. For example, parent "DT_I" and node
    ''' key "A1" give "DT_IA1", so the same node can appear under two parents with distinct keys.
    ''' </summary>
    Private Sub pSetRecList(ByVal v_acsRecList As CNodeList, ByVal v_sPKey As String)
        With v_acsRecList
            For i As Integer = 0 To .Count - 1
                Dim recDt As CNode = CType(.GetElm(i), CNode)
                With recDt
                    Me.AddMenu(v_sPKey, .Title, v_sPKey & .Key, recDt)
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' A group entry gets no item of its own; its members are added flat under the same parent key.
    ''' pSetRecList does not test IsGrp again, so a group inside a group is not expanded any
    ''' further.
    ''' </summary>
    Private Sub pSetIoListWithGrp(ByVal v_acsRecList As CDtBaseList, ByVal v_sPKey As String)
        With v_acsRecList
            For i As Integer = 0 To .Count - 1
                Dim recDt As CDtBase = CType(.GetElm(i), CDtBase)
                If recDt.IsGrp = True Then        'グループである場合
                    pSetRecList(recDt.AsGrp.DtList, v_sPKey)
                Else
                    With recDt
                        Me.AddMenu(v_sPKey, .Title, v_sPKey & .Key, recDt)
                    End With
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Lists the behaviors owned by v_recPrc except its own Logic, plus the behaviors with no
    ''' owning worker; behaviors of other workers are left out. v_recPrc must not be Nothing,
    ''' because Equals is called on it.
    ''' </summary>
    Private Sub pSetPrcLogicList(ByVal v_acsRecList As CNodeList, ByVal v_recPrc As CWorker, ByVal v_sPKey As String)
        With v_acsRecList
            For i As Integer = 0 To .Count - 1
                Dim recLogic As CBehavior = CType(.GetElm(i), CBehavior)

                '実体の場合
                With recLogic
                    If v_recPrc.Equals(.ParentPrc) = True Then
                        If recLogic.Equals(v_recPrc.Logic) = False Then
                            Me.AddMenu(v_sPKey, .Title, v_sPKey & .Key, recLogic)
                        End If
                    ElseIf IsNothing(.ParentPrc) = True Then
                        Me.AddMenu(v_sPKey, .Title, v_sPKey & .Key, recLogic)
                    End If
                End With
            Next
        End With
    End Sub

    Private Sub pSetPrcStdList(ByVal v_acsStdList As CBaseList, ByVal v_sPKey As String)


        ' The header item takes the STD_STATE enum name as its key, and pGetParentMenu uses that
        ' name to route clicks on its children to InsertStdElm.
        Dim sStdState As String = EMenu.STD_STATE.ToString
        Me.AddNoEventMenu(v_sPKey, CWordResLogics.Inst.ELM_NM_LOGIC_STD_STATE_VAR, sStdState)
        With v_acsStdList
            For i As Integer = 0 To .Count - 1
                Dim recStd As Models.Logics.Exp.CLogicState = CType(.GetElm(i), Models.Logics.Exp.CLogicState)
                Throw New Exception("未対応")
            Next
        End With
    End Sub

    Private Sub pSetPfMdl(ByVal v_recPfMain As CNode, ByVal v_sPKey As String, ByVal v_bAvailableOnly As Boolean)
    End Sub

    ''' <summary>
    ''' Nodes flagged IsInvalid are skipped, so only valid ports become clickable items and reach
    ''' InsertText by name.
    ''' </summary>
    Private Sub pSetPfPortList(ByVal v_acsRegList As CNodeList, ByVal v_sPKey As String)
        With v_acsRegList
            For i As Integer = 0 To .Count - 1
                Dim recReg As CNode = CType(.GetElm(i), CNode)
                With recReg
                    If .IsInvalid = False Then
                        Me.AddMenu(v_sPKey, .Title, v_sPKey & .Key, recReg)
                    End If
                End With
            Next
        End With
    End Sub


    ''' <summary>
    ''' Sends the search result to the panel as plain text, the same insert used for port names.
    ''' </summary>
    Private Sub m_frmSearch_SearchDoneStr(ByVal v_sStr As String)
        m_pnlTargetPanel.InsertText(v_sStr)
    End Sub

End Class
