' Turns clicks on four child buttons (new, edit, copy, delete) into one BtnClick event that
' carries a BtnKind value, so a host handles all four in one handler. The child buttons' own
' BtnClick events arrive in the private handlers, which drop the sender and re-raise with the
' matching kind. SetBtnEnabled and SetBtnEnabledAll let the host switch the buttons' Enabled
' state, one at a time or all together.
Imports Models.Misc
Imports Util

Public Class TComBtnpnl01

    '=========================================================================
    '   define for BtnPanel 01.
    '=========================================================================
    Public Delegate Sub BtnClickEventHandler(ByVal v_ekndBtn As BtnKind)
    ''' <summary>Button kind.</summary>
    Public Enum BtnKind As Integer
        ''' <summary>New button.</summary>
        BtnNew = 0
        ''' <summary>Edit button.</summary>
        BtnEdit = 1
        ''' <summary>Copy button.</summary>
        BtnCopy = 2
        ''' <summary>Delete button.</summary>
        BtnDelete = 3
    End Enum

    '=========================================================================
    '   class variable.
    '=========================================================================
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Btn.pnl01")

    '=========================================================================
    '   event handler.
    '=========================================================================
    Public Event BtnClick As BtnClickEventHandler

    '=========================================================================
    '   method.
    '=========================================================================
    ''' <summary>setting button enabled.</summary>
    ''' <param name="v_bkndBtn">
    '''     [i ]The button kind.
    ''' </param>
    ''' <param name="v_bEnable">
    '''     [i ]True : Enable.<br/>
    '''         False: Disable.
    ''' </param>
    Public Sub SetBtnEnabled(ByVal v_bkndBtn As BtnKind, _
                             ByVal v_bEnable As Boolean)
        ' A value outside the four enum members, such as an integer 7 cast to BtnKind, matches no
        ' Case and changes nothing, because there is no Case Else.
        Select Case v_bkndBtn
            Case BtnKind.BtnNew
                btnNew.Enabled = v_bEnable
            Case BtnKind.BtnEdit
                btnEdit.Enabled = v_bEnable
            Case BtnKind.BtnCopy
                btnCopy.Enabled = v_bEnable
            Case BtnKind.BtnDelete
                btnDelete.Enabled = v_bEnable
        End Select
    End Sub

    ''' <summary>setting button enabled all.</summary>
    ''' <param name="v_bEnable">
    '''     [i ]True : Enable.<br/>
    '''         False: Disable.
    ''' </param>
    Public Sub SetBtnEnabledAll(ByVal v_bEnable As Boolean)
        ' All four buttons get the same state whatever they held before; to leave one enabled,
        ' call this first and then SetBtnEnabled for that kind.
        btnNew.Enabled = v_bEnable
        btnEdit.Enabled = v_bEnable
        btnCopy.Enabled = v_bEnable
        btnDelete.Enabled = v_bEnable
    End Sub
    ''' <summary>button click event.</summary>
    ''' <param name="sender">
    '''     [i ]Send button object.
    ''' </param>
    Private Sub btnNew_Click(ByVal sender As Object) _
                             Handles btnNew.BtnClick
        ' Listeners see only the BtnKind, not the child button that was clicked; raising with no
        ' subscribers does nothing.
        RaiseEvent BtnClick(BtnKind.BtnNew)
    End Sub
    Private Sub btnEdit_Click(ByVal sender As Object) _
                              Handles btnEdit.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnEdit)
    End Sub
    Private Sub btnCopy_Click(ByVal sender As Object) _
                              Handles btnCopy.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnCopy)
    End Sub
    ''' <summary>
    ''' Each handler maps its button to a fixed kind, so a new button needs both an enum member and
    ''' a handler like these.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object) _
                                Handles btnDelete.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnDelete)
    End Sub

End Class
