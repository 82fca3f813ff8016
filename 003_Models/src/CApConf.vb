' Holds the application-wide settings: recent project paths, a font per display target, tab column
' count, default arrow shape, free key/value properties, per-form sizes and logic-expression
' colours. LoadConf reads them from an XML file in the user local folder, with the file name taken
' from CMainFileRes, and then calls ReflectInfo to push the arrow shape into the line model.
' StoreConf writes them back to the same path, which LoadConf sets, so LoadConf has to run first.
' Fonts sit in a list ordered by EFontTarget and are read back by position. Logic-expression
' colours come from the constructor and are neither loaded nor stored.
Imports Util
Imports BoxView.CElmLine.ECurveMode

''' <summary>Approach main system configuration holder</summary>
Public Class CApConf
    '**********************************************************
    ' Constant
    '**********************************************************
    Private Const NUMBER_OF_PAST_FILE As Integer = 5

    '**********************************************************
    ' Variable
    '**********************************************************
    Private m_oDefFont As New Font("MS Gothic", 9.0F)
    ''' <summary>
    ''' Recent project paths, newest first. They are added without keys, so they are read by index.
    ''' </summary>
    Private m_lstPastPrjInfo As New CList
    Private m_bDispOutFolder As Boolean = False
    Private m_eTabClmCnt As ETabClmCnt = ETabClmCnt.CLM_4
    ''' <summary>
    ''' One font per EFontTarget, added in enum order by pLoadDefFont and keyed by the numeric enum
    ''' value as text. The Font property reads entries by position.
    ''' </summary>
    Private m_lstFont As New CList
    ''' <summary>
    ''' Zero is the first ECurveMode value. StoreConf leaves it out of the file, so LoadConf keeps
    ''' this default when the node is absent.
    ''' </summary>
    Private m_eArwDefShape As BoxView.CElmLine.ECurveMode = 0
    Private m_sApEnvPath As String = ""
    Private m_sLogMgrPath As String = ""
    Private m_lstFormSize As New CList

    ''' <summary>
    ''' Free string settings, read and written through this class's default Val property and stored
    ''' under the PROP group.
    ''' </summary>
    Private m_oProperty As New CProperty
    ''' <summary>
    ''' Keyed by the ELogicExpColor member name. The constructor fills it through
    ''' pSetDefaultLogicColor.
    ''' </summary>
    Private m_lstLogicExpColorList As New CList
    Private m_lstHwElmKindImgList As New CList
    ''' <summary>
    ''' LoadConf sets this to the first past project, and AddPastPrjPath sets it to the path just
    ''' added.
    ''' </summary>
    Private m_sLastPrjPath As String = ""

    '**********************************************************
    ' Property, Variables
    '**********************************************************
    Private Class CProperty
        Public MdlKey As String = ""
        Public FormSize As Size
        ''' <summary>
        ''' Key-to-value pairs in insertion order. SetInfoToXmlNode writes them in that order.
        ''' </summary>
        Private m_lstList As New CList

        ''' <summary>
        ''' The setter updates an existing key or adds a new one. The getter returns whatever the
        ''' list gives for the key, and the outer Val turns Nothing into an empty string.
        ''' </summary>
        Default Public Property Val(ByVal v_sKey As String) As String
            Get
                Return m_lstList.Item(v_sKey)
            End Get
            Set(ByVal value As String)
                With m_lstList
                    If .Contains(v_sKey) Then
                        .Item(v_sKey) = value
                    Else
                        .Add(value, v_sKey)
                    End If
                End With
            End Set
        End Property

        ''' <summary>
        ''' Each child node's name becomes a key and its value the value. Existing keys are
        ''' overwritten, and keys missing from the XML keep their current values.
        ''' </summary>
        Public Sub GetXmlInfo(ByVal v_ndGroup As CXml.NodeTree)
            Dim ndProp As CXml.NodeData
            For Each ndProp In v_ndGroup.ChildNodes
                Me.Val(ndProp.Nm) = ndProp.Val
            Next
        End Sub

        ''' <summary>
        ''' Writes each pair as a data node named by its key, which is the shape GetXmlInfo reads
        ''' back.
        ''' </summary>
        Public Sub SetInfoToXmlNode(ByVal v_ndGroup As CXml.NodeGroup)
            Dim sNm, sVal As String
            With m_lstList
                For i As Integer = 0 To .Count - 1
                    sNm = .Key(i)
                    sVal = .Item(i)
                    v_ndGroup.AddData(sNm, sVal)
                Next
            End With
        End Sub
    End Class

    ''' <summary>
    ''' The saved size of one form, held in m_lstFormSize under the same key as MdlKey.
    ''' </summary>
    Private Class CFormSize
        Public MdlKey As String = ""
        Public FormSize As Size

        ''' <summary>
        ''' Reads the KEY, WIDTH and HEIGHT children. The width and height strings are converted
        ''' implicitly to integers.
        ''' </summary>
        Public Sub GetXmlInfo(ByVal v_ndGroup As CXml.NodeTree)
            With v_ndGroup
                MdlKey = .GetChildVal("KEY")
                FormSize.Width = .GetChildVal("WIDTH")
                FormSize.Height = .GetChildVal("HEIGHT")
            End With
        End Sub

        Public Sub SetInfoToXmlNode(ByVal v_ndGroup As CXml.NodeGroup)
            With v_ndGroup
                .AddData("KEY", MdlKey)
                .AddData("WIDTH", FormSize.Width)
                .AddData("HEIGHT", FormSize.Height)
            End With
        End Sub
    End Class

    '''<summary>Logic Expression Color Kind</summary>
    Public Enum ELogicExpColor

        '''<summary>１条件単位</summary>
        COND_UNIT

        '''<summary>１条件単位Else有り</summary>
        COND_WITH_ELSE_UNIT

        '''<summary>複数条件処理単位</summary>
        MULTI_COND_UNIT

        '''<summary>22.Case集合</summary>
        CASE_UNIT

        '''<summary>ループ単位</summary>
        LOOP_UNIT

        '''<summary>一定回数ループ単位</summary>
        COUNT_LOOP_UNIT

        '''<summary>真偽論理式</summary>
        TRUTH_LOGIC

        '''<summary>状態論理式</summary>
        STATE_LOGIC

        '''<summary>要素論理式</summary>
        ELEMENT_LOGIC

        '''<summary>宣言部</summary>
        CODE_DEF

        '''<summary>条件処理部</summary>
        CODE_COND

        '''<summary>設定処理部</summary>
        CODE_SETTING

        '''<summary>論理条件(AND)</summary>
        LOGICAL_COND_AND

        '''<summary>論理条件(OR)</summary>
        LOGICAL_COND_OR

        '''<summary>条件(T)</summary>
        COND_T

        '''<summary>条件(F)</summary>
        COND_F

        '''<summary>ヘッダー条件部</summary>
        HDR_COND

        '''<summary>ヘッダー設定部</summary>
        HDR_SETTING

        '''<summary>ヘッダー処理部</summary>
        HDR_PROC

    End Enum

    Public Enum EFontTarget
        TXT_FIXED
        TXT_FREE
        TXT_CODE
        CHRT_DFD_BOX
        CHRT_DFD_LINE
        CHRT_STATE_STATE
        CHRT_STATE_TRANS
        GRD_DEF
        GRD_TTBL
    End Enum

    Public Enum ETabClmCnt
        CLM_4
        CLM_8
        NO_EXCHANGE
    End Enum

    '''<summary>ログマネージャーパス</summary>
    Public ReadOnly Property LogMgrPath() As String
        Get
            Return m_sLogMgrPath
        End Get
    End Property

    Public Property LastPrjPath() As String
        Get
            Return m_sLastPrjPath
        End Get
        Set(ByVal Value As String)
            m_sLastPrjPath = Value
        End Set
    End Property

    Public ReadOnly Property PastPrjPathList() As CList
        Get
            Return m_lstPastPrjInfo
        End Get
    End Property

    ''' <summary>
    ''' Gives an empty string for an unknown key, so callers need no Nothing check.
    ''' </summary>
    Default Public Property Val(ByVal v_sKey As String) As String
        Get
            If m_oProperty.Val(v_sKey) Is Nothing Then
                Return ""
            Else
                Return m_oProperty.Val(v_sKey)
            End If
        End Get
        Set(ByVal value As String)
            m_oProperty.Val(v_sKey) = value
        End Set
    End Property

    ''' <param name="v_sKey">検索キー</param>
    ''' <param name="v_sDefault">該当キーなしの場合の戻り値</param>
    Public Function GetVal(ByVal v_sKey As String, ByVal v_sDefault As String) As String
        ' A stored empty value counts as missing. For example, a key saved as "" returns
        ' v_sDefault.
        If Me.Val(v_sKey).Length > 0 Then
            Return Me.Val(v_sKey)
        Else
            Return v_sDefault
        End If
    End Function

    Public Property DispOutFolder() As Boolean
        Get
            Return m_bDispOutFolder
        End Get
        Set(ByVal Value As Boolean)
            m_bDispOutFolder = Value
        End Set
    End Property

    Public Property TabClmCnt() As ETabClmCnt
        Get
            Return m_eTabClmCnt
        End Get
        Set(ByVal Value As ETabClmCnt)
            m_eTabClmCnt = Value
        End Set
    End Property

    Public ReadOnly Property FontList() As CList
        Get
            Return m_lstFont
        End Get
    End Property

    '''<param name="v_eTarget">フォント目標の種類</param>
    Public Property Font(ByVal v_eTarget As EFontTarget) As Font
        Get
            ' Looks up by position, CInt(target), not by key. This is correct only because
            ' pLoadDefFont adds exactly one entry per target in enum order; for example, GRD_DEF
            ' reads item 7.
            Dim oFont As Font = m_lstFont.Item(CInt(v_eTarget))
            If Not IsNothing(oFont) Then
                Return oFont
            Else
                Return m_oDefFont
            End If
        End Get
        Set(ByVal Value As Font)
            ' The setter also replaces by position, so the key stored with the entry stays the
            ' same.
            m_lstFont.Item(CInt(v_eTarget)) = Value
        End Set
    End Property
    Public ReadOnly Property DefFont() As Font
        Get
            Return m_oDefFont
        End Get
    End Property

    '''<summary>矢印の輪郭</summary>
    Public Property ArwDefShape() As BoxView.CElmLine.ECurveMode
        Get
            Return m_eArwDefShape
        End Get
        Set(ByVal Value As BoxView.CElmLine.ECurveMode)
            m_eArwDefShape = Value
        End Set
    End Property
    ''' <summary>論理式色リスト</summary>
    ''' <param name="v_eKind">論理式色種別</param>
    Public Property LogicExpColor(ByVal v_eKind As ELogicExpColor) As System.Drawing.Color
        Get
            With m_lstLogicExpColorList
                ' For a kind that was never set, the getter returns the default Color value. The
                ' constructor sets every kind.
                If .Contains(v_eKind.ToString) Then
                    Return .Item(v_eKind.ToString)
                End If
            End With

            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Color)
            With m_lstLogicExpColorList
                If .Contains(v_eKind.ToString) Then
                    .Item(v_eKind.ToString) = value
                Else
                    .Add(value, v_eKind.ToString())
                End If
            End With
        End Set
    End Property

    Public Function HasFormSize(ByVal v_sKey As String) As Boolean
        Return m_lstFormSize.Contains(v_sKey)
    End Function
    ''' <summary>
    ''' When the key is absent this returns an empty Size (0 by 0). Use HasFormSize to tell that
    ''' apart from a saved zero size.
    ''' </summary>
    Public Function GetFormSize(ByVal v_sKey As String) As Size
        If m_lstFormSize.Contains(v_sKey) Then
            Return DirectCast(m_lstFormSize.Item(v_sKey), CFormSize).FormSize
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Updates or adds an entry. A new entry is keyed by v_sKey and also carries it as MdlKey,
    ''' which StoreConf writes as KEY and LoadConf uses as the list key.
    ''' </summary>
    Public Sub SetFormSize(ByVal v_sKey As String, ByVal v_szSize As Size)
        If m_lstFormSize.Contains(v_sKey) Then
            DirectCast(m_lstFormSize.Item(v_sKey), CFormSize).FormSize = v_szSize
        Else
            Dim oFormSize As New CFormSize
            oFormSize.MdlKey = v_sKey
            oFormSize.FormSize = v_szSize
            m_lstFormSize.Add(oFormSize, v_sKey)
        End If
    End Sub

    '''<summary>ロードした情報を各オブジェクトに反映させる</summary>
    Public Sub ReflectInfo()
        ' Copies the loaded arrow shape into the shared default on Mdl.Pos.CLine. LoadConf calls
        ' this as its last step.
        Mdl.Pos.CLine.DefLineMode = m_eArwDefShape
    End Sub

    '''<summary>設定ファイルを読み込む</summary>
    Public Function LoadConf() As Boolean
        ' The config and log paths come from the resource instance. The log manager is set up from
        ' the application path before the config file is read.
        With CMainFileRes.Inst
            m_sApEnvPath = .APP_ENV_PATH
            m_sLogMgrPath = .APP_LOG_PATH
        End With

        CLogMgr.Init(CMainCtrl.GetWithAppPath(m_sLogMgrPath))
        Dim oXml As CXml.NodeTree
        oXml = New CXml().LoadData(CMainCtrl.GetWithUserLocalPath(m_sApEnvPath))

        'Past Project Paths
        m_lstPastPrjInfo.Clear()
        Dim xndPastPrj As CXml.NodeTree = oXml.GetChild("PAST_PRJ")
        If Not IsNothing(xndPastPrj) Then
            Dim nds As CList = xndPastPrj.ChildNodes
            For i As Integer = 0 To nds.Count - 1
                Dim nd As CXml.NodeData = CType(nds.Item(i), CXml.NodeData)
                ' Paths are added without keys, in file order. StoreConf writes them newest first,
                ' so item 0 is the most recent.
                m_lstPastPrjInfo.Add(nd.Val, Nothing)
            Next
            If nds.Count > 0 Then
                m_sLastPrjPath = m_lstPastPrjInfo.Item(0)
            End If
            nds = Nothing
        End If

        If oXml.ChildExists("DISP_OUT_FOLDER") Then
            ' The stored string is converted implicitly to Boolean.
            m_bDispOutFolder = oXml.GetChildVal("DISP_OUT_FOLDER")
        End If
        With oXml
            If .ChildExists("TAB_CLM_CNT") Then
                ' The value is stored as an integer and assigned back to the enum.
                m_eTabClmCnt = CInt(.GetChildVal("TAB_CLM_CNT"))
            End If

            ' The list is cleared so that pLoadDefFont's entries start at position 0. pLoadDefFont
            ' then adds one entry per target, falling back to the default font when none is saved.
            m_lstFont.Clear()
            pLoadDefFont(.GetChild("DEF_FONT"))

            If .ChildExists("ARW_DEF_SHAPE") Then
                m_eArwDefShape = CInt(.GetChildVal("ARW_DEF_SHAPE"))
            End If

            ' Saved properties are merged into the existing ones rather than replacing them.
            If .ChildExists("PROP") Then
                m_oProperty.GetXmlInfo(.GetChild("PROP"))
            End If

            m_lstFormSize.Clear()
            If .ChildExists("FORM_SIZE_LIST") Then
                Dim oAry As CXml.NodeArray
                oAry = .GetChild("FORM_SIZE_LIST")
                For Each oNdGrp As CXml.NodeGroup In oAry.ChildNodes
                    Dim oFS As New CFormSize
                    oFS.GetXmlInfo(oNdGrp)
                    ' Each form size is keyed by its KEY value, so GetFormSize and SetFormSize
                    ' find it by the same key.
                    m_lstFormSize.Add(oFS, oFS.MdlKey)
                Next
            End If

        End With

        Me.ReflectInfo()
        ' Always returns True. A failure while reading is not caught here.
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the whole settings tree from the fields and overwrites the file at the path set by
    ''' LoadConf. It returns the result of StoreDataAs.
    ''' </summary>
    Public Function StoreConf() As Boolean
        '要素の追加
        Dim xndRoot As New CXml.NodeGroup("ND")
        Dim xngDF As CXml.NodeGroup
        With xndRoot
            'Past Project Paths
            .AddStrListAsNodeAry(m_lstPastPrjInfo, "PAST_PRJ")
            .AddData("DISP_OUT_FOLDER", m_bDispOutFolder)

            '各種設定
            If m_eTabClmCnt <> 0 Then
                ' Zero (CLM_4) is left out. LoadConf then keeps the field's default, which is also
                ' CLM_4.
                .AddData("TAB_CLM_CNT", CInt(m_eTabClmCnt))
            End If
            If m_eArwDefShape <> 0 Then
                .AddData("ARW_DEF_SHAPE", CInt(m_eArwDefShape))
            End If

            Dim ndProp As CXml.NodeGroup = .AddGroup("PROP")
            m_oProperty.SetInfoToXmlNode(ndProp)

            ' One group per form, written with KEY, WIDTH and HEIGHT, in the shape LoadConf reads
            ' back.
            Dim xnaFSA As CXml.NodeArray = .AddArray("FORM_SIZE_LIST", "KEY", CXml.NodeArray.AryDtKind.GroupAry)
            For Each oFS As CFormSize In m_lstFormSize
                Dim xndFS As CXml.NodeGroup = xnaFSA.AddGroup
                oFS.SetInfoToXmlNode(xndFS)
            Next

        End With

        '規定フォントに登録
        xngDF = xndRoot.AddGroup("DEF_FONT")
        ' Only fonts that differ from the default are written. Each group is named after the enum
        ' member, matching the lookup in pLoadDefFontSub. The numeric list key is turned back into
        ' the enum with CInt.
        With m_lstFont
            For i As Integer = 0 To .Count - 1
                Dim oFont As Font = .Item(i)
                Dim eTg As EFontTarget = CInt(.Key(i))

                If CCommon.FontDiff(oFont, m_oDefFont) Then
                    Dim oDefFontGroup As CXml.NodeGroup = xngDF.AddGroup(eTg.ToString)
                    oDefFontGroup.AddData("NM", oFont.Name)
                    oDefFontGroup.AddData("SIZE", oFont.Size)
                End If
            Next
        End With

        '資料化
        Dim oXml As New CXml
        oXml.RootNode = xndRoot
        Return oXml.StoreDataAs(CMainCtrl.GetWithUserLocalPath(m_sApEnvPath))
    End Function

    ''' <summary>
    ''' Removes every copy of the path, scanning backwards so removals do not skip entries, then
    ''' puts it first and trims one entry from the end. For example, [A,B,C,D,E] plus C gives
    ''' [C,A,B,D,E], and plus F gives [F,A,B,C,D] with E dropped.
    ''' </summary>
    Public Sub AddPastPrjPath(ByVal v_sPrjFilePath As String)
        With m_lstPastPrjInfo

            If .Count > 0 Then
                For i As Integer = CInt(.Count - 1) To 0 Step -1
                    If CStr(.Item(i)) = v_sPrjFilePath Then
                        .Remove(i)
                    End If
                Next
                .InsertFirst(v_sPrjFilePath, Nothing)

                If .Count > NUMBER_OF_PAST_FILE Then
                    .Remove(.Count - 1)
                End If
            Else
                ' An empty list just takes the path with no trimming.
                .Add(v_sPrjFilePath, Nothing)
            End If
        End With
        Me.LastPrjPath = v_sPrjFilePath


    End Sub

    ''' <summary>
    ''' Opens the options form as an MDI child of the main frame and passes it this instance to show
    ''' and edit.
    ''' </summary>
    Public Sub ViewEditForm()
        Dim frm As FApOption
        frm = New FApOption
        frm.MdiParent = CMainCtrl.MainFrm
        frm.ViewData(Me)
    End Sub

    ''' <summary>
    ''' The call order must follow EFontTarget, because the Font property looks entries up by
    ''' position. A new target needs a call here in its enum position. DEF_FONT holding a single
    ''' font reads back as an array (CXml), so it is taken as a NodeTree.
    ''' </summary>
    Private Sub pLoadDefFont(ByVal v_ndGrp As CXml.NodeTree)
        pLoadDefFontSub(v_ndGrp, EFontTarget.TXT_FIXED)
        pLoadDefFontSub(v_ndGrp, EFontTarget.TXT_FREE)
        pLoadDefFontSub(v_ndGrp, EFontTarget.TXT_CODE)
        pLoadDefFontSub(v_ndGrp, EFontTarget.CHRT_DFD_BOX)
        pLoadDefFontSub(v_ndGrp, EFontTarget.CHRT_DFD_LINE)
        pLoadDefFontSub(v_ndGrp, EFontTarget.CHRT_STATE_STATE)
        pLoadDefFontSub(v_ndGrp, EFontTarget.CHRT_STATE_TRANS)
        pLoadDefFontSub(v_ndGrp, EFontTarget.GRD_DEF)
        pLoadDefFontSub(v_ndGrp, EFontTarget.GRD_TTBL)
    End Sub

    Private Sub pLoadDefFontSub(ByVal v_ndGrp As CXml.NodeTree, ByVal v_eFontKey As EFontTarget)

        Dim oFont As Font = m_oDefFont
        If Not IsNothing(v_ndGrp) Then
            Dim ndFont As CXml.NodeGroup
            ' The group is named by the enum member name, so renaming a member loses its saved
            ' font. The children of an array have no keys, so the child is found by scanning (no
            ' target's name is part of another's).
            ndFont = CType(v_ndGrp, CXml.NodeTree).GetChildByPartialNm(v_eFontKey.ToString)
            If Not IsNothing(ndFont) Then
                With CType(ndFont, CXml.NodeTree)
                    ' NM is the font family name. SIZE is parsed with CSng into the point size.
                    oFont = New Font(.GetChildVal("NM"), _
                       CSng(.GetChildVal("SIZE")))
                End With
            End If
        End If
        ' The key is the enum value as text; for example, GRD_TTBL is stored under "8".
        m_lstFont.Add(oFont, CStr(CInt(v_eFontKey)))
    End Sub

    ''' <summary>
    ''' Gives each of the 19 ELogicExpColor members one default colour, either parsed from a hex
    ''' string by CCommon.GetColor or taken from a named Color.
    ''' </summary>
    Private Sub pSetDefaultLogicColor()
        LogicExpColor(ELogicExpColor.COND_UNIT) = CCommon.GetColor("FFFA65")
        LogicExpColor(ELogicExpColor.COND_WITH_ELSE_UNIT) = CCommon.GetColor("FFF065")
        LogicExpColor(ELogicExpColor.MULTI_COND_UNIT) = CCommon.GetColor("fed568")
        LogicExpColor(ELogicExpColor.CASE_UNIT) = CCommon.GetColor("f9c39f")
        LogicExpColor(ELogicExpColor.LOOP_UNIT) = CCommon.GetColor("AFEEEE")
        LogicExpColor(ELogicExpColor.COUNT_LOOP_UNIT) = CCommon.GetColor("8be7d5")
        LogicExpColor(ELogicExpColor.TRUTH_LOGIC) = CCommon.GetColor("dbdade")
        LogicExpColor(ELogicExpColor.STATE_LOGIC) = CCommon.GetColor("fdfcfe")
        LogicExpColor(ELogicExpColor.ELEMENT_LOGIC) = Color.White
        LogicExpColor(ELogicExpColor.CODE_DEF) = Color.White
        LogicExpColor(ELogicExpColor.CODE_COND) = CCommon.GetColor("fff462")
        LogicExpColor(ELogicExpColor.CODE_SETTING) = CCommon.GetColor("bee0ce")
        LogicExpColor(ELogicExpColor.LOGICAL_COND_AND) = CCommon.GetColor("ffb76a")
        LogicExpColor(ELogicExpColor.LOGICAL_COND_OR) = CCommon.GetColor("a4dd84")
        LogicExpColor(ELogicExpColor.COND_T) = CCommon.GetColor("88bfbf")
        LogicExpColor(ELogicExpColor.COND_F) = CCommon.GetColor("f3981d")
        LogicExpColor(ELogicExpColor.HDR_COND) = CCommon.GetColor("ffe065")
        LogicExpColor(ELogicExpColor.HDR_SETTING) = CCommon.GetColor("a3d6cc")
        LogicExpColor(ELogicExpColor.HDR_PROC) = Color.LightSteelBlue
    End Sub

    ''' <summary>
    ''' Only colours are set here. The other settings keep their field defaults until LoadConf runs.
    ''' </summary>
    Public Sub New()
        pSetDefaultLogicColor()
    End Sub

End Class
