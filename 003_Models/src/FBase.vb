Imports Util

Partial Public Class FBase
  Inherits Form

  '<const var>
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Frm.Base.Edit")
  '</const var>

  '<public var>
  '<event>
  Event TitleChanged(ByVal v_frmSender As FBase)
  '</event>
  '</public var>

#Region "Propertys"
  '<var>
  Private m_bCloseWithoutChk As Boolean = False
  ''' <summary>
  ''' One tooltip object is shared by every control that pSetToolTipMsg configures on this form.
  ''' </summary>
  Private WithEvents m_oToolTip As New ToolTip
  Private m_bIsActive As Boolean = False
  Protected m_bIsRecForm As Boolean = False
  '</var>
#End Region

#Region "Propertys"
  '<DataInfo プロパティ>
  Public ReadOnly Property DataInfo() As Object
    Get
      Return m_oDataInfo
    End Get
  End Property
  Private m_oDataInfo As Object
  '<DataInfo プロパティ 終了>
  '<SubInfo プロパティ>
  Public Property SubInfo() As Object
    Get
      Return m_oSubInfo
    End Get
    Set(ByVal value As Object)
      m_oSubInfo = value
    End Set
  End Property
  Private m_oSubInfo As Object
  '<SubInfo プロパティ 終了>
  '<SubInfoList プロパティ>
  Public ReadOnly Property SubInfoList() As CList
    Get
      Return m_lstSubInfoList
    End Get

  End Property
  Private m_lstSubInfoList As New CList
  '<SubInfoList プロパティ 終了>
  '<IsActive プロパティ>
  Public ReadOnly Property IsActive() As Boolean
    Get
      Return m_bIsActive
    End Get
  End Property
  '<IsActive プロパティ 終了>
  '<IsRecForm プロパティ>
  Public ReadOnly Property IsRecForm() As Boolean
    Get
      Return m_bIsRecForm
    End Get
  End Property
  '<IsRecForm プロパティ 終了>
#End Region

#Region "Methods"
  '<Init メソッド  Init>
  Public Sub Init()
    ' Resources are loaded before the form is initialised, and layout stays suspended until both
    ' steps finish.
    Me.SuspendLayout()
    pLoadRes()
    pInitForm()
    Me.ResumeLayout()
  End Sub
  '<Init メソッド 終了>
  '<SetData メソッド>
  Public Overridable Sub SetData(ByVal v_oData As Object)
    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

    '<DataInfo に渡すデータを代入>
    m_oDataInfo = v_oData
    ' The data is stored first so ReSetData draws the new value and not the previous one.
    ReSetData()

    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
  End Sub
  '<SetData メソッド 終了>
  '<ReSetData メソッド>
  Public Overridable Sub ReSetData()
    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

    Me.SuspendLayout()
    '<DataInfo を画面にセット>
    pSetDataInfoToForm(DataInfo)
    Me.ResumeLayout()

    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
  End Sub
  '<ReSetData メソッド 終了>
  '<View メソッド>
  Public Sub View()
    ViewData(m_oDataInfo)
  End Sub
  '<View メソッド 終了>
  '<ViewData メソッド  Init → pSetDataInfoToForm>
  Public Function ViewData(ByVal v_oData As Object) As Boolean
    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

    '<DataInfo に渡すデータを代入>
    m_oDataInfo = v_oData
    '<Init>
    Init()

    ' Subscribes to main title changes for non-modal forms; FBase_FormClosed removes it.
    AddHandler CMainCtrl.TitleChanged, AddressOf pMain_TitleChanged
    '<SetData>
    SetData(v_oData)

    Me.Show()

    m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    Return True
  End Function
  '<ViewData メソッド  終了>

  '<ViewModal メソッド  Init → pSetDataInfoToForm>
  Public Function ViewModal() As Boolean
    Return ViewModal(Nothing)
  End Function
  ''' <summary>
  ''' Unlike ViewData, the modal path does not subscribe to main title changes.
  ''' </summary>
  Public Function ViewModal(ByVal v_oData As Object) As Boolean
    Me.SuspendLayout()
    pLoadRes()
    pInitForm()
    Me.ResumeLayout()
    '<SetData>
    SetData(v_oData)

    ' This blocks until the dialog closes, with the main form as owner; the result is always True
    ' whatever button closed it.
    ShowDialog(CMainCtrl.MainFrm)

    Return True
  End Function
  '<ViewModal メソッド 終了>

  '<ClionseWithoutChk メソッド  Close を行います.>
  Public Sub CloseWithoutChk()
    ' The flag is set before Close so FormClosing skips pCloseChk; it is never reset afterwards.
    m_bCloseWithoutChk = True
    Close()
  End Sub
  Public ReadOnly Property IsClosingWithoutChk() As Boolean
    Get
      Return m_bCloseWithoutChk
    End Get
  End Property
  '<ClionseWithoutChk メソッド 終了>

  '<UpdateInfo メソッド>
  Public Overridable Sub UpdateInfo()
  End Sub
  '<UpdateInfo メソッド 終了>

#Region "Private Methods"
  '<pSetToolTipMsg メソッド  pSetToolTipMsgMsg → v_oCtrl.SetToolTipMsg>
  Protected Sub pSetToolTipMsg(ByVal v_oCtrl As TComCtrlDef, ByVal v_sCaption As String)
    ' An empty caption clears the control's tooltip instead of setting an empty one.
    If v_sCaption.Length > 0 Then
      v_oCtrl.SetToolTipMsg(m_oToolTip, v_sCaption)
      Exit Sub
    End If
    v_oCtrl.InitToolTipMsg(m_oToolTip)
  End Sub
  '<pSetToolTipMsg メソッド 終了>
  '<pChangeData メソッド>
  Protected Sub pChangeData(ByVal v_oData As Object)
    ' Replaces the data without redrawing, unlike SetData.
    m_oDataInfo = v_oData
  End Sub
  '<pChangeData メソッド 終了>

  '<pLoadRes メソッド Override>
  Protected Overridable Sub pLoadRes()

  End Sub
  '<pLoadRes メソッド 終了>
  '<pInitForm メソッド  Override>
  Protected Overridable Sub pInitForm()

  End Sub
  '<pInitForm メソッド 終了>
  '<pSetDataInfoToForm メソッド  Override>
  Protected Overridable Sub pSetDataInfoToForm(ByVal v_oData As Object)

  End Sub
  '<pSetDataInfoToForm メソッド 終了>
  '<pSetFormInfoToData メソッド  Override>
  Protected Overridable Sub pSetFormInfoToData(ByVal v_oData As Object)

  End Sub
  '<pSetFormInfoToData メソッド 終了>

  '<pCloseChk メソッド>
  Protected Overridable Function pCloseChk() As Boolean

    Return True
  End Function
  '<pCloseChk メソッド 終了>
  '<pCloseForm メソッド Override>
  Protected Overridable Sub pCloseForm()

  End Sub
  '<pCloseForm メソッド 終了>

  '<pUpdateDscnTitle メソッド  Override>
  Protected Overridable Sub pUpdateDscnTitle()

  End Sub
  '<pUpdateDscnTitle メソッド 終了>
  '<pUpdateFormTitle メソッド  Override>
  Protected Overridable Sub pUpdateFormTitle()

  End Sub
  '<pUpdateFormTitle メソッド 終了>

  '<pUpdateHighlightText メソッド>
  Protected Overridable Sub pUpdateHighlightText(ByVal v_sTarget As String)
  End Sub
  '<pUpdateHighlightText メソッド 終了>

  '<pSetFormTitle メソッド>
  Protected Sub pSetFormTitle(ByVal v_sFormTitle As String)
    ' Keeps the title on one line, e.g. "A" & vbCrLf & "B" becomes "A B"; a lone LF is not
    ' replaced.
    v_sFormTitle = v_sFormTitle.Replace(vbCrLf, " ")
    Me.Text = v_sFormTitle
    RaiseEvent TitleChanged(Me)
  End Sub
  ''' <summary>
  ''' Fills the base control to the right and bottom, less the margin, e.g. base 400x300, control at
  ''' (10,20), margin 5 gives 385x275.
  ''' </summary>
  Protected Sub pCtlResize(ByVal v_oCtl As Control, _
                           ByVal v_szBaseCtl As Control, ByVal v_iMargin As Integer)

    With v_oCtl
      .Size = New Size(v_szBaseCtl.Width - .Left - v_iMargin, _
                       v_szBaseCtl.Height - .Top - v_iMargin)
    End With

  End Sub
  '<pSetFormTitle メソッド 終了>
#End Region

#End Region

#Region "Event Receiver"
  '<イベントレシーバー Activated>
  Private Sub FBase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    m_bIsActive = True
    ' Applies a highlight that may have been set while this form was inactive; empty text is
    ' skipped.
    If CMainCtrl.HighlightText.Length > 0 Then
      pUpdateHighlightText(CMainCtrl.HighlightText)
    End If
  End Sub
  '<イベントレシーバー Deactivate>
  Private Sub FBase_Deactivate(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles Me.Deactivate
    m_bIsActive = False
  End Sub
  '<イベントレシーバー FormClosing>
  Private Sub FBase_FormClosing(ByVal sender As System.Object, _
                   ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' A close started by CloseWithoutChk bypasses the subclass check.
    If m_bCloseWithoutChk = True Then
      Exit Sub
    End If
    ' A subclass returns False from pCloseChk to keep the form open.
    If pCloseChk() = False Then
      e.Cancel = True
    End If
  End Sub
  '<イベントレシーバー FormClosed>
  Private Sub FBase_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' The handlers are on CMainCtrl, so they must be removed here or the closed form would go on
    ' receiving its events.
    RemoveHandler CMainCtrl.TitleChanged, AddressOf pMain_TitleChanged
    RemoveHandler CMainCtrl.HighlightTextUpdate, AddressOf pHighlightTextUpdate
    pCloseForm()
  End Sub
  '<イベントレシーバー Load>
  Private Sub FBase_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    ' Subscribed on Load and removed in FormClosed.
    AddHandler CMainCtrl.HighlightTextUpdate, AddressOf pHighlightTextUpdate
  End Sub
  Private Sub pHighlightTextUpdate(ByVal v_sText As String)
    If v_sText.Length > 0 Then
      pUpdateHighlightText(v_sText)
    End If
  End Sub
  '<イベントレシーバー TitleChanged>
  Private Sub pMain_TitleChanged()
    ' The description title is refreshed before the form title.
    pUpdateDscnTitle()
    pUpdateFormTitle()
  End Sub
#End Region

End Class
