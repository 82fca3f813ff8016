' Members that the main window exposes to other forms. They cover resource reload, closing or
' checking child forms, status text, a progress bar and project menus. They also track loaded
' projects, the current text control, and window buttons for new forms.
Imports System.Windows.Forms
Imports Util

Public Interface IMainForm
    Function Loaded() As Boolean
    Sub InitRes()
    Function CloseChildForm() As Boolean
    Function CloseChildForm(ByVal v_bNotMdlMgr As Boolean) As Boolean
    Sub ModChkRecChildForm()
    Sub SetStatusMsg(ByVal v_sMsg As String)

    ''' <summary>
    ''' The progress bar is set up with a maximum, updated with or without a value, and then ended
    ''' with TermProgressBar.
    ''' </summary>
    Sub InitProgressBar(ByVal v_iMaxVal As Integer)
    Sub UpdateProgressBar(ByVal v_iVal As Integer)
    Sub UpdateProgressBar()
    Sub TermProgressBar()

    Sub ChangePrjMenu(ByVal v_bEnable As Boolean)
    Sub UpdateSharedPrjMenu(ByVal v_oPrjInf As CPrjInfo)
    Sub UpdatePastPrjMenu(ByVal v_lstPastPrj As CList)
    Sub AddLoadedPrj(ByVal v_infPrj As CPrjInfo)
    Sub RemoveLoadedPrj(ByVal v_infPrj As CPrjInfo)

    Sub SetCurText(ByVal v_oCtrl As TComCtrlDef)

    Function AddNewWin(ByVal v_frmForm As Form) As TMainWinBtn
    Function AddNewMdlWin(ByVal v_frmForm As FBase) As TMainWinBtn
    Sub ShowInChild(ByVal v_frmForm As Form)

    Sub ShowFront()
End Interface
