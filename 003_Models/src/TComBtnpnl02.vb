Imports Models.Misc
Imports Util

''' <summary>
''' Bar of Update and Add-as buttons. Each click is relayed as one BtnClick event carrying the
''' BtnKind.
''' </summary>
Public Class TComBtnpnl02

    '=========================================================================
    '   define for BtnPanel 02.
    '=========================================================================
    Public Delegate Sub BtnClickEventHandler(ByVal v_bkndBtn As BtnKind)
    ''' <summary>Button kind.</summary>
    Public Enum BtnKind As Integer
        ''' <summary>Update button.</summary>
        BtnUpdate = 0
        ''' <summary>Add as button.</summary>
        BtnAddas = 1
    End Enum

    '=========================================================================
    '   class variable.
    '=========================================================================
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Btn.pnl02")
    Private m_bAddAsShown As Boolean = True
    '=========================================================================
    '   event handler.
    '=========================================================================
    ''' <summary>button click event</summary>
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
        Select Case v_bkndBtn
            Case BtnKind.BtnUpdate
                btnUpdate.Enabled = v_bEnable
            Case BtnKind.BtnAddas
                ' For Add-as the flag sets Visible, not Enabled.
                btnAddAs.Visible = v_bEnable
                ' The bar's right edge stays put. With Left 100 and Width 122 it becomes Left 160
                ' and Width 62. Showing it again moves the bar back. The shift runs only when the state changes.
                If m_bAddAsShown <> v_bEnable Then
                    m_bAddAsShown = v_bEnable
                    If v_bEnable Then
                        Me.Left -= btnAddAs.Width
                        Me.Width += btnAddAs.Width
                    Else
                        Me.Width -= btnAddAs.Width
                        Me.Left += btnAddAs.Width
                    End If
                End If
        End Select
    End Sub
    ''' <summary>button click event</summary>
    ''' <param name="sender">
    '''     [i ]Send button object.
    ''' </param>
    Private Sub btnUpdate_Click(ByVal sender As Object) _
                                Handles btnUpdate.BtnClick
        ' The sender is dropped. Listeners learn only which kind was clicked.
        RaiseEvent BtnClick(BtnKind.BtnUpdate)
    End Sub
    Private Sub btnAddAs_BtnClick(ByVal sender As Object) _
                                  Handles btnAddAs.BtnClick
        RaiseEvent BtnClick(BtnKind.BtnAddas)
    End Sub

End Class
