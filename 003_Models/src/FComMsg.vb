Imports Models.Misc
Imports Util
Imports System.Windows.Forms

''' <summary>
''' Dialog shown after an output run. The caller sets IsFile, ViewFolder, ViewKeepCheck, KeepCheck
''' and OutputDir before showing it, then reads Done, ViewFolder and KeepCheck after it closes.
''' </summary>
Public Class FComMsg
    Inherits FBase

    '=========================================================================
    '   class variable.
    '=========================================================================
    Private m_sMsgTitle As String = ""
    ''' <summary>
    ''' Always ends in a backslash when set through OutputDir; stays "" until then.
    ''' </summary>
    Private m_sOutputDir As String = ""
    Private m_bViewFolder As Boolean = False
    Private m_bViewKeepCheck As Boolean = False
    Private m_bKeepCheck As Boolean = False
    Private m_bIsFile As Boolean = False
    Private m_bDone As Boolean = False

    '=========================================================================
    '   property.
    '=========================================================================
    ''' <summary>get whether click OK.</summary>
    ''' <value>
    '''     True: If click OK.
    ''' </value>
    Public ReadOnly Property Done() As Boolean
        Get
            ' True only after OK was clicked since the last pInitForm. Closing the form any other
            ' way leaves it False.
            Return m_bDone
        End Get
    End Property
    ''' <summary>get, set whether display output folder.</summary>
    ''' <value>
    '''     True: to display output folder.
    ''' </value>
    Public Property ViewFolder() As Boolean
        Set(ByVal value As Boolean)
            m_bViewFolder = value
        End Set
        Get
            Return m_bViewFolder
        End Get
    End Property
    ''' <summary>get, set whether output operation output the target file.</summary>
    ''' <value>
    '''     True: output operation output the target file.
    ''' </value>
    Public Property IsFile() As Boolean
        Set(ByVal value As Boolean)
            m_bIsFile = value
        End Set
        Get
            Return m_bIsFile
        End Get
    End Property
    ''' <summary>get, set whether display keep check state.</summary>
    ''' <value>
    '''     True: to display keep check state.
    ''' </value>
    Public Property ViewKeepCheck() As Boolean
        Set(ByVal value As Boolean)
            m_bViewKeepCheck = value
        End Set
        Get
            Return m_bViewKeepCheck
        End Get
    End Property
    ''' <summary>get, set keep check state.</summary>
    ''' <value>
    '''     True: to keep check state.
    ''' </value>
    Public Property KeepCheck() As Boolean
        Set(ByVal value As Boolean)
            m_bKeepCheck = value
        End Set
        Get
            Return m_bKeepCheck
        End Get
    End Property

    ''' <summary>get, set message.</summary>
    ''' <value>
    '''     Message value.
    ''' </value>
    Public Property MsgTitle() As String
        Set(ByVal value As String)
            ' The text is held by the label, so the getter returns whatever the label currently
            ' shows.
            lblTitle.Text = value
        End Set
        Get
            Return lblTitle.Text
        End Get
    End Property

    ''' <summary>get, set output folder.</summary>
    ''' <remarks>
    '''     If the path don't end backslash, add backslash.
    ''' </remarks>
    ''' <value>
    '''     Output folder.
    ''' </value>
    Public Property OutputDir() As String
        Set(ByVal value As String)
            ' value must not be Nothing, because EndsWith is called on it. "C:\out" is stored as
            ' "C:\out\"; "C:\out\" is stored unchanged.
            If Not value.EndsWith("\") Then
                m_sOutputDir = value & "\"
            Else
                m_sOutputDir = value
            End If
        End Set
        Get
            Return m_sOutputDir
        End Get
    End Property

    '=========================================================================
    '   method.
    '=========================================================================
    ''' <summary>load resource.</summary>
    ''' <remarks>
    '''     load the resource.
    ''' </remarks>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        ' IsFile must be set before resources load, or the checkbox gets the folder wording.
        If m_bIsFile Then
            chkView.Text = CComMsgRes.DISPLAY_OUTPUT_FILE
        Else
            chkView.Text = CComMsgRes.DISPLAY_OUTPUT_DIR
        End If
        chkKeep.Text = CComMsgRes.KEEP_CHECK_STATE
        Me.Text = ""
    End Sub

    ''' <summary>init form.</summary>
    ''' <remarks>
    '''     initial form like variable.
    ''' </remarks>
    Protected Overrides Sub pInitForm()
        MyBase.pInitForm()
        ' The properties are copied into the controls once, here. Setting them after
        ' initialisation does not update the checkboxes.
        chkKeep.Visible = Me.ViewKeepCheck
        chkView.Checked = Me.ViewFolder
        chkKeep.Checked = Me.KeepCheck
        ' Reset so that a reused dialog does not report an earlier OK.
        m_bDone = False
    End Sub

    ''' <summary>button click event.</summary>
    ''' <remarks>
    '''     set the variable and close the form.
    ''' </remarks>
    Private Sub btnOk_BtnClick(ByVal sender As Object) Handles btnOk.BtnClick
        ' Checkbox states are copied back only on OK. On any other close, ViewFolder and KeepCheck
        ' keep the values the caller set.
        m_bViewFolder = chkView.Checked
        m_bKeepCheck = chkKeep.Checked
        m_bDone = True
        Close()
    End Sub

End Class
