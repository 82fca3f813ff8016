' Dialog for entering a delay count, which it hands to the base editor as the code text
' _dly(count). When SetTask gets an interval-timed task group, a time group shows the task
' interval. It also converts between the count and a delay time in both directions through
' IntervalInfo. SetTask must run before the form is filled, because the fill and both conversion
' handlers rely on the flag and task it stores.
Imports Util
Imports System.Resources
Imports System.Windows.Forms

Public Class FLogicDly
    Inherits FBaseEditStr

    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Worker.Logic.Std.Cond.Edit.Cnt")
    Private m_recTask As Mdl.Tmg.Tsk.CWorkerGroup
    ''' <summary>
    ''' True only while the bound task uses interval timing; it guards every use of
    ''' m_recTask.IntervalInfo.
    ''' </summary>
    Private m_bDlyTime As Boolean = False

    ''' <summary>
    ''' Resets the flag and disables the group first, so a Nothing or non-interval task turns the
    ''' time fields off even after an earlier interval task.
    ''' </summary>
    Public Sub SetTask(v_recTask As Mdl.Tmg.Tsk.CWorkerGroup)
        m_recTask = v_recTask
        m_bDlyTime = False
        grpTime.Enabled = False

        If Not IsNothing(m_recTask) AndAlso _
            m_recTask.TmgKind = Mdl.Tmg.Tsk.CWorkerGroup.ETmgKind.INTERVAL Then

            m_bDlyTime = True
            grpTime.Enabled = True
        End If
    End Sub

    Protected Overrides Sub pInitForm()

        MyBase.pInitForm()

        txtTaskTime.SetReadonly(True)
        txtTaskTime.TabStop = False
    End Sub

    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)

        If (m_bDlyTime = True) Then
            txtTaskTime.Text = m_recTask.IntervalInfo.ViewDscn(False)
        End If
    End Sub

    Protected Overrides Function pGetInputStr() As String

        ' Inserts the counter text as typed, so 5 gives _dly(5); pDtChk is what limits it to a
        ' positive integer.
        Return "_dly(" & txtCounter.Text & ")"
    End Function

    Protected Overrides Function pDtChk() As Boolean

        Dim bRet As Boolean

        ' Checks run in order and stop at the first failure: empty, text check, then validity, and
        ' only the validity check shows its own warning here.
        If (Me.pNullChk(Me.txtCounter, CComWordRes.Inst.COUNT) = False) Then
            bRet = False
            GoTo endPoint
        End If

        If (Me.txtCounter.ChkTxt = False) Then
            bRet = False
            GoTo endPoint
        End If

        If (Me.txtCounter.ChkValid = False) Then
            Me.txtCounter.HighlightAndFocus()
            CMsgMgr.ViewWarn(CComMsgRes.ONLY_POSITIVE_INTEGER, "", "", "")

            bRet = False
            GoTo endPoint
        End If

        bRet = True

endPoint:
        Return bRet
    End Function

    Protected Overrides Sub pUpdateDscnTitle()

    End Sub

    Protected Overrides Sub pLoadRes()

        MyBase.pLoadRes()
        Me.lblDescription.Text = CMsgResLogics.INPUT_DLY_CNT

        With CMsgResLogics.Inst

            Me.pSetFormTitle(.DLY_CNT_SETTING)
            Me.grpTime.Text = .DLY_TIME_BY_INTERVAL_TASK()
            Me.lblDlyTime.Text = .DLY_TIME()
        End With
        Me.lblTask.Text = Mdl.CWordRes.Inst.ELM_NM_TASK

    End Sub

    Private Sub txtCounter_TextChangedLeave(v_oSender As TComTxtDef) Handles txtCounter.TextChangedLeave

        ' Converts only a non-empty integer count; other input leaves the time fields unchanged.
        If (m_bDlyTime = True AndAlso _
            Me.txtCounter.Text.Length <> 0 AndAlso _
            CCommon.IsIntNum(Me.txtCounter.Text) = True) Then

            Dim sngVal As Mdl.CSubTimeUnit = m_recTask.IntervalInfo()
            Me.txtDlyTime.Text = sngVal.CalcTimesVal(Me.txtCounter.Text)
            Me.lblDlyTimeUnit.Text = sngVal.UnitDscn(False)
            sngVal = Nothing
        End If
    End Sub

    Private Sub txtDlyTime_TextChangedLeave(v_oSender As TComTxtDef) Handles txtDlyTime.TextChangedLeave

        If (m_bDlyTime = True AndAlso IsNumeric(Me.txtDlyTime.Text)) Then

            Dim sTimes As String = m_recTask.IntervalInfo.CalcTimesByTime(CDbl(Me.txtDlyTime.Text))
            ' An empty result leaves the counter as it was instead of clearing it.
            If (sTimes.Length > 0) Then
                Me.txtCounter.Text = sTimes
            End If
        End If
    End Sub

    Public Sub New()

        Me.InitializeComponent()
        ' The time group starts disabled; only SetTask with an interval task enables it.
        Me.grpTime.Enabled = False
    End Sub
End Class
