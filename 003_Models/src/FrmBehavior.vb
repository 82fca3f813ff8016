''' <summary>
''' Edits a behavior record: its comment, attributes, argument text and static flag go into text
''' boxes, and its ElementLogic is edited by a root expression control hosted in pnlConts. The
''' overridden base-class steps work as a sequence. pSetDataInfoToForm builds the control and the
''' menus, pDtChk validates through the control, and pSetFormInfoToData writes the fields and the
''' expression back. pCloseForm then terminates the control. The insert and selection menus are
''' rebuilt from the parent's used-data info, and a DtChanged handler on that info keeps them
''' current until close. A name replacement in code sets a flag, so the description title refreshes
''' on the next activation.
''' </summary>
Public Class FrmBehavior
    Inherits FBaseEditRec

#Region "部品定義"
#End Region

#Region "定数定義"
#End Region

#Region "変数定義"
    ''' <summary>
    ''' The root expression control is created only in pSetDataInfoToForm, so every member that
    ''' calls into it must run after data has been set.
    ''' </summary>
    Private m_pnlLogicExp As TActionBase

    '名称を置換したかどうか
    Private m_bNmReplaced As Boolean = False

    '挿入メニュー
    Private m_mnuInsertMenu As New CComMnuInsert

    Private m_oSelectionMenu As New CComMnuGrpSelection
    Private WithEvents m_txtCurText As TActionCode
#End Region

#Region "プロパティ"
    Public Property CurText As TActionCode
        Get
            Return m_txtCurText
        End Get
        Set(ByVal value As TActionCode)
            m_txtCurText = value
        End Set
    End Property

    Private ReadOnly Property pDataInfo As Mdl.Behavior.CBehavior
        Get
            Return DataInfo
        End Get
    End Property
#End Region

#Region "イベント定義"
#End Region

    Public Function ChkNmOnCode( v_sNm As String ) As Boolean
        Return m_pnlLogicExp.ChkNmOnCode(v_sNm)
    End Function

    Public Sub ReplaceNmOnCode( v_sBefNm As String, v_sAftNm As String )
        m_pnlLogicExp.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
        m_bNmReplaced = True
    End Sub

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        With Mdl.CWordRes.Inst
            lblComment.Text = .COMMENT()
            lblPreAttr.Text = .PRE_ATTR()
            lblPostAttr.Text = .POST_ATTR()
            lblArg.Text = .ARG()
        End With

        With Mdl.CWordRes.Inst
            pSetTitleInfo("", .BEHAVIOR())
        End With
    End Sub

    Protected Overrides Sub pInitForm()
        DisableAddas()
    End Sub

    Protected Overrides Sub pSetDataInfoToForm( v_oData As Object )
        MyBase.pSetDataInfoToForm(v_oData)

        ' For Java-like projects the checkbox is only hidden. It is still loaded and saved below,
        ' so the stored IsStatic value passes through unchanged.
        If OrigData.MyCtrl.MyPrj.IsJavaLike Then
            chkStatic.Visible = False
        Else
            chkStatic.Visible = True
        End If

        Dim recLogic As Mdl.Behavior.CBehavior = v_oData

        With recLogic
            txtComment.Text = .Dscn
            txtPreAttr.Text = .PreAttr
            txtPostAttr.Text = .PostAttr
            txtArg.Text = .Arg
            chkStatic.Checked = .IsStatic
        End With

        ' Appends the original record's used-element list to the list of the record being edited.
        recLogic.UsingElmList.AddList(
                DirectCast(OrigData, Mdl.Behavior.CBehavior).UsingElmList
            )

        '挿入メニューを作る
        pUpdateInsertMenu(recLogic)

        m_pnlLogicExp = recLogic.ElementLogic.CreateEditCtrl()    ' 根

        With m_pnlLogicExp
            .IsRootExp = True
            .Dock = DockStyle.Fill
            .LoadCtlRes()
            .Init()
            ' These are the same menu objects that pUpdateInsertMenu later clears and refills in
            ' place; the fields are never reassigned.
            .SetInsertAndSelectionMenu(m_mnuInsertMenu, False, m_oSelectionMenu)
            .SetInfo(recLogic.ElementLogic)        ' 根
        End With

        pnlConts.Controls.Add(m_pnlLogicExp)
    End Sub

    Protected Overrides Sub pSetFormInfoToData( v_oData As Object )
        MyBase.pSetFormInfoToData(v_oData)

        Dim recLogic As Mdl.Behavior.CBehavior = v_oData

        recLogic.Dscn = txtComment.Text()
        recLogic.PreAttr = txtPreAttr.Text()
        recLogic.PostAttr = txtPostAttr.Text()
        recLogic.Arg = txtArg.Text()
        recLogic.IsStatic = chkStatic.Checked

        m_pnlLogicExp.GetInfo(recLogic.ElementLogic)        ' 根
    End Sub

    Protected Overrides Function pDtChk() As Boolean
        If Not m_pnlLogicExp.ChkValid() Then
            Return False
        End If

        Return True
    End Function

    Protected Overrides Sub pCloseForm()
        m_pnlLogicExp.Term()

        ' Removes the handler from the exact object it was added to, so later DtChanged events no
        ' longer reach this closed form.
        If m_bEventSet Then
            RemoveHandler m_oEventUsedDt.DtChanged, AddressOf pPrcUsedDtChanged
            m_bEventSet = False
        End If

        MyBase.pCloseForm()
    End Sub

    Protected Overrides Sub pUpdateDscnTitle()
        m_pnlLogicExp.UpdateDscnTitle()
    End Sub

    Protected Overrides Sub pUpdateHighlightText( v_sTarget As String )
        MyBase.pUpdateHighlightText(v_sTarget)

        m_pnlLogicExp.HighlightText(v_sTarget)
    End Sub

    Private Sub pRecCntChanged( v_oMdlCtrl As Mdl.CCtlr, _
            v_acsMdlList As Mdl.CNodeList )
        pUpdateInsertMenu(pDataInfo)
    End Sub

    Private Sub pPrcUsedDtChanged( v_oUsedDt As Mdl.Sb.CUsedDt )
        pUpdateInsertMenu(pDataInfo)
    End Sub

    ''' <summary>
    ''' When there is no ParentPrc, an empty CUsedDt is used and no handler is attached.
    ''' </summary>
    Private Sub pUpdateInsertMenu( v_recLogic As Mdl.Behavior.CBehavior )
        Dim oUsedDt As New Mdl.Sb.CUsedDt

        If Not IsNothing(v_recLogic.ParentPrc) Then
            With v_recLogic.ParentPrc
                oUsedDt = .UseDtInfo

                ' The flag ensures the handler is added only once per form. The source is kept in
                ' m_oEventUsedDt so pCloseForm can detach it later.
                If Not m_bEventSet Then
                    AddHandler .UseDtInfo.DtChanged, AddressOf pPrcUsedDtChanged
                    m_oEventUsedDt = .UseDtInfo
                    m_bEventSet = True
                End If
            End With
        End If

        With m_mnuInsertMenu
            .ClearMenu()
            .SetMdlInfo(v_recLogic.MyCtrl, v_recLogic.ParentPrc)
            .MakeMenu(oUsedDt)
        End With

        With m_oSelectionMenu
            .Init()
            .SetUsedDt(oUsedDt)
        End With
    End Sub

    Private m_bEventSet As Boolean = False
    Private m_oEventUsedDt As Mdl.Sb.CUsedDt

    Private Sub FrmBehavior_Activated(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Activated
        pnlConts.Refresh()
    End Sub

    ''' <summary>
    ''' This also runs on Activated. The flag is reset so the title refreshes only once per
    ''' replacement.
    ''' </summary>
    Private Sub FLogic_GotFocus( ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        '名称を置換した場合は、表題を更新する
        If m_bNmReplaced Then
            m_pnlLogicExp.UpdateDscnTitle()
            m_bNmReplaced = False
        End If
    End Sub

    Private Sub F_Resize( sender As Object, _
            e As System.EventArgs ) Handles Me.Resize
        pResize()
    End Sub

    Private Sub pResize()
        With pnlConts
            ' Leaves a 10-pixel width margin and a 5-pixel bottom margin. For example, a 400x300
            ' client area with the panel's Top at 80 gives a 390x215 panel.
            .Width = ClientSize.Width - 10
            .Height = ClientSize.Height - .Top - 5
        End With
    End Sub

    ''' <summary>
    ''' Clears the reference once the control is disposed, so CurText does not hand out a disposed
    ''' control.
    ''' </summary>
    Private Sub m_txtCurText_Disposed(sender As Object, e As EventArgs) Handles m_txtCurText.Disposed
        m_txtCurText = Nothing
    End Sub

End Class
