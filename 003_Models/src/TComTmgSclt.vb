' Hosts a control for picking a timing entry from a combo list, showing its labels, and editing
' the frequency, offset and delay of a CSubTimingOffset. SetTmg fills the combo from m_acsPfInt,
' selects the given node and refreshes the labels. After that, selection changes, frequency edits
' and edit-form updates refresh the same labels. SetOffset and GetOffsetInfo copy values between
' the offset object and the input fields, and ChkDt validates those fields before the caller reads
' them. m_eTmgKind decides whether interval labels and offset checks apply.
Imports CComWordRes = Util.CComWordRes
Imports CComMsgRes = Util.CComMsgRes

Imports Models.Mdl
Imports Models.Mdl.Tmg
Imports Models.Mdl.Tmg.Tsk


Public Class TComTmgSclt
    Inherits TComCtrlDef

#Region "constant variables"
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Timpnl")
#End Region

    ''' <summary>
    ''' Starts as INTERVAL; pSetTimingLbl and pChkOffset both branch on this value.
    ''' </summary>
    Private m_eTmgKind As CWorkerGroup.ETmgKind = CWorkerGroup.ETmgKind.INTERVAL
    Private m_acsPfInt As CNodeList = Nothing

#Region "preference"
    Private m_oMdlCtrl As Models.Mdl.CCtlr
#End Region

#Region "Initialization/Termination"
    ''' <summary>
    ''' Stores the controller first, so m_oMdlCtrl is already set when the exception is raised.
    ''' </summary>
    Public Sub InitCtrl(ByVal v_oMdlCtrl As Models.Mdl.CCtlr)
        m_oMdlCtrl = v_oMdlCtrl

        Throw New System.Exception("–¢‘Î‰ž")
    End Sub
    Public Overrides Sub Term()

        Throw New System.Exception("–¢‘Î‰ž")
    End Sub
#End Region

#Region "property"
    ''' <summary>
    ''' The kind is stored before the check, so a non-INTERVAL kind stays in m_eTmgKind even though
    ''' the call then throws.
    ''' </summary>
    Public Sub SetTmgKind(ByVal v_eTmgKind As CWorkerGroup.ETmgKind)
        m_eTmgKind = v_eTmgKind

        Select Case v_eTmgKind
            Case CWorkerGroup.ETmgKind.INTERVAL
            Case Else
                Throw New System.Exception("–¢‘Î‰ž")
        End Select
    End Sub

#End Region


#Region "public function"
    Public Function GetCalcVal(ByVal v_eTmUnit As CComEnumValue.TimeUnit) As String
        If cmbTimingLst.SelectedIndex >= 0 Then
            Dim l_oTiming As Mdl.CNode
            l_oTiming = cmbTimingLst.SelectedData

            Return ""
        Else
            Return ""
        End If
    End Function

    Private Sub pTmgUpdate(ByVal v_acsTmgList As CNodeList)
        cmbTimingLst.UpdateView() '更新

    End Sub
    Public Sub ReviewTmg()
        cmbTimingLst.UpdateView() '更新
    End Sub
    ''' <summary>
    ''' The order matters: the combo must be refilled and v_recInt selected before pSetTimingLbl
    ''' runs, so the labels describe the new selection and not the earlier one.
    ''' </summary>
    Public Sub SetTmg(ByVal v_recInt As CNode)
        pInitCmbData() '初期化
        cmbTimingLst.InitCmb(m_acsPfInt)
        cmbTimingLst.SelectedData = v_recInt 'データが存在する時はデータ選択
        pSetTimingLbl() 'データセット
    End Sub
    Public Function GetTmg() As Models.Mdl.CNode
        Return cmbTimingLst.SelectedData
    End Function
    Public Sub SetOffset(ByVal v_tmrOffSet As CSubTimingOffset)
        With v_tmrOffSet
            pnlDelay.SetData(.DelayInfo)
            txtFreq.Text = .Freq
            txtOffset.Text = .Offset
        End With
    End Sub
    ''' <summary>
    ''' Writes into the caller's object rather than returning a new one; call ChkDt first so the
    ''' field values have been checked.
    ''' </summary>
    Public Sub GetOffsetInfo(ByVal v_tmrOffSet As CSubTimingOffset)
        With v_tmrOffSet
            pnlDelay.GetData(.DelayInfo)
            .Freq = txtFreq.Text
            .Offset = txtOffset.Text
        End With
    End Sub
    ''' <summary>
    ''' Stops at the first failing check, so only one warning is shown at a time.
    ''' </summary>
    Public Function ChkDt() As Boolean
        If pChkTmg() = False Then Return False
        If pChkOffset() = False Then Return False

        Return True
    End Function
#End Region

#Region "res"
    ''' <summary>
    ''' Calls the base first, then fills the labels from both word resources, then lets the delay
    ''' panel load its own texts.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        With CWordRes.Inst
            lblPrior.Text = CComWordRes.Inst.PRIORITY

            lblIntvl.Text = .INTERVAL

            lblTiming.Text = .TASK_ATTR_TIMING_ELM
            lblOffset.Text = .TASK_ATTR_OFFSET
            lblFreq.Text = .TASK_ATTR_FREQ_DIV
            lblDelay.Text = .DELAY
            lblCalcTitle.Text = CComWordRes.Inst.CALC_VAL
        End With

        pnlDelay.LoadCtlRes()
    End Sub
#End Region

    Private Sub pInitCmbData()
        cmbTimingLst.InitCmb(m_acsPfInt)

        pSetTimingLbl()
    End Sub


    Private Function pChkTmg() As Boolean
        Return True
    End Function
    Private Function pChkOffset() As Boolean
        ' The chained comparison reads as (kind = INTERVAL) = False, so every non-interval kind
        ' passes without checks.
        If m_eTmgKind = CWorkerGroup.ETmgKind.INTERVAL = False Then
            Return True
        End If

        ' Worked cases: Freq "" with Offset "2" warns on frequency; Freq "4" with Offset "6" fails
        ' because 4 < 6; both empty, or Offset empty, passes.
        If pnlDelay.ChkDt2(CWordRes.Inst.DELAY_UNIT) = False Then
            Return False
        ElseIf txtFreq.Text.Length = 0 And txtOffset.Text.Length > 0 Then
            txtFreq.HighlightAndFocus()
            Util.CMsgMgr.ViewWarn(CComMsgRes.NOT_INPUT, Me.lblFreq.Text)
            Return False
        ElseIf txtFreq.Text.Length > 0 And txtOffset.Text.Length > 0 Then
            If Integer.Parse(txtFreq.Text) < Integer.Parse(txtOffset.Text) Then
                txtOffset.HighlightAndFocus()
                Util.CMsgMgr.ViewWarn(CComMsgRes.MUST_BE, CWordRes.Inst.TASK_ATTR_FREQ_DIV & " >= " & CWordRes.Inst.TASK_ATTR_OFFSET)
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub cmbTimingLst_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbTimingLst.Selected
        pSetTimingLbl()
    End Sub

    Private Sub btnTimingNew_BtnClick(ByVal sender As Object) Handles btnTimingNew.BtnClick
        pEditViewData()
    End Sub

    ''' <summary>
    ''' Refilling the list picks up the edited data, and reselecting it keeps the user on the same
    ''' entry.
    ''' </summary>
    Private Sub m_frmEdit_UpdateDone(ByVal v_frmUpForm As FBaseEdit)
        cmbTimingLst.InitCmb(m_acsPfInt)
        cmbTimingLst.SelectedData = v_frmUpForm.DataInfo
    End Sub

    ''' <summary>
    ''' With no selection this also clears the delay panel and the frequency and offset text, so any
    ''' typed values are lost.
    ''' </summary>
    Private Sub pSetTimingLbl()
        If cmbTimingLst.SelectedIndex < 0 Then
            lblInterval.Text = ""
            lblPriority.Text = ""
            pnlDelay.ClrDt()
            txtFreq.Text = ""
            txtOffset.Text = ""
            lblCalcVal.Text = ""
        Else
            Dim l_oTiming As Models.Mdl.CNode
            l_oTiming = cmbTimingLst.SelectedData
            lblPriority.Text = ""

            If m_eTmgKind = CWorkerGroup.ETmgKind.INTERVAL Then
                lblInterval.Text = ""
                pCalcValUpdate()
            End If
        End If
    End Sub

    Private Sub pEditViewData()
        If cmbTimingLst.SelectedIndex >= 0 Then
            AddHandler CType(cmbTimingLst.SelectedData, CNode).ViewEditForm.UpdateDone, AddressOf m_frmEdit_UpdateDone
        End If
    End Sub

    Private Sub pCalcValUpdate()
        lblCalcVal.Text = ""

        If cmbTimingLst.SelectedIndex >= 0 Then
            Dim l_oTiming As CNode
            l_oTiming = cmbTimingLst.SelectedData

            lblCalcVal.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Recalculates only when ChkTxt accepts the text, so partial or rejected input leaves the
    ''' shown value unchanged.
    ''' </summary>
    Private Sub txtFreq_TextChanged(ByVal v_oSender As TComTxtDef) Handles txtFreq.TextChanged
        If txtFreq.ChkTxt Then
            pCalcValUpdate()
        End If
    End Sub
End Class
