''' <summary>
''' A toolbar button stands for one open form. A left click raises BtnSelected with the button
''' itself. A right click opens a context menu: its TO_FRONT entry passes the form to
''' CMainCtrl.ViewFormToTop, and its CLOSE entry closes the form. Init must run before the menu is
''' used, because it stores the target form and sets the menu entries. Title keeps the full text as
''' the tooltip, and each paint shortens the visible text to fit the button.
''' </summary>
Public Class TMainWinBtn
    Inherits System.Windows.Forms.ToolStripButton

    Private m_frmTarget As FBase

    Public Event BtnSelected(ByVal v_oWinBtn As TMainWinBtn)
    Private WithEvents m_mnuEdit As New CComMnu

    Public ReadOnly Property TargetForm As FBase
        Get
            Return m_frmTarget
        End Get
    End Property
    Public Property Title() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' The setter only stores the full title. The visible Text is worked out in the Paint
            ' handler, so the parent is refreshed to repaint it.
            m_sOrgTitle = value
            MyBase.ToolTipText = m_sOrgTitle

            If IsNothing(MyBase.Parent) = False Then
                MyBase.Parent.Refresh()
            End If
        End Set
    End Property

    Public Sub Init(ByVal v_frmForm As Form, ByVal v_oImage As Image)
        m_frmTarget = v_frmForm
        Me.Image = v_oImage

        With m_mnuEdit
            .HasEdit = False
            .HasDelete = False
            .HasFrontBack = True
            ' TO_BACK is switched off after HasFrontBack, leaving TO_FRONT and CLOSE as the
            ' entries the MenuClick handler acts on.
            m_mnuEdit(CComMnu.EMenu.TO_BACK) = False
            .HasClose = True
        End With
    End Sub

    Sub New()
        InitializeComponent()

        Me.DisplayStyle = Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.Size         = New Size(100, 23)
        Me.ImageAlign   = ContentAlignment.MiddleLeft
        Me.TextAlign    = ContentAlignment.MiddleRight
        Me.AutoSize     = False

        Me.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText
    End Sub

    Private Sub TMainWinBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        RaiseEvent BtnSelected(Me)
    End Sub

    Private Sub m_mnuEdit_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuEdit.MenuClick
        Select Case v_eMenuKey
            Case CComMnu.EMenu.TO_FRONT : CMainCtrl.ViewFormToTop(m_frmTarget)
            Case CComMnu.EMenu.CLOSE    : m_frmTarget.Close()
        End Select
    End Sub

    Private Sub TMainWinBtn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

        m_mnuEdit.ShowMenuOnStrip(Me.Parent, Me, e.Location)
    End Sub

    Private m_sOrgTitle  As String = ""
    Private m_sViewTitle As String = ""

    Private Sub TMainWinBtn_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics

        Dim bnSize As SizeF = Me.Size
        ' The space for text is the button width minus the image width, e.g. 100 - 16 = 84.
        bnSize.Width = bnSize.Width - Me.Image.Width

        '일단 전체 문자열 길이로 비교.
        m_sViewTitle = m_sOrgTitle

        Dim fontSize  As SizeF = g.MeasureString(m_sViewTitle, Me.Font)
        Dim nCnt As Integer = m_sOrgTitle.Length

        ' Removes one character at a time and appends "..". It stops once the measured text is at
        ' most 10 pixels wider than that space, e.g. 94 pixels for an 84-pixel space.
        Do While fontSize.Width > bnSize.Width + 10
            nCnt = nCnt - 1
            m_sViewTitle = m_sOrgTitle.Substring(0, nCnt) + ".."
            fontSize = g.MeasureString(m_sViewTitle, Me.Font)
        Loop

        MyBase.Text  = m_sViewTitle
    End Sub
End Class
