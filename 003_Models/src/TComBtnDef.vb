''' <summary>
''' Common button. The kind names what the button does; its caption comes from the word resources
''' where they hold one, and a click is relayed as BtnClick with this control as the sender.
''' </summary>
Public Class TComBtnDef

    '*******************************************************************************
    '
    '   Enum
    '
    '*******************************************************************************
    Public Enum EBtnKind As Integer
        BTN_NEW
        BTN_EDIT
        BTN_COPY
        BTN_DELETE
        BTN_ADD
        BTN_ADD_AS
        BTN_UPDATE
        BTN_OK
        BTN_SEARCH
        BTN_REPLACE
        BTN_SET
        BTN_VIEW
        BTN_CLOSE
        BTN_FILE
        BTN_HELP
        BTN_INSERT
        BTN_MAX
        BTN_MIN
        BTN_RETRACT
    End Enum

    Public Enum EBtnSize As Integer
        SIZE_S
        SIZE_M
        SIZE_SS
    End Enum

    '*******************************************************************************
    '
    '   Field
    '
    '*******************************************************************************
    Private m_eBtnKind As EBtnKind = EBtnKind.BTN_OK
    Private m_eBtnSize As EBtnSize = EBtnSize.SIZE_M

    ''' <summary>
    ''' Image of the small buttons: a blank placeholder, as no image files ship with the project.
    ''' </summary>
    Private Shared ms_imgBlank As Image = New Bitmap(16, 16)

    '*******************************************************************************
    '
    '   Event
    '
    '*******************************************************************************
    Public Event BtnClick(ByVal sender As Object)

    '*******************************************************************************
    '
    '   Property
    '
    '*******************************************************************************
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return btnBase.Text
        End Get
        Set(ByVal value As String)
            btnBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The value of a button is its caption.
    ''' </summary>
    Public Overrides Property Val() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property BtnKind() As EBtnKind
        Get
            Return m_eBtnKind
        End Get
        Set(ByVal value As EBtnKind)
            m_eBtnKind = value
            ' Until the control is created the designer's caption is set after the kind, so the
            ' resource caption is applied on Load; a later change applies it at once.
            If Me.Created Then
                pSetCaption()
            End If
        End Set
    End Property

    Public Property BtnSize() As EBtnSize
        Get
            Return m_eBtnSize
        End Get
        Set(ByVal value As EBtnSize)
            m_eBtnSize = value
            If m_eBtnSize = EBtnSize.SIZE_M Then
                btnBase.Image = Nothing
            Else
                btnBase.Image = ms_imgBlank
            End If
        End Set
    End Property

    '*******************************************************************************
    '
    '   Method
    '
    '*******************************************************************************
    ''' <summary>
    ''' Sets the standard size of the button's BtnSize: 60x24 (M), 42x24 (S), 28x20 (SS).
    ''' </summary>
    Public Sub AjustSize()
        Select Case m_eBtnSize
            Case EBtnSize.SIZE_M
                Me.Size = New Size(60, 24)
            Case EBtnSize.SIZE_S
                Me.Size = New Size(42, 24)
            Case EBtnSize.SIZE_SS
                Me.Size = New Size(28, 20)
        End Select
    End Sub

    ''' <summary>
    ''' Kinds whose word the resources hold get it as caption; the others keep the text they were
    ''' given.
    ''' </summary>
    Private Sub pSetCaption()
        Dim sCaption As String = ""
        With CComWordRes.Inst
            Select Case m_eBtnKind
                Case EBtnKind.BTN_NEW
                    sCaption = .CREATE_NEW()
                Case EBtnKind.BTN_EDIT
                    sCaption = .EDIT()
                Case EBtnKind.BTN_COPY
                    sCaption = .COPY()
                Case EBtnKind.BTN_DELETE
                    sCaption = .DELETE()
                Case EBtnKind.BTN_ADD
                    sCaption = .ADD()
                Case EBtnKind.BTN_SEARCH
                    sCaption = .SEARCH()
                Case EBtnKind.BTN_REPLACE
                    sCaption = .REPLACE()
                Case EBtnKind.BTN_INSERT
                    sCaption = .BTN_INSERT()
            End Select
        End With
        If sCaption.Length > 0 Then
            Me.Text = sCaption
        End If
    End Sub

    Private Sub TComBtnDef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pSetCaption()
    End Sub

    Private Sub btnBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBase.Click
        RaiseEvent BtnClick(Me)
    End Sub

End Class
