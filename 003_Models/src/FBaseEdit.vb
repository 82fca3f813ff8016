Imports Util

''' <summary>
''' Base of the edit forms. An update runs pDtChk, pSetFormInfoToData, pBeforeUpdate, pDtUpdate and
''' pAfterUpdate in this order and then raises UpdateDone. With BTN_OK_CANCEL the panel holds OK
''' (update, then close) and Cancel (close); with BTN_UP_CL it holds Update and Add-as (update as a
''' new record). A modified form asks before it closes.
''' </summary>
Partial Public Class FBaseEdit
    Inherits FBase

    '<enum>
    Public Enum EBtnMode
        ''' <summary>OK and Cancel.</summary>
        BTN_OK_CANCEL
        ''' <summary>Update and Add-as.</summary>
        BTN_UP_CL
    End Enum
    '</enum>

    '<event>
    Public Event UpdateDone(ByVal v_frmUpForm As FBaseEdit)
    '</event>

    '<var>
    Private m_eBtnMode As EBtnMode = EBtnMode.BTN_OK_CANCEL
    Private m_bIsNewData As Boolean = False
    Private m_bCanUpdate As Boolean = True
    Private m_bAddasDisabled As Boolean = False
    ''' <summary>
    ''' Set by a subclass when its input changed in a way ModChk cannot see; cleared by an update.
    ''' </summary>
    Protected pModified As Boolean = False
    '</var>

#Region "Propertys"
    Public Property BtnMode() As EBtnMode
        Get
            Return m_eBtnMode
        End Get
        Set(ByVal value As EBtnMode)
            m_eBtnMode = value
            pSetBtnMode()
        End Set
    End Property

    ''' <summary>
    ''' True while the data has not been registered yet.
    ''' </summary>
    Public Property IsNewData() As Boolean
        Get
            Return m_bIsNewData
        End Get
        Set(ByVal value As Boolean)
            m_bIsNewData = value
        End Set
    End Property

    ''' <summary>
    ''' False shows the data without letting it be updated.
    ''' </summary>
    Public Property CanUpdate() As Boolean
        Get
            Return m_bCanUpdate
        End Get
        Set(ByVal value As Boolean)
            m_bCanUpdate = value
            btnOk.Enabled = value
            btnCancel.Enabled = value OrElse m_eBtnMode = EBtnMode.BTN_OK_CANCEL
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    '<ModChk メソッド>
    ''' <summary>
    ''' True when the form holds changes that are not updated yet.
    ''' </summary>
    Public Overridable Function ModChk() As Boolean
        Return pModified
    End Function
    '<ModChk メソッド 終了>

    '<RequireUpdate メソッド>
    ''' <summary>
    ''' Before the data is changed from outside, offers to update the form's changes; True when they
    ''' were updated.
    ''' </summary>
    Public Function RequireUpdate() As Boolean
        If Not m_bCanUpdate OrElse Not ModChk() Then
            Return False
        End If
        If CMsgMgr.ViewConfirmYesNo(CComMsgRes.RE_DISPLAY2, False) <> CMsgMgr.EKindYesNoCan.YES Then
            Return False
        End If
        If pUpdateOprt(False) Then
            Return True
        End If
        CMsgMgr.ViewWarn(CComMsgRes.CANNOT_UPDATED, "", "", "")
        Return False
    End Function
    '<RequireUpdate メソッド 終了>

#Region "Private Methods"
    '<pNullChk メソッド>
    ''' <summary>
    ''' When nothing is set, focuses v_oData, warns with the item name and returns False.
    ''' </summary>
    Protected Function pNullChk(ByVal v_oData As TCtrlBase, ByVal v_sItemNm As String) As Boolean
        If Not v_oData.IsSet Then
            v_oData.HighlightAndFocus()
            CMsgMgr.ViewWarn(CComMsgRes.NOT_INPUT, v_sItemNm, "", "")
            Return False
        End If
        Return True
    End Function
    '<pNullChk メソッド 終了>

    '<DisableAddas メソッド>
    ''' <summary>
    ''' Removes the Add-as button of BTN_UP_CL.
    ''' </summary>
    Protected Sub DisableAddas()
        m_bAddasDisabled = True
        pSetBtnMode()
    End Sub
    '<DisableAddas メソッド 終了>

    '<pDtChk メソッド Override>
    Protected Overridable Function pDtChk() As Boolean
        Return True
    End Function
    '<pDtChk メソッド 終了>

    '<pBeforeUpdate メソッド Override>
    Protected Overridable Sub pBeforeUpdate()
    End Sub
    '<pBeforeUpdate メソッド 終了>

    '<pDtUpdate メソッド Override>
    Protected Overridable Function pDtUpdate() As Boolean
        Return True
    End Function
    '<pDtUpdate メソッド 終了>

    '<pAfterUpdate メソッド Override>
    Protected Overridable Sub pAfterUpdate()
    End Sub
    '<pAfterUpdate メソッド 終了>

    '<pChkAndUpdate メソッド Override>
    ''' <summary>
    ''' The check comes first; the form values reach the data only when it passes.
    ''' </summary>
    Protected Overridable Function pChkAndUpdate() As Boolean
        If Not pDtChk() Then
            Return False
        End If
        pSetFormInfoToData(DataInfo)
        pBeforeUpdate()
        Return pDtUpdate()
    End Function
    '<pChkAndUpdate メソッド 終了>

    '<pUpdateOprt メソッド Override>
    ''' <summary>
    ''' Updates the data (as a new record when v_bAsNew, which subclasses handle) and raises
    ''' UpdateDone; False when updating is off, the check fails or the update fails.
    ''' </summary>
    Protected Overridable Function pUpdateOprt(ByVal v_bAsNew As Boolean) As Boolean
        If Not m_bCanUpdate Then
            Return False
        End If
        If Not pChkAndUpdate() Then
            Return False
        End If
        ' The data is registered now, so a later update is not a new one.
        m_bIsNewData = False
        pModified = False
        pAfterUpdate()
        RaiseEvent UpdateDone(Me)
        Return True
    End Function
    '<pUpdateOprt メソッド 終了>

    '<pCloseChk メソッド>
    ''' <summary>
    ''' A modified form asks whether to update: Yes updates and closes only when the update
    ''' succeeds, No closes without it, Cancel keeps the form open.
    ''' </summary>
    Protected Overrides Function pCloseChk() As Boolean
        If Not m_bCanUpdate OrElse Not ModChk() Then
            Return True
        End If
        Select Case CMsgMgr.ViewConfirmYesNo(CComMsgRes.DATA_MODIFIED, True)
            Case CMsgMgr.EKindYesNoCan.YES
                Return pUpdateOprt(False)
            Case CMsgMgr.EKindYesNoCan.NO
                Return True
        End Select
        Return False
    End Function
    '<pCloseChk メソッド 終了>

    '<pSetBtnMode メソッド>
    ''' <summary>
    ''' OK and Cancel are 30 pixels wide, Update and Add-as 60; the panel keeps to the right edge.
    ''' </summary>
    Private Sub pSetBtnMode()
        Dim bViewCancel As Boolean = True
        Dim iBtnWidth As Integer = 42
        If m_eBtnMode = EBtnMode.BTN_UP_CL Then
            btnOk.BtnKind = TComBtnDef.EBtnKind.BTN_UPDATE
            btnOk.Text = "Update"
            btnCancel.BtnKind = TComBtnDef.EBtnKind.BTN_ADD_AS
            btnCancel.Text = "Add as"
            bViewCancel = Not m_bAddasDisabled
            iBtnWidth = 60
        Else
            btnOk.BtnKind = TComBtnDef.EBtnKind.BTN_OK
            btnOk.Text = "OK"
            btnCancel.BtnKind = TComBtnDef.EBtnKind.BTN_CLOSE
            btnCancel.Text = CComWordRes.Inst.CLOSE()
        End If
        btnOk.Bounds = New Rectangle(1, 0, iBtnWidth, 24)
        btnCancel.Bounds = New Rectangle(btnOk.Right, 0, iBtnWidth, 24)
        btnCancel.Visible = bViewCancel
        If bViewCancel Then
            bpnlOkCn.Width = btnCancel.Right + 1
        Else
            bpnlOkCn.Width = btnOk.Right + 1
        End If
        bpnlOkCn.Left = Me.ClientSize.Width - bpnlOkCn.Width
    End Sub
    '<pSetBtnMode メソッド 終了>
#End Region

#End Region

#Region "Event Receiver"
    Private Sub FBaseEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        bpnlOkCn.Left = Me.ClientSize.Width - bpnlOkCn.Width
    End Sub

    Private Sub btnOk_BtnClick(ByVal sender As Object) Handles btnOk.BtnClick
        ' Update keeps the form open; OK closes it once the update succeeded.
        If pUpdateOprt(False) AndAlso m_eBtnMode = EBtnMode.BTN_OK_CANCEL Then
            CloseWithoutChk()
        End If
    End Sub

    Private Sub btnCancel_BtnClick(ByVal sender As Object) Handles btnCancel.BtnClick
        If m_eBtnMode = EBtnMode.BTN_UP_CL Then
            pUpdateOprt(True)
        Else
            Close()
        End If
    End Sub
#End Region

End Class
