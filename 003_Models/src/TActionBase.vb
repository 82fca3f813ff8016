' Hosts one logic action record and the editors opened for parts of it: inline TActionEditPanel
' controls for sub-expressions and separate FBaseEdit sub-forms. Both kinds are tracked in lists,
' and their selection and double-click events are raised again as this control's own events.
' Insert and selection menus, edit mode, highlighting, validation and data write-back are pushed
' down to every open panel. A panel leaves through its EditEnd event, or all panels and forms
' leave together through CloseEditingPanel; in both cases handlers are detached before Term and
' Dispose. SetInfo has to run before GetCode, LogicRef or pMakeViewCode, because they dereference
' the stored record.
#Region " Imports "

Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports Util

#End Region

Public Class TActionBase

#Region " Member Variables "

    ''' <summary>
    ''' Only SetInfo assigns this field, and DataInfo, LogicRef, GetCode and pMakeViewCode all read
    ''' it.
    ''' </summary>
    Private m_oDataInfo As Logics.Exp.CActionBase
    ''' <summary>
    ''' When this is False, EditEnd neither writes panel data back nor calls EditViewClosed, and new
    ''' panels get NoValidChk set.
    ''' </summary>
    Private m_bEditable As Boolean = True

    ''' <summary>
    ''' These defaults are replaced by SetInsertAndSelectionMenu and handed to every panel created
    ''' afterwards.
    ''' </summary>
    Protected m_mnuInsertMenu As New CComMnuInsert
    Protected m_oSelectionMenu As New CComMnuGrpSelection
    Protected m_bHasDlyOprt As Boolean = False

    ''' <summary>
    ''' Sub-forms opened through ViewSubForm; an entry leaves on the form's FormClosing or in
    ''' CloseEditingPanel.
    ''' </summary>
    Private m_lstEditForm As New Util.CList
    ''' <summary>
    ''' Open inline panels; ViewEditPanelOfExp refuses a second panel for a record that already has
    ''' one here.
    ''' </summary>
    Private m_lstEditingExpList As New Util.CList
    ''' <summary>
    ''' Combined with a maximized panel, this makes newly opened panels read-only.
    ''' </summary>
    Private m_bIsRootExp As Boolean = False

#End Region

#Region " Properties "

    Public Event ElmSelected(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
    Public Event FlowSelected(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
    Public Event ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
    Public Event FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
    Public Event SubFormUpdated(ByVal v_frm As FBaseEdit, ByVal v_oData As Object)

    ''' <summary>
    ''' These protected raisers let derived classes raise the events, which only this class could
    ''' raise directly.
    ''' </summary>
    Protected Sub RaiseElmSelected(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        RaiseEvent ElmSelected(v_recElm)
    End Sub

    Protected Sub RaiseFlowSelected(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseEvent FlowSelected(v_recFlow)
    End Sub

    Protected Sub RaiseElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        RaiseEvent ElmDblClick(v_recElm)
    End Sub

    Protected Sub RaiseFlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseEvent FlowDblClick(v_recFlow)
    End Sub

    Public Overridable Property Editable() As Boolean
        Get
            Return m_bEditable
        End Get
        Set(ByVal Value As Boolean)
            m_bEditable = Value
        End Set
    End Property

    Public ReadOnly Property DataInfo() As Logics.Exp.CActionBase
        Get
            Return m_oDataInfo
        End Get
    End Property

    Public Property IsRootExp() As Boolean
        Get
            Return m_bIsRootExp
        End Get
        Set(ByVal Value As Boolean)
            m_bIsRootExp = Value
        End Set
    End Property

    Public ReadOnly Property LogicRef() As Logics.Exp.CActionGrp
        Get
            Return m_oDataInfo.ParentBehaviorInfo
        End Get
    End Property

    Public ReadOnly Property HasDlyOprt() As Boolean
        Get
            Return m_bHasDlyOprt
        End Get
    End Property

#End Region

#Region " Functions And Procedures "

    ''' <summary>
    ''' Handlers are attached before the form is shown so that closing and updates reach this
    ''' object, and the form is tracked so CloseEditingPanel can close it.
    ''' </summary>
    Public Sub ViewSubForm(ByVal v_frmEdit As FBaseEdit, ByVal v_oInfo As Object,
                           ByVal v_oTag As Object)
        AddHandler v_frmEdit.FormClosing, AddressOf pSubFormClosed
        AddHandler v_frmEdit.UpdateDone, AddressOf pSubFormUpdate
        CMainCtrl.ViewSubForm(v_frmEdit, v_oInfo, v_oTag)
        m_lstEditForm.Add(v_frmEdit)
    End Sub

    ''' <summary>
    ''' Base cleanup runs first, then every tracked form and panel is shut.
    ''' </summary>
    Public Overrides Sub Term()
        MyBase.Term()
        Me.CloseEditingPanel()
    End Sub

    ''' <summary>
    ''' Each form leaves the list before it closes, so if pSubFormClosed runs it finds nothing left
    ''' to remove.
    ''' </summary>
    Public Sub CloseEditingPanel() '2010.10.09 protected=>public용도추가
        With m_lstEditForm
            Do Until .Count <= 0
                DirectCast(.Remove(0), FBaseEdit).CloseWithoutChk()
            Loop
        End With

        ' Handlers are removed before Term and Dispose so a closing panel cannot reach back into
        ' this object; unlike EditEnd, panel data is not written back here.
        With m_lstEditingExpList
            Do Until .Count <= 0
                Dim oPanel As TActionEditPanel = DirectCast(.Remove(0), TActionEditPanel)
                RemoveHandler oPanel.EditEnd, AddressOf m_pnlEditingExp_EditEnd
                RemoveHandler oPanel.ElmSelected, AddressOf m_pnlProcElm_ElmSelected
                RemoveHandler oPanel.ElmDblClick, AddressOf m_pnlProcElm_ElmDblClick
                RemoveHandler oPanel.FlowSelected, AddressOf m_pnlProcElm_FlowSelected
                RemoveHandler oPanel.FlowDblClick, AddressOf m_pnlProcElm_FlowDblClick
                oPanel.Term()
                oPanel.Dispose()
            Loop
        End With
    End Sub


    ''' <summary>
    ''' The menus and the delay flag are stored for panels opened later and are also applied right
    ''' away to every open panel.
    ''' </summary>
    Public Overridable Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, _
                                                    ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        m_mnuInsertMenu = v_mnuInsertMenu
        m_bHasDlyOprt = v_bHasDlyOprt
        m_oSelectionMenu = v_mnuSelectionMenu

        Dim oPanel As TActionEditPanel
        For Each oPanel In m_lstEditingExpList
            oPanel.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        Next
    End Sub

    Public Overridable Sub SetInfo(ByVal v_recLogicExp As Logics.Exp.CActionBase)
        m_oDataInfo = v_recLogicExp
    End Sub

    ''' <summary>
    ''' In this class the only work is making each open panel write its edits back.
    ''' </summary>
    Public Overridable Sub GetInfo(ByVal v_recLogicExp As Logics.Exp.CActionBase)
        Dim oPanel As TActionEditPanel
        For Each oPanel In m_lstEditingExpList
            oPanel.GetInfo()
        Next
    End Sub

    ''' <summary>
    ''' Flushing the open panels first means the generated code includes edits not yet written back
    ''' by EditEnd.
    ''' </summary>
    Public Function GetCode() As String
        Call GetInfo(DataInfo)
        Return DataInfo.MakeCode()
    End Function

    ''' <summary>
    ''' This only forwards to open panels; the Editable property is left unchanged.
    ''' </summary>
    Public Overridable Sub SetEditMode(ByVal v_bEditable As Boolean)

        Dim oPanel As TActionEditPanel
        For Each oPanel In m_lstEditingExpList
            oPanel.SetEditMode(v_bEditable)
        Next
    End Sub

    ''' <summary>
    ''' Empty input returns "" without touching DataInfo.
    ''' </summary>
    Protected Function pMakeViewCode(ByVal v_sCode As String) As String
        If v_sCode.Length = 0 Then Return ""
        Return DataInfo.MakeViewCode(v_sCode)
    End Function

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)

        MyBase.HighlightText(v_sTarget)

        Dim oPanel As TActionEditPanel
        For Each oPanel In m_lstEditingExpList
            oPanel.HighlightText(v_sTarget)
        Next

    End Sub

    ''' <summary>
    ''' The base check runs first, then the panels in the order they were opened; the first failure
    ''' stops the loop.
    ''' </summary>
    Public Overrides Function ChkValid() As Boolean
        If MyBase.ChkValid() = False Then Return False

        Dim oPanel As TActionEditPanel
        For Each oPanel In m_lstEditingExpList
            If oPanel.ChkValid() = False Then Return False
        Next

        Return True
    End Function

    Public Overridable Sub InsertDtMdl(ByVal v_oDtWithIo As CComDtMdlWithIo)
    End Sub

    Public Overridable Sub InsertDt(ByVal v_recIo As Mdl.Worker.Dt.CDtBase)
    End Sub

    Public Overridable Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        Return False
    End Function

    Public Overridable Sub ReplaceNmOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String)

    End Sub

    ''' <summary>
    ''' The call returns early if the record is already open (matched by Equals). A short area is
    ''' raised to 50 pixels high, so a 200x30 area gives a 200x50 panel. A maximized panel fills the
    ''' host through Dock and is added straight to Controls, not through AddPanel.
    ''' </summary>
    Public Sub ViewEditPanelOfExp(ByVal v_recExpElm As Logics.Exp.CActionBase, ByVal v_oTagInfo As Object,
                                  ByVal v_rctArea As Rectangle, ByVal v_bMaximized As Boolean, ByVal v_bWithDlyOprt As Boolean, ByVal v_bForSeq As Boolean)

        If Me.pIsEditing(v_recExpElm) = True Then Exit Sub

        Dim pnlEdit As New TActionEditPanel

        With pnlEdit
            .Location = v_rctArea.Location
            .Size = v_rctArea.Size
            If .Size.Height < 50 Then
                .Size = New Size(.Size.Width, 50)
            End If

            If v_bMaximized = True Then
                .Dock = DockStyle.Fill
            End If

            .BorderStyle = BorderStyle.None

            .Tag = v_oTagInfo
            ' Init and resource loading come before SetInfo, and the menus are applied after the
            ' record is set.
            .Init()
            .LoadCtlRes()
            .SetInfo(v_recExpElm, v_bForSeq)
            .SetInsertAndSelectionMenu(m_mnuInsertMenu, v_bWithDlyOprt, m_oSelectionMenu)
            If CMainCtrl.HasHighlightText = True Then
                .HighlightText(CMainCtrl.HighlightText)
            End If
            If Me.IsRootExp Then
                If v_bMaximized Then
                    .SetEditMode(False)
                End If
            End If
            ' With Editable False, the panel is told to skip validity checks.
            If Me.Editable = False Then .NoValidChk = True
            AddHandler .EditEnd, AddressOf Me.m_pnlEditingExp_EditEnd
            AddHandler .ElmSelected, AddressOf Me.m_pnlProcElm_ElmSelected
            AddHandler .ElmDblClick, AddressOf Me.m_pnlProcElm_ElmDblClick
            AddHandler .FlowSelected, AddressOf Me.m_pnlProcElm_FlowSelected
            AddHandler .FlowDblClick, AddressOf Me.m_pnlProcElm_FlowDblClick
        End With

        If v_bMaximized = True Then
            Me.Controls.Add(pnlEdit)
        Else
            Me.AddPanel(pnlEdit)
        End If
        pnlEdit.BringToFront()

        ' The panel is tracked only after it is placed, so forwarding calls and pIsEditing see it
        ' from now on.
        m_lstEditingExpList.Add(pnlEdit)
    End Sub

    ''' <summary>
    ''' Non-maximized panels go through this overridable step, so a derived class can decide where
    ''' they are placed.
    ''' </summary>
    Public Overridable Sub AddPanel(ByVal v_oPanel As TActionEditPanel)
        Me.Controls.Add(v_oPanel)
    End Sub

    ''' <summary>
    ''' EditEnd calls this only while Editable is True; in this class it only calls pUpdateView.
    ''' </summary>
    Public Overridable Sub EditViewClosed(ByVal v_recExpElm As Logics.Exp.CActionBase, _
                                          ByVal v_pnlEdit As TActionEditPanel, ByVal v_oTagInfo As Object)
        pUpdateView()
    End Sub

    Protected Overridable Sub pUpdateView()

    End Sub

    ''' <summary>
    ''' Logic message resources are loaded too; the semicolon warning uses them.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        CMsgResLogics.InitRes()
    End Sub

#Region " SemiColonChk "
    ' 로직 요소에 관한 세미콜론 확인
    Public Function pSemiColonChk() As Boolean
        ' 하위 Panel 에 대한 세미콜론 확인
        If m_lstEditingExpList.Count > 0 Then
            ' When panels are open, each panel's own semicolon check decides the result, and this
            ' control's own code is not checked.
            Dim oPanel As TActionEditPanel
            For Each oPanel In m_lstEditingExpList
                If oPanel.SemiColonChk() = False Then Return False
            Next
        Else        '2010.12.14 하단 액션에 대한 세미콜론 체크 미 구현였던 문제 수정
            ' With no panels open, the full code is generated; code that is not blank and has no
            ' ';' anywhere fails. For example, "a = 1" fails, "a = 1;" passes, and whitespace-only
            ' code passes.
            Dim sContent = GetCode()

            If (sContent.Trim.Length > 0) AndAlso (sContent.IndexOf(";") < 0) Then
                ' The control is highlighted and focused before the warning, so the user can see
                ' which action the warning means.
                HighlightAndFocus()
                CMsgMgr.ViewWarn(CMsgResLogics.NEED_SEMICOLON)
                Return False
            End If
        End If

        Return True
    End Function
#End Region


#End Region

#Region " Event Handling "

    ''' <summary>
    ''' Both handlers are detached, and only the first tracked entry equal to the closing form is
    ''' removed.
    ''' </summary>
    Private Sub pSubFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim frm As FBaseEdit = DirectCast(sender, FBaseEdit)
        RemoveHandler frm.FormClosing, AddressOf pSubFormClosed
        RemoveHandler frm.UpdateDone, AddressOf pSubFormUpdate

        With Me.m_lstEditForm
            Dim i As Integer
            For i = 0 To .Count - 1
                If DirectCast(.Item(i), FBaseEdit).Equals(frm) = True Then
                    .Remove(i)
                    Exit For
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' The form's own DataInfo is passed along with the form.
    ''' </summary>
    Private Sub pSubFormUpdate(ByVal v_frmEdit As FBaseEdit)
        RaiseEvent SubFormUpdated(v_frmEdit, v_frmEdit.DataInfo)
    End Sub

    ''' <summary>
    ''' This is a linear search that matches each panel's LogicExp by Equals, not by reference.
    ''' </summary>
    Private Function pIsEditing(ByVal v_recLogicExp As Logics.Exp.CActionBase) As Boolean
        Dim recLogicExp As Logics.Exp.CActionBase = v_recLogicExp

        Dim pnlEdit As TActionEditPanel
        For Each pnlEdit In m_lstEditingExpList
            If pnlEdit.LogicExp.Equals(recLogicExp) = True Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' The record chooses its own edit control type. The new control is configured with the stored
    ''' menus but is not added to Controls or to m_lstEditingExpList, so forwarding calls here never
    ''' reach it and the caller must place it.
    ''' </summary>
    Protected Function pCreatePanel(ByVal v_recLogicExp As Logics.Exp.CActionBase) As TActionBase
        Dim pnlEdit As TActionBase = v_recLogicExp.CreateEditCtrl()

        pnlEdit.LoadCtlRes()
        pnlEdit.Init()

        pnlEdit.SetInfo(v_recLogicExp)
        pnlEdit.SetInsertAndSelectionMenu(m_mnuInsertMenu, _
            m_bHasDlyOprt, m_oSelectionMenu)

        Return pnlEdit
    End Function

    ''' <summary>
    ''' Returns the argument unchanged.
    ''' </summary>
    Protected Function pAsExpBaseCtl(ByVal v_recPanel As TActionBase) As TActionBase
        Return v_recPanel
    End Function

    ''' <summary>
    ''' Data is written back while the panel is still alive, and EditViewClosed reads LogicExp and
    ''' Tag, so both come before Term and Dispose.
    ''' </summary>
    Private Sub m_pnlEditingExp_EditEnd(ByVal v_oPanel As TActionEditPanel)

        If Me.Editable = True Then v_oPanel.GetInfo()

        v_oPanel.Parent.Controls.Remove(v_oPanel)
        m_lstEditingExpList.RemoveByObj(v_oPanel)

        RemoveHandler v_oPanel.EditEnd, AddressOf Me.m_pnlEditingExp_EditEnd
        RemoveHandler v_oPanel.ElmSelected, AddressOf Me.m_pnlProcElm_ElmSelected
        RemoveHandler v_oPanel.ElmDblClick, AddressOf Me.m_pnlProcElm_ElmDblClick
        RemoveHandler v_oPanel.FlowSelected, AddressOf Me.m_pnlProcElm_FlowSelected
        RemoveHandler v_oPanel.FlowDblClick, AddressOf Me.m_pnlProcElm_FlowDblClick


        With v_oPanel
            If Me.Editable = True Then
                Me.EditViewClosed(.LogicExp, v_oPanel, .Tag)
            End If
            .Term()
            .Dispose()
        End With

    End Sub

    Private Sub m_pnlEditingExp_ViewModeChanged(ByVal v_oPanel As TActionEditPanel, _
                                                ByVal v_bMaximized As Boolean)
    End Sub

    ''' <summary>
    ''' These four relays pass child panel events up unchanged as this control's own events.
    ''' </summary>
    Private Sub m_pnlProcElm_ElmSelected(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        RaiseElmSelected(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
        RaiseElmDblClick(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_FlowSelected(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseFlowSelected(v_recFlow)
    End Sub

    Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
        RaiseFlowDblClick(v_recFlow)
    End Sub

    Private Sub TLogicExpBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.Resize
    End Sub

#End Region


End Class
