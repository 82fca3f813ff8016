' This control edits a name made of a fixed prefix label (lblFixed) and an editable text box
' (txtData), laid out side by side. Text joins the two parts and, when set, splits the incoming
' string at its first underscore. A right-click on either part opens one shared menu, whose copy,
' search and view-in-model-manager actions all use the joined text. Read-only state, validation,
' highlighting and the character rule go to txtData, and IsSet looks only at the editable part.
Option Strict On
Option Explicit On

Imports Util.CLogMgr

Partial Public Class TComTxtNmFixed

#Region "宣言"

    ''' <param name="NORM">小文字使用可能</param>
    ''' <param name="LARGE">大文字のみ</param>
    Public Enum ETextKind
        NORM
        LARGE
    End Enum

#End Region

#Region "メンバー宣言"

    '   その他
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Txt.Nm.Fixed")
    Private Const MNU_VIEW_MDLMGR As String = "ViewInMdlMgr"
    Private WithEvents m_mnuNmText As New CComMnu

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Only the NM_L kind of txtData reads back as LARGE. NM, or any other kind set directly on
    ''' txtData, reads back as NORM. The setter can only produce NM_L or NM.
    ''' </summary>
    Public Property TextKind() As TComTxtNmFixed.ETextKind
        Get
            If Me.txtData.TextKind = TComTxtSngl.ETextKind.NM_L Then
                Return ETextKind.LARGE
            Else
                Return ETextKind.NORM
            End If
        End Get
        Set(ByVal value As TComTxtNmFixed.ETextKind)
            If (value = ETextKind.LARGE) Then
                Me.txtData.TextKind = TComTxtSngl.ETextKind.NM_L
            Else
                Me.txtData.TextKind = TComTxtSngl.ETextKind.NM
            End If
        End Set
    End Property

    ''' <summary>
    ''' テキスト（固定部＋可変部）
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return Me.lblFixed.Text & Me.txtData.Text
        End Get
        Set(ByVal value As String)

            ' A prefix exists only when an underscore appears after position 0. "ABC_DEF_GH" gives
            ' label "ABC_" and text "DEF_GH", because Substring keeps the later underscores that
            ' Split would drop. "_X" or "ABC" gives an empty label and the whole string in
            ' txtData.
            If value.IndexOf("_") > 0 Then
                Dim sWd() As String = value.Split(CChar("_"))
                Me.lblFixed.Text = sWd(0) & "_"
                Me.txtData.Text = value.Substring(sWd(0).Length + 1)

            Else
                Me.lblFixed.Text = ""
                Me.txtData.Text = value
            End If

        End Set
    End Property

    Public Property VariableText() As String
        Get
            Return Me.txtData.Text
        End Get
        Set(ByVal value As String)
            Me.txtData.Text = value
        End Set
    End Property

    Public Property FixedText() As String
        Get
            Return Me.lblFixed.Text
        End Get
        Set(ByVal value As String)
            Me.lblFixed.Text = value
        End Set
    End Property

    Public ReadOnly Property VariableTxtCtrl() As TComTxtDef
        Get
            Return Me.txtData
        End Get
    End Property

#End Region

#Region "メソッド"

    Public Sub SetReadonly(ByVal v_bReadonly As Boolean)
        Me.txtData.SetReadonly(v_bReadonly)
    End Sub

    ''' <summary>
    ''' Only the editable part counts, so a control holding just its fixed prefix is reported as not
    ''' set.
    ''' </summary>
    Public Overrides Function IsSet() As Boolean
        If Me.txtData.Text.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ChkTxt() As Boolean

        Return Me.txtData.ChkTxt()

    End Function

    Public Overrides Sub HighlightAndFocus()
        Me.txtData.HighlightAndFocus()
    End Sub
    Public Overrides Sub ClearHighlight()
        Me.txtData.ClearHighlight()
    End Sub

    Private Sub lblFixed_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFixed.Resize
        ' The text box is kept 2 pixels to the right of the label, so it follows the label as the
        ' prefix text changes its width.
        Me.txtData.Location = New Point(Me.lblFixed.Width + 2, 0)

    End Sub

    Private Sub txtData_RightClick(ByVal v_oSender As TComTxtDef, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtData.RightClick
        Me.m_mnuNmText.ShowMenu(v_oSender, e.X, e.Y)
    End Sub

    Private Sub lblFixed_RightClick(ByVal v_oSender As TComCtrlDef, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblFixed.RightClick
        Me.m_mnuNmText.ShowMenu(v_oSender, e.X, e.Y)
    End Sub

    Private Sub m_mnuNmText_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuNmText.AddedMenuClick
        ' メインコントロールへ伝達（メニュークリック）
        CMainCtrl.SelectMdlInMdlMgr(Me.Text)

    End Sub

    ''' <summary>
    ''' Copy and search both use the joined Text, not just the editable part. Other menu keys are
    ''' ignored.
    ''' </summary>
    Private Sub m_mnuNmText_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuNmText.MenuClick
        ' メインコントロールへ伝達（メニュークリック）
        Select Case v_eMenuKey
            Case CComMnu.EMenu.COPY
                Util.CCommon.CopyToClipBoard(Me.Text)
            Case CComMnu.EMenu.SEARCH
                CMainCtrl.SearchString(Me.Text)
        End Select
    End Sub

#End Region

#Region "コンストラクタ・デストラクタ"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        With Me.m_mnuNmText
            .HasEdit = False
            .HasDelete = False
            .HasCopyPaste = True
            ' Copy/paste is turned on as a pair, and then paste alone is switched off, leaving
            ' copy as the only clipboard item.
            Me.m_mnuNmText(CComMnu.EMenu.PASTE) = False
            .HasSearch = True

            Call Me.m_mnuNmText.AddMenu("", CComFrmWordRes.Inst.VIEW_IN_MDLMGR(), MNU_VIEW_MDLMGR)

        End With

        '   コンテキストメニューはすでに設定してある
        Me.txtData.SetContextMenu(New ContextMenuStrip)

    End Sub

#End Region


End Class
