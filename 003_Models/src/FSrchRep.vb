' A single search/replace window whose radio selection switches between search-only and replace
' modes. The SrchMode property is the one place where the mode is applied. It updates the title
' and the radio, and it shows or hides the replacement field and button. The search and replace
' buttons share one handler that sends the text to CMainCtrl.
Imports Util.ComFunc

Public Class FSrchRep
    Inherits FBase

    '=========================================================
    '定数・変数(MY)
    Public Enum ESrchMode
        SEARCH
        REPLACE
    End Enum

    Private m_eSrchMode As ESrchMode = ESrchMode.SEARCH
    ''' <summary>
    ''' Setting the mode from code keeps the radio, the title and the replacement controls in step
    ''' with it.
    ''' </summary>
    Public Property SrchMode() As ESrchMode
        Get
            Return m_eSrchMode
        End Get
        Set(ByVal Value As ESrchMode)
            m_eSrchMode = Value
            ' An empty radio means pLoadRes has not run yet, so it is run first so that the
            ' selection can be assigned.
            If rdoSearchMode.Count = 0 Then pLoadRes()
            ' The radio is written only when it differs, because rdoSearchMode_Selected2 calls
            ' this setter when the radio changes.
            If m_eSrchMode.Equals(rdoSearchMode.SelectedData) = False Then
                rdoSearchMode.SelectedData = m_eSrchMode
            End If

            Dim bShowReplace As Boolean = True
            Select Case m_eSrchMode
                Case ESrchMode.SEARCH
                    bShowReplace = False
                    pSetFormTitle(CMainWordRes.Inst.SEARCH_OF_STRING)
                Case Else
                    pSetFormTitle(CMainWordRes.Inst.REPLACE_OF_STRING)
            End Select
            lblReplace.Visible = bShowReplace
            txtReplace.Visible = bShowReplace
            btnReplace.Visible = bShowReplace
        End Set
    End Property

    '=========================================================
    '初期化＆終了処理
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()
        txtSearch.Select()
    End Sub
    ''' <summary>
    ''' The radio is cleared before it is refilled, so calling this again does not duplicate
    ''' options. It restores the current mode.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        With rdoSearchMode
            .AddBegin()
            .Clear()
            .AddData(ESrchMode.SEARCH, CComWordRes.Inst.SEARCH())
            .AddData(ESrchMode.REPLACE, CComWordRes.Inst.REPLACE())
            .SelectedData = m_eSrchMode
            .AddEnd()
        End With

        '・ラベル
        lblSearch.Text = CMainWordRes.Inst.SEARCH_STRING
        lblReplace.Text = CMainWordRes.Inst.REPLACE_STRING
    End Sub

    '=========================================================
    '検索・置換処理
    Private Sub rdoSearchMode_Selected2(ByVal v_oSender As Util.TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles rdoSearchMode.Selected2
        SrchMode = CType(rdoSearchMode.SelectedData, ESrchMode)
    End Sub
    ''' <summary>
    ''' The sender decides the action: btnSearch searches, and btnReplace replaces with txtReplace's
    ''' text. An empty search string does nothing in either case.
    ''' </summary>
    Private Sub btnSearch_BtnClick(ByVal sender As Object) Handles btnSearch.BtnClick, _
        btnReplace.BtnClick
        Dim sSearch As String = txtSearch.Text
        If sSearch.Length = 0 = True Then
            Exit Sub
        End If

        If sender.Equals(btnSearch) Then
            CMainCtrl.SearchString(sSearch)
        Else
            CMainCtrl.ReplaceString(sSearch, txtReplace.Text)
        End If
    End Sub
End Class
