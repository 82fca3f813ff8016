''' <summary>
''' Frames an expression editor that the bound expression record creates for itself, and adds a
''' header with a symbol marker, a title, size and close buttons, and an inline ID/name editor.
''' SetInfo must run first: it creates the inner editor, hooks its events through the WithEvents
''' field, loads and fills it, and lays out the header; most other members then call into that inner
''' editor. While not docked, dragging the header strip moves the frame, and dragging beyond the
''' inner editor's right or bottom edge resizes it. The size button or a header double-click toggles
''' fill docking, which re-runs the header layout. Closing raises EditEnd only after the inner
''' editor validates, unless NoValidChk is set, and the inner editor's selection and double-click
''' events are re-raised unchanged.
''' </summary>
Public Class TActionEditPanel
    Inherits Models.TComCtrlDef

#Region "Member Variables"
    ''' <summary>
    ''' Declared WithEvents, so assigning it in SetInfo attaches the Handles m_pnlLogicExpPanel
    ''' forwarders below; it stays Nothing until then, which the mouse and layout handlers check
    ''' for.
    ''' </summary>
    Private WithEvents m_pnlLogicExpPanel As Models.TActionBase
    Private m_recLogicExp As Models.Logics.Exp.CActionBase

#Region "Moving&Resizing"

    ''' <summary>
    ''' Drag state chosen from where the mouse sits relative to the inner editor: above it moves the
    ''' frame, right of it or below it (or both) resizes.
    ''' </summary>
    Private Enum EMovingMode As Integer
        NONE = 0
        MOVING = 1
        RESIZING_V = 2
        RESIZING_H = 3
        RESIZING_VH = 4
    End Enum
    ''' <summary>
    ''' Set on left mouse down and cleared on mouse up; NONE means no drag is active, so MouseMove
    ''' only updates the cursor.
    ''' </summary>
    Private m_eMovingMode As EMovingMode = EMovingMode.NONE
    ''' <summary>
    ''' Reference point for drag deltas in client coordinates; for moves it stays at the press
    ''' point, for resizes it is advanced after every step.
    ''' </summary>
    Private m_pntMovingBefPos As System.Drawing.Point
    ''' <summary>
    ''' Frame background shown while the mouse is over the undocked frame, so the resize border
    ''' stands out from the inner editor.
    ''' </summary>
    Private m_clrResizingColor As Color = Color.LightYellow

#End Region

    Private WithEvents m_mnuTitleEditMenu As New CComMnu
#End Region

#Region "Constructors"
    Public Sub New()

        '컨트롤 추가 시 InitializeComponent() 호출 필요
        InitializeComponent()

        Me.btnClose.AjustSize()
        Me.btnSize.AjustSize()
    End Sub
#End Region

#Region "Events"
    Public Event EditEnd(ByVal v_oPanel As TActionEditPanel)

    Public Event ElmSelected(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
    Public Event FlowSelected(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
    Public Event ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction)
    Public Event FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector)
#End Region

#Region "Properties"
    ''' <summary>
    ''' The record bound by SetInfo; GetInfo writes the inner editor's values back into this same
    ''' object.
    ''' </summary>
    Public ReadOnly Property LogicExp() As Logics.Exp.CActionBase
        Get
            Return Me.m_recLogicExp
        End Get
    End Property

    ''' <summary>
    ''' When True, the close button skips the inner editor's ChkValid and always raises EditEnd.
    ''' </summary>
    Private m_bNoValidChk As Boolean = False
    Public Property NoValidChk() As Boolean
        Get
            Return Me.m_bNoValidChk
        End Get
        Set(ByVal value As Boolean)
            Me.m_bNoValidChk = value
        End Set
    End Property

    Public Function SemiColonChk() As Boolean
        Return Me.m_pnlLogicExpPanel.pSemiColonChk
    End Function

    Public Property ResizingColor() As Color
        Get
            Return Me.m_clrResizingColor
        End Get
        Set(v_clr As Color)
            Me.m_clrResizingColor = v_clr
        End Set
    End Property
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Styles the marker label (white bold text on indigo, hidden) and removes the delete entry
    ''' from the title's context menu, which then offers only edit.
    ''' </summary>
    Public Overrides Sub Init()
        MyBase.Init()

        Me.pnlIdNmEdit.Init()

        'Header Init()
        With Me.lblMark
            .BackColor = System.Drawing.Color.Indigo
            .ForeColor = System.Drawing.Color.White
            .FontBold = True
            .Visible = False
        End With

        With Me.m_mnuTitleEditMenu
            .HasDelete = False
        End With
    End Sub

    ''' <summary>
    ''' Requires SetInfo to have created the inner editor first.
    ''' </summary>
    Public Sub SetEditMode(ByVal v_bEditable As Boolean)
        Me.m_pnlLogicExpPanel.SetEditMode(v_bEditable)
    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        Me.pnlIdNmEdit.LoadCtlRes()
    End Sub

    ''' <summary>
    ''' Tears down the base control and the ID/name panel, then the inner editor created by SetInfo,
    ''' so SetInfo must have run before this.
    ''' </summary>
    Public Overrides Sub Term()
        MyBase.Term()
        Me.pnlIdNmEdit.Term()

        ' The Leave handler is detached before disposal so focus changes while the panel is torn
        ' down cannot run pIdNmUpdate on it.
        RemoveHandler Me.pnlIdNmEdit.Leave, AddressOf Me.pnlIdNmEdit_Leave
        Me.pnlIdNmEdit.Dispose()
        Me.m_pnlLogicExpPanel.Term()
        Me.m_pnlLogicExpPanel.Dispose()
    End Sub

    ''' <summary>
    ''' v_bForSeq selects SetInfoExt on the inner editor, which requires the control created by the
    ''' record to be a TLogicElementFrame; otherwise the plain SetInfo is used.
    ''' </summary>
    Public Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase, _
                       ByVal v_bForSeq As Boolean)
        Me.m_recLogicExp = v_recLogicExp
        ' Assigning the WithEvents field wires the ElmSelected, FlowSelected and double-click
        ' forwarders to this new control.
        Me.m_pnlLogicExpPanel = v_recLogicExp.CreateEditCtrl
        ' Positions the inner editor under or over the header before sizing it, since pResizeOprt
        ' derives the size from the editor's Left and Top.
        Me.pChangeHeaderView()

        Me.pResizeOprt()

        With Me.m_pnlLogicExpPanel
            .LoadCtlRes()
            .Init()

            If v_bForSeq Then
                CType(Me.m_pnlLogicExpPanel, Models.TLogicElementFrame).SetInfoExt(v_recLogicExp, False)

            Else
                .SetInfo(v_recLogicExp)
            End If
        End With

        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        ' The inner editor is only added to the frame after it is loaded, initialised and filled.
        Me.Controls.Add(CType(Me.m_pnlLogicExpPanel, System.Windows.Forms.Control))
        Me.lblMark.Text = " " & v_recLogicExp.ExpSymbol(True) & " "
        Me.lblMark.Visible = False

        With Me.lblTitle
            .Left = Me.lblMark.Left
            .Text = v_recLogicExp.ExpSymbol
            .BorderStyle = Windows.Forms.BorderStyle.None
        End With

        ' The size button shows the action the next click performs: minimise when already filling
        ' the parent, maximise otherwise.
        If Me.Dock = System.Windows.Forms.DockStyle.Fill Then
            Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MIN
        Else
            Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MAX
        End If
    End Sub

    ''' <summary>
    ''' Copies the inner editor's current values into the bound record in place; nothing is
    ''' validated here.
    ''' </summary>
    Public Sub GetInfo()
        Me.m_pnlLogicExpPanel.GetInfo(Me.m_recLogicExp)
    End Sub

#End Region

    Public Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, _
                                         ByVal v_bHasDlyOprt As Boolean, _
                                         ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        Me.m_pnlLogicExpPanel.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    End Sub

    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        MyBase.HighlightText(v_sTarget)
        Me.m_pnlLogicExpPanel.HighlightText(v_sTarget)
    End Sub

#Region "Internal functions"
    ''' <summary>
    ''' Fits the inner editor into the client area from its current Left and Top, leaving a 7-pixel
    ''' margin when floating and 2 when docked. For a 400x300 client with the editor at (3,25) while
    ''' floating, the size becomes 390x268. Then right-aligns the close button and puts the size
    ''' button 1 pixel to its left.
    ''' </summary>
    Private Sub pResizeOprt()
        If Not Me.m_pnlLogicExpPanel Is Nothing Then
            With Me
                Dim v_sizeLogicExp As System.Drawing.Size = .ClientSize
                With Me.m_pnlLogicExpPanel
                    If Not Me.Dock = Windows.Forms.DockStyle.Fill Then
                        v_sizeLogicExp = New System.Drawing.Size(v_sizeLogicExp.Width - .Left - 7, _
                                                                 v_sizeLogicExp.Height - .Top - 7)
                    Else
                        v_sizeLogicExp = New System.Drawing.Size(v_sizeLogicExp.Width - .Left - 2, _
                                                                 v_sizeLogicExp.Height - .Top - 2)
                    End If

                    ' A floor of 20 pixels keeps the inner editor usable when the frame is dragged
                    ' very small.
                    If v_sizeLogicExp.Height < 20 Then v_sizeLogicExp.Height = 20

                    .Size = v_sizeLogicExp
                End With


                With Me.btnClose
                    .Location = New Point(Me.ClientSize.Width - .Width, .Top)
                End With

                With Me.btnSize
                    .Location = New Point(Me.btnClose.Left - .Width - 1, .Top)
                End With
            End With

        End If

    End Sub
#End Region

#Region "Control event handling"
    Private Sub btnClose_BtnClick(ByVal sender As Object) Handles btnClose.BtnClick
        ' OrElse skips ChkValid entirely when validation is turned off; when validation fails the
        ' frame stays open.
        If Me.m_bNoValidChk OrElse Me.m_pnlLogicExpPanel.ChkValid Then
            RaiseEvent EditEnd(Me)
        Else
            'Do Nothing
        End If
    End Sub

    Private Sub btnSize_BtnClick(ByVal sender As Object) Handles btnSize.BtnClick
        Me.pChangeViewMode()
    End Sub

    ''' <summary>
    ''' Toggles between filling the parent and floating; changing Dock raises DockChanged, which
    ''' redoes the header layout and sizing.
    ''' </summary>
    Private Sub pChangeViewMode()
        With Me
            If Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MAX Then
                Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MIN

                Me.Dock = System.Windows.Forms.DockStyle.Fill
                ' While filled, no resize border is needed, so the frame takes the inner editor's
                ' color.
                Me.BackColor = Me.m_pnlLogicExpPanel.BackColor
            Else
                Me.btnSize.BtnKind = Models.TComBtnS.EBtnKind.BTN_MAX

                Me.Dock = System.Windows.Forms.DockStyle.None
            End If
        End With
    End Sub

    Private Sub TLogicExpEditPanel_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DockChanged
        Me.pChangeHeaderView()
    End Sub

    ''' <summary>
    ''' Only a filled frame whose record reports IsText(True) hides the title and moves the inner
    ''' editor up to the marker's top-left; in every other case the editor sits 1 pixel below the
    ''' marker with the title shown.
    ''' </summary>
    Private Sub pChangeHeaderView()
        If Not Me.m_pnlLogicExpPanel Is Nothing Then
            Dim v_bIsStmt As Boolean = False

            With Me.m_pnlLogicExpPanel
                If Me.Dock = Windows.Forms.DockStyle.Fill AndAlso _
                   Me.m_recLogicExp.IsText(True) Then

                    v_bIsStmt = True
                End If

                If v_bIsStmt Then
                    Me.lblTitle.Visible = False
                    .Location = New Point(Me.lblMark.Left, Me.lblMark.Top)

                Else
                    Me.lblTitle.Visible = True
                    .Location = New Point(Me.lblMark.Left, Me.lblMark.Bottom + 1)
                End If

                Me.pResizeOprt()
            End With
        End If
    End Sub

#End Region

#Region "Moving/Resizing"
    Private Sub Me_MouseDoubleClick(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick, _
                                                                                            lblMark.MouseDoubleClick
        ' Only a double-click in the strip above the inner editor toggles fill docking;
        ' double-clicks on the resize borders are ignored.
        If Me.pGetMouseMode(e.Location) = EMovingMode.MOVING Then
            Me.pChangeViewMode()
        End If
    End Sub

    Private Sub TLogicExpEditPanel_MouseDown(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, _
                                                                                                     lblTitle.MouseDown, _
                                                                                                     lblMark.MouseDown
        If Not Me.m_pnlLogicExpPanel Is Nothing Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Me.m_pntMovingBefPos = e.Location

                Me.m_eMovingMode = Me.pGetMouseMode(e.Location)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests are ordered so the top strip wins, then the bottom-right corner before the single
    ''' edges. With the editor's Right at 390 and Bottom at 293, the point (395,298) gives
    ''' RESIZING_VH, (395,100) gives RESIZING_H, and (100,10) with Top 25 gives MOVING.
    ''' </summary>
    Private Function pGetMouseMode(ByVal v_pntMousePos As Point) As EMovingMode
        With Me.m_pnlLogicExpPanel
            If v_pntMousePos.Y < .Top Then
                Return EMovingMode.MOVING

            ElseIf v_pntMousePos.X > .Right And _
                   v_pntMousePos.Y > .Bottom Then

                Return EMovingMode.RESIZING_VH
            ElseIf v_pntMousePos.X > .Right Then

                Return EMovingMode.RESIZING_H
            ElseIf v_pntMousePos.Y > .Bottom Then

                Return EMovingMode.RESIZING_V
            Else
                Return EMovingMode.NONE
            End If
        End With
    End Function

    ''' <summary>
    ''' Restores the frame color from the inner editor, undoing the highlight set in MouseMove.
    ''' </summary>
    Private Sub TLogicExpEditPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, _
                                                                                                           lblMark.MouseLeave, _
                                                                                                           lblTitle.MouseLeave
        If Not Me.m_pnlLogicExpPanel Is Nothing Then
            If Me.Dock <> System.Windows.Forms.DockStyle.Fill Then
                Me.BackColor = Me.m_pnlLogicExpPanel.BackColor
            End If
        End If
    End Sub

    Private Sub TLogicExpEditPanel_MouseMove(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, _
                                                                                                     lblTitle.MouseMove, _
                                                                                                     lblMark.MouseMove
        If Not Me.m_pnlLogicExpPanel Is Nothing Then

            If Me.Dock <> System.Windows.Forms.DockStyle.Fill Then
                ' The inner editor is given the frame's current color before the frame switches to
                ' the highlight, so only the border area around it shows the resizing color.
                If Me.BackColor <> Me.m_clrResizingColor Then
                    Me.m_pnlLogicExpPanel.BackColor = Me.BackColor
                    Me.BackColor = Me.m_clrResizingColor
                End If

                ' During a drag the cursor follows the mode fixed at mouse down; otherwise it
                ' reflects the zone under the pointer.
                Dim v_eMouseMode As EMovingMode = Me.m_eMovingMode

                If v_eMouseMode = EMovingMode.NONE Then
                    v_eMouseMode = Me.pGetMouseMode(e.Location)
                End If

                Select Case v_eMouseMode

                    Case EMovingMode.RESIZING_H
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.SizeWE

                    Case EMovingMode.RESIZING_V
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.SizeNS

                    Case EMovingMode.RESIZING_VH
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.SizeNWSE
                End Select

                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    With Me.m_pntMovingBefPos
                        Dim v_pntMovingChanges As Point

                        ' Delta from the reference point; pressing at (50,10) and moving to
                        ' (60,15) yields (10,5).
                        v_pntMovingChanges = New Point(e.X - .X, e.Y - .Y)

                        Select Case Me.m_eMovingMode
                            Case EMovingMode.NONE
                                Exit Sub

                            Case EMovingMode.MOVING

                                Dim v_intPosLeft As Integer = Me.Location.X + v_pntMovingChanges.X
                                Dim v_intPosTop As Integer = Me.Location.Y + v_pntMovingChanges.Y
                                ' Moves are clamped so the frame's top-left never goes to negative
                                ' coordinates in its parent.
                                If v_intPosLeft < 0 Then v_intPosLeft = 0
                                If v_intPosTop < 0 Then v_intPosTop = 0
                                Me.Location = New System.Drawing.Point(v_intPosLeft, v_intPosTop)

                            Case EMovingMode.RESIZING_H
                                Me.Size = New Point((Me.Width + v_pntMovingChanges.X), _
                                                    Me.Height)

                            Case EMovingMode.RESIZING_V
                                Me.Size = New Point(Me.Width, _
                                                    Me.Height + v_pntMovingChanges.Y)

                            Case EMovingMode.RESIZING_VH
                                Me.Size = New Point(Me.Width + v_pntMovingChanges.X, _
                                                    Me.Height + v_pntMovingChanges.Y)
                        End Select

                        ' A move shifts the frame under the cursor, so the press point stays valid
                        ' as reference; a resize leaves the frame in place, so the reference
                        ' advances to avoid compounding deltas.
                        If Not Me.m_eMovingMode = EMovingMode.MOVING Then
                            Me.m_pntMovingBefPos = e.Location
                        End If
                    End With
                End If
            End If

        End If
    End Sub

    Private Sub TLogicExpEditPanel_MouseUp(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, _
                                                                                                   lblTitle.MouseUp, _
                                                                                                   lblMark.MouseUp
        ' Ends any drag and repaints the inner editor after resizing.
        Me.m_eMovingMode = EMovingMode.NONE
        If Not Me.m_pnlLogicExpPanel Is Nothing Then Me.m_pnlLogicExpPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the ID/name editor over the title, filled from the bound record, and focuses it so
    ''' leaving it commits through pIdNmUpdate.
    ''' </summary>
    Private Sub pViewIdNmPanel()
        With Me.pnlIdNmEdit
            .SetInfo(Me.m_recLogicExp)
            .Location = Me.lblTitle.Location
            .Visible = True
            .Focus()
        End With
    End Sub

    Private Sub lblTitle_DblClick(ByVal v_oSender As Models.TComCtrlDef) Handles lblTitle.DblClick
        Me.pViewIdNmPanel()
    End Sub

    Private Sub lblTitle_RightClick(ByVal v_oSender As TComCtrlDef, ByVal e As MouseEventArgs) Handles lblTitle.RightClick
        Me.m_mnuTitleEditMenu.ShowMenu(Me.lblTitle, e.X, e.Y)
    End Sub

    Private Sub m_mnuTitleEditMenu_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuTitleEditMenu.MenuClick
        Select Case v_eMenuKey
            Case CComMnu.EMenu.EDIT
                Me.pViewIdNmPanel()
        End Select

    End Sub

    Private Sub pnlIdNmEdit_EditEnd(ByVal v_oPanel As TPnlComIdNm) Handles pnlIdNmEdit.EditEnd
        Me.pIdNmUpdate()
    End Sub

    Private Sub pnlIdNmEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlIdNmEdit.Leave
        Me.pIdNmUpdate()
    End Sub

    ''' <summary>
    ''' Re-entry guard: hiding the focused ID/name panel can raise Leave, which would call
    ''' pIdNmUpdate again mid-update.
    ''' </summary>
    Private m_bIsEditing As Boolean = False
    ''' <summary>
    ''' Invalid input leaves the panel open; a changed ID that the parent behavior rejects as a
    ''' duplicate reselects the ID field, warns and keeps the panel open. Unchanged input just hides
    ''' it.
    ''' </summary>
    Private Sub pIdNmUpdate()
        If Not m_bIsEditing Then
            With Me.pnlIdNmEdit
                If .IsModified Then
                    If .ChkValid Then
                        If .IdIsModified Then
                            If Not Me.m_recLogicExp.ParentBehaviorInfo.ChkExpNmValid(.Id) Then
                                .SelectIdPanel()

                                Util.CMsgMgr.ViewWarn(CComMsgRes.DUP, _
                                                      Models.Mdl.CWordRes.Inst.ID, "", "")

                                Exit Sub
                            End If
                        End If

                        ' Commit happens only after every check passes, and the title is refreshed
                        ' from the record.
                        .GetInfo(Me.m_recLogicExp)

                        Me.lblTitle.Text = Me.m_recLogicExp.Title

                        Me.m_bIsEditing = True
                        .Visible = False
                        Me.m_bIsEditing = False
                    End If
                Else
                    .Visible = False
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Selection and double-click events from the inner editor are re-raised with the same argument
    ''' so owners need not subscribe to the created control.
    ''' </summary>
    Private Sub m_pnlProcElm_ElmClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction) Handles m_pnlLogicExpPanel.ElmSelected
        RaiseEvent ElmSelected(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Logics.Exp.CLogicElement.CPosAction) Handles m_pnlLogicExpPanel.ElmDblClick
        RaiseEvent ElmDblClick(v_recElm)
    End Sub

    Private Sub m_pnlProcElm_FlowClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector) Handles m_pnlLogicExpPanel.FlowSelected
        RaiseEvent FlowSelected(v_recFlow)
    End Sub

    Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Logics.Exp.CLogicElement.CPosConnector) Handles m_pnlLogicExpPanel.FlowDblClick
        RaiseEvent FlowDblClick(v_recFlow)
    End Sub

    ''' <summary>
    ''' Every size change, including drag-resizing, refits the inner editor and buttons.
    ''' </summary>
    Private Sub TLogicExpEditPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.pResizeOprt()
    End Sub
#End Region

End Class
