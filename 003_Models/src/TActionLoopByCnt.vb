Partial Public Class TActionLoopByCnt

#Region "Constructor"

  '******************************************************
  'Outline: Constructor
  '******************************************************
  Public Sub New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    Me.InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

  End Sub

#End Region

#Region "Override property - Read Init"

  '********************************************************************************
  'Outline: Initialization (for immediately after read)
  '********************************************************************************
  Public Overrides Sub Init()
    '# Call base view (Basically implement the reference source at the first line of processing)
    MyBase.Init()
    ''' Overriding 1st process
    pnlLogicExp.Init()
  End Sub

#End Region

#Region "Override menu"

  Public Overrides Sub SetInsertAndSelectionMenu( _
      ByVal v_mnuInsertMenu As CComMnuInsert, ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
    ' The base menus are set first, then the same menus are passed to the nested process panel so
    ' its elements offer the same insert and selection items.
    MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    pnlLogicExp.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
  End Sub

#End Region

#Region "FromView"

  '******************************************************************************
  'Outline: Load the control resources
  '******************************************************************************
  Protected Overrides Sub pLoadRes()
    '□Call the base 
    MyBase.pLoadRes()
    '■Load from now on
    '----------------------
    'Display on the control
    '----------------------
    ' Count
    lblCnt.Text = CComWordRes.Inst.COUNT
    ' Variable
    lblVar.Text = CComWordRes.Inst.COUNTER
    ' The nested panel loads its own resources after this control's label text is set.
    pnlLogicExp.LoadCtlRes()
  End Sub

#End Region

#Region "FromData"

#Region "Terminal processing (no necessary unless you intend)"

  '**************************************************
  'Outline: Terminal processing (Releasing resources)
  '*************************************************

  'When you add a process, first consider the necessity of this process
  'Not forgetting to call the base view.
  Public Overrides Sub Term()
    '□Call the base 
    MyBase.Term()

    ' Release [Panel]
    pnlLogicExp.Term()

  End Sub

#End Region

#Region "Set the information (necessary)"

  '******************************************************************************
  'Outline: Set the information (necessary)
  'Argument: v_recLogicExp - Setting information
  '******************************************************************************
  Public Overrides Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)

    '□Call the base 
    MyBase.SetInfo(v_recLogicExp)

    ' Layout stays suspended while the count, the variable and the nested panel are filled. It is
    ' resumed at the end so the control re-lays out only once.
    SuspendLayout()
    '■Set from now on

    Dim v_recLogicExpElmLoopByCnt As Models.Logics.Exp.CLogicExpCntLoopProc
    ' The cast throws unless the record is a CLogicExpCntLoopProc; this control reads only that
    ' record type.
    v_recLogicExpElmLoopByCnt = CType(v_recLogicExp, Models.Logics.Exp.CLogicExpCntLoopProc)

    ' Count
    txtCnt.Text = v_recLogicExpElmLoopByCnt.Cnt
    ' Variable
    txtVar.Text = v_recLogicExpElmLoopByCnt.VarNm

    ' Loop Process
    pnlLogicExp.SetInfo(v_recLogicExpElmLoopByCnt.ProcExp)

    ResumeLayout()
  End Sub

#End Region

#Region "Retrieve the information (necessary)"

  '***************************************************
  'Outline: Retrieve the information
  'Argument: v_recLogicExp - Retrieves information
  '***************************************************
  Public Overrides Sub GetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)

    '□Call the base 
    MyBase.GetInfo(v_recLogicExp)
    '■Retrieve the information from now on

    Dim v_recLogicExpElmLoopByCnt As Models.Logics.Exp.CLogicExpCntLoopProc
    ' The cast throws unless the record is a CLogicExpCntLoopProc, the same type SetInfo expects.
    v_recLogicExpElmLoopByCnt = CType(v_recLogicExp, Models.Logics.Exp.CLogicExpCntLoopProc)

    ' Count
    v_recLogicExpElmLoopByCnt.Cnt = txtCnt.Text
    ' Variable
    v_recLogicExpElmLoopByCnt.VarNm = txtVar.Text

    ' Loop Process
    pnlLogicExp.GetInfo(v_recLogicExpElmLoopByCnt.ProcExp)
  End Sub

#End Region

  '**************************************************
  'Outline: Check the input condition
  '*************************************************
  Public Overrides Function ChkValid() As Boolean
    ''' Condition process
    ' If you do not enter a semicolon when you choose to actually subordinate expression, verify
    If Not pnlLogicExp.pSemiColonChk() Then Return False

    ' The control is valid as soon as the nested process panel passes its semicolon check.
    Return True
  End Function

#End Region

#Region "Control event"

  '**************************************************
  'Outline: Resize of the form
  '*************************************************
  Private Sub TLogicExpElmLoopByCnt_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    With pnlLogicExp
      ' The panel keeps its top-left corner and stretches to the control's right and bottom edges.
      ' For example, a 314×164 client area with the panel at (2, 22) gives a panel of 312×142.
      .Size = New System.Drawing.Size(ClientSize.Width - .Left, ClientSize.Height - .Top)
    End With
  End Sub

  '■用語説明
  '　clickとDown/Upの関係
  '　　
  '　　Down/Upが生じていてもclickイベントが発生しない場合は存在。
  '　　外観は一致したElementですが、移動できない点で異なっている
  '　　Processは
  '　　　○Click処理
  '　　　×Down/Up処理　例えばIfの条件部は、もう「Click/」という表現が気に入らない
  '　　　　でも、ElementのClick/Click/・・と連続クリックはいわばDbClickと同等なら、
  '　　　　Down/Up処理を行っても許容できるだろう。

#Region "Click/mouse processing"

  '***************************************************************
  'Outline: Click processing subsequent processing  of Element
  'Argument: v_recElm = Element that was clicked
  '***************************************************************
  Private Sub m_pnlProcElm_ElmClick(ByVal v_recElm As Models.Logics.Exp.CLogicElement.CPosAction) Handles pnlLogicExp.ElmSelected
    '■Since many kinds of classes uses commonality
    '■The process you share by adding a handler
    'Inherited shared process
    RaiseElmSelected(v_recElm)
  End Sub

  '*********************************************************************
  'Outline: DbClick processing
  'Argument: v_recElm - Target Element at which DbClick was performed
  'DbClick ⇒
  '■Up(1st time) ⇒ Click ⇒ Down(1st time) ⇒ Up (2nd time) ⇒ DbClick 
  'Up Click Down Up DbClick
  '*********************************************************************
  Private Sub m_pnlProcElm_ElmDblClick(ByVal v_recElm As Models.Logics.Exp.CLogicElement.CPosAction) Handles pnlLogicExp.ElmDblClick
    '■Since many kinds of classes uses commonality
    '■The process you share by adding a handler
    'Inherited shared process

    RaiseElmDblClick(v_recElm)

  End Sub

  '***************************************************************
  'Outline: Process of mouse processing of flow click
  'Argument: v_recFlow = Flow that was clicked
  '***************************************************************
  Private Sub m_pnlProcElm_FlowClick(ByVal v_recFlow As Models.Logics.Exp.CLogicElement.CPosConnector) Handles pnlLogicExp.FlowSelected
    '■Since many kinds of classes uses commonality
    '■The process you share by adding a handler
    'Inherited shared process
    RaiseFlowSelected(v_recFlow)
  End Sub

  '*********************************************************************
  'Outline: DbClick processing
  'Argument: v_recFlow - Target Flow at which DbClick was performed
  'DbClick ⇒
  '■Up(1st time) ⇒ Click ⇒ Down(1st time) ⇒ Up (2nd time) ⇒ DbClick 
  'Up Click Down Up DbClick
  '*********************************************************************
  Private Sub m_pnlProcElm_FlowDblClick(ByVal v_recFlow As Models.Logics.Exp.CLogicElement.CPosConnector) Handles pnlLogicExp.FlowDblClick
    '■Since many kinds of classes uses commonality
    '■The process you share by adding a handler
    'Inherited shared process
    RaiseFlowDblClick(v_recFlow)
  End Sub

#End Region

#End Region

End Class
