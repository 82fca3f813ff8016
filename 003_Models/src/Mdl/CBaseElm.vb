' CBaseElm is the abstract base for model elements. It holds a key, name, description, note,
' deletable and invalid flags and an optional reference to another element, and subclasses supply
' cloning, edit forms and link resolution. Editing follows a round trip: CloneForEdit makes a copy
' linked both ways to the original, the edit form works on that copy, and UpdateOprt copies the
' result back through ReverseCopy. SetInfoToNode and GetInfoByNode write and read the common items
' as XML nodes, but reading stores only the referenced key text and leaves the object link unset.
' Search and replace helpers count matching fields in the name, description and note and feed them
' to an info list.
Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports BoxView
Imports Util

Namespace Mdl
Public MustInherit Class CBaseElm

    '****************************************************************************
    ' モデル要素
    '****************************************************************************

#Region "Define"
    ''' <summary>
    ''' Selects how pMdlEqualChk compares two elements: OBJ by reference identity, KEY by Key, NM by
    ''' Nm and CONTS by the HasDiff contents check.
    ''' </summary>
    Friend Enum EEqaulChkMode
        OBJ
        KEY
        NM
        CONTS
    End Enum
#End Region


#Region "Member"

    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Com.Data.Rec")

    Private m_sKey As String = ""
    Private m_sNm As String = ""
    ''' <summary>
    ''' An empty description means "use the name": the Dscn getter fills this field with Nm the
    ''' first time it is read while empty.
    ''' </summary>
    Private m_sDscn As String = ""
    Private m_sNote As String = ""

    ''' <summary>
    ''' Defaults to True, and SetInfoToNode writes IS_DELETABLE only when it is False.
    ''' </summary>
    Private m_bIsDeletable As Boolean = True
    ''' <summary>
    ''' Defaults to False, and SetInfoToNode writes IS_INVALID only when it is True.
    ''' </summary>
    Private m_bIsInvalid As Boolean = False
    ''' <summary>
    ''' Copy and SynchronusModel pass this reference on unchanged, so an original and its clones
    ''' point at the same referenced element; XML stores it as the referenced element's key.
    ''' </summary>
    Private m_mdlRefLink As CBaseElm = Nothing
    Protected m_sMdlDscn As String = ""

    ''' <summary>
    ''' Holds pending link keys keyed by section name; pAddKeyFromXml adds entries and pGetLinkKey
    ''' removes each one as it reads it.
    ''' </summary>
    Private m_lstKeyList As CList = New CList

    ''' <summary>
    ''' Receives the REF_LINK_KEY text in GetInfoByNode, which fills this field and never
    ''' m_mdlRefLink.
    ''' </summary>
    Private m_sRefLinkKey As String = ""


    ''' <summary>
    ''' Declared WithEvents so the UpdateDone and FormClosed handlers below are attached to
    ''' whichever form is assigned; Nothing means the element is not being edited.
    ''' </summary>
    Private WithEvents m_frmEdit As FBaseEdit = Nothing


    ''' <summary>
    ''' CloneForEdit sets this on the original to point to its edit copy, while m_mdlOrigLink on the
    ''' copy points back to the original.
    ''' </summary>
    Private m_mdlCloneLink As CBaseElm = Nothing
    Private m_mdlOrigLink As CBaseElm = Nothing

    Private m_bDeleting As Boolean = False
    Private m_bCutting As Boolean = False
    Private m_bWorkFlg As Boolean = False
    ''' <summary>
    ''' True only while ReverseCopy runs, so a Copy override can read ReverseCopyFlg to tell a
    ''' copy-back from a normal clone.
    ''' </summary>
    Private m_bReverseCopy As Boolean = False

    ''' <summary>
    ''' The name and description held before the most recent Nm or Dscn assignment, exposed through
    ''' BefNm and BefDscn.
    ''' </summary>
    Private m_sBefNm As String = ""
    Private m_sBefDscn As String = ""


    Private m_oWorkRef As Object = Nothing

#End Region

#Region "Property"

    Public Overridable Property Key() As String
        Get
            Return m_sKey
        End Get
        Set(Byval v_sKey As String)
            m_sKey = v_sKey
        End Set
    End Property


    Public Overridable Property Nm() As String
        Get
            Return m_sNm
        End Get
        Set(ByVal v_sNm As String)
            ' Each assignment overwrites the remembered value, so after setting "A", then "B",
            ' then "C", BefNm returns "B".
            m_sBefNm = m_sNm
            m_sNm = v_sNm
        End Set
    End Property

    Public Overridable Property Dscn() As String
        Get
            ' The fill is stored, so later Nm changes do not flow into the description. Example:
            ' with Nm "abc" and no description, the first read returns "abc" and m_sDscn becomes
            ' "abc". Code that reads m_sDscn directly, such as HasDiff and SetInfoToNode, sees the
            ' filled value only after this getter has run once.
            If m_sDscn.Length = 0 Then
                m_sDscn = Nm
            End If
            Return m_sDscn
        End Get
        Set(ByVal v_sDscn As String)
            m_sBefDscn = m_sDscn
            m_sDscn = v_sDscn
        End Set
    End Property

    Public Overridable Property Note() As String
        Get
            Return m_sNote
        End Get
        Set(ByVal v_sNote As String)
            m_sNote = v_sNote
        End Set
    End Property

    Public Overridable ReadOnly Property Title() As String
        Get
            ' Because Dscn already falls back to Nm, the inner Else is reached only when both the
            ' name and the description are empty.
            If CMainCtrl.TitleByDscn Then
                If Dscn.Length > 0 Then
                    Return Dscn
                Else
                    Return Nm
                End If
            Else
                Return Nm
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property DefTitle() As String
        Get
            Return Title
        End Get
    End Property

    Public ReadOnly Property BefNm() As String
        Get
            ' Falls back to the current name when no earlier non-empty name was recorded.
            If (m_sBefNm.Length > 0) Then
                Return m_sBefNm
            Else
                Return m_sNm
            End If
        End Get
    End Property
    Public ReadOnly Property BefDscn() As String
        Get
            ' Returns the raw field and not the Dscn getter, so the result can be empty when no
            ' description was ever set.
            If (m_sBefDscn.Length > 0) Then
                Return m_sBefDscn
            Else
                Return m_sDscn
            End If
        End Get
    End Property


    Public Property IsDeletable() As Boolean
        Get
            Return m_bIsDeletable
        End Get
        Set(ByVal v_bIsDeletable As Boolean)
            m_bIsDeletable = v_bIsDeletable
        End Set
    End Property
    Public Property IsInvalid() As Boolean
        Get
            Return m_bIsInvalid
        End Get
        Set(ByVal v_bIsInvalid As Boolean)
            m_bIsInvalid = v_bIsInvalid
        End Set
    End Property
    Public Property WorkRef() As Object
        Get
            Return m_oWorkRef
        End Get
        Set(ByVal v_oWorkRef As Object)
            m_oWorkRef = v_oWorkRef
        End Set
    End Property

    Public Overridable ReadOnly Property MdlDscn() As String
        Get
            Return m_sMdlDscn
        End Get
    End Property


    Public Property CloneLink() As CBaseElm
        Get
            Return m_mdlCloneLink
        End Get
        Set(ByVal v_mdlCloneLink As CBaseElm)
            m_mdlCloneLink = v_mdlCloneLink
        End Set
    End Property

    Public Property CloneOrigLink() As CBaseElm
        Get
            Return m_mdlOrigLink
        End Get
        Set(ByVal v_mdlCloneLink As CBaseElm)
            m_mdlOrigLink = v_mdlCloneLink
        End Set
    End Property

    Public Property Deleting() As Boolean
        Get
            Return m_bDeleting
        End Get
        Set(ByVal v_bDeleting As Boolean)
            m_bDeleting = v_bDeleting
        End Set
    End Property
    Public Property Cutting() As Boolean
        Get
            Return m_bCutting
        End Get
        Set(ByVal v_bCutting As Boolean)
            m_bCutting = v_bCutting
        End Set
    End Property

    Public ReadOnly Property ReverseCopyFlg() As Boolean
        Get
            Return m_bReverseCopy
        End Get
    End Property

    Public Property WorkFlg() As Boolean
        Get
            Return m_bWorkFlg
        End Get
        Set(ByVal v_bWorkFlg As Boolean)
            m_bWorkFlg = v_bWorkFlg
        End Set
    End Property

    ''' <summary>
    ''' Base defaults for a plain element; subclasses override these to describe themselves.
    ''' </summary>
    Public Overridable ReadOnly Property IsGrpChild() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property IsRecElm() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property FullNm() As String
        Get
            Return Nm
        End Get
    End Property

#End Region


#Region " プロパティ "
    Public Property EditingForm() As FBaseEdit
        Set(ByVal value As FBaseEdit)
            m_frmEdit = value
        End Set
        Get
            Return m_frmEdit
        End Get
    End Property
    ''' <summary>
    ''' The setter discards the value and the getter returns Nothing until a subclass overrides it.
    ''' </summary>
    Public Overridable Property IconImage() As Drawing.Icon
        Set(ByVal value As Drawing.Icon)
        End Set
        Get
            Return Nothing
        End Get
    End Property
    Public Overridable ReadOnly Property IconImageKey() As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' When True, MakeSearchInfoList and ReplaceMdlInfo skip the name and description and work only
    ''' on the note.
    ''' </summary>
    Public Overridable ReadOnly Property TitleIsInvalid() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region " 参照リンク "
    Friend Property pRefLink() As Models.Mdl.CBaseElm
        Set(ByVal value As Models.Mdl.CBaseElm)
            m_mdlRefLink = value
        End Set
        Get
            Return m_mdlRefLink
        End Get
    End Property
    ''' <summary>
    ''' Counts only an object link; a key read from XML into m_sRefLinkKey does not make this True.
    ''' </summary>
    Public Function HasRefLink() As Boolean
        If IsNothing(pRefLink) Then
            Return False
        End If
        Return True

    End Function

    Protected Property pRefLinkKey() As String
        Set(ByVal value As String)
            m_sRefLinkKey = value
        End Set
        Get
            Return m_sRefLinkKey
        End Get
    End Property

#End Region

#Region " 情報編集用"
    ''' <summary>
    ''' Depends on the FormClosed handler setting m_frmEdit back to Nothing when the form closes.
    ''' </summary>
    Public Function IsEditing() As Boolean
        If IsNothing(m_frmEdit) Then
            Return False
        End If
        Return True
    End Function
    Public Function IsEditingElm(ByVal v_elmData As CBaseElm) As Boolean
        If Not IsEditing() Then
            Return False
        End If
        ' True only when a form is open and its DataInfo is Equal to the given element.
        If m_frmEdit.DataInfo.Equals(v_elmData) Then
            Return True
        End If
        Return False
    End Function
    Public Overridable Function GetElmInMdlMgrForm() As CBaseElm
        Return Me
    End Function
    ''' <summary>
    ''' Closes without the form's own check; when the form closes, the FormClosed handler clears
    ''' m_frmEdit.
    ''' </summary>
    Public Sub AbortEdit()
        If IsEditing() Then
            m_frmEdit.CloseWithoutChk()
        End If
    End Sub

#End Region



#Region "Abstract Method"

    ''' <summary>
    ''' Each subclass returns a new instance of its own type, which Clone then fills through Copy.
    ''' </summary>
    Protected MustOverride Function pCreateClone() As CBaseElm

    Public MustOverride Function CreateEditForm() As FBaseEdit

    Public MustOverride Sub SetMdlLink()

#End Region


#Region "Method"

#Region "Operation"
    ''' <summary>
    ''' The steps must run in order: create the instance, then let the Copy override fill it. The
    ''' base Copy does not copy Key, so the clone keeps whatever key pCreateClone gave it.
    ''' </summary>
    Public Function Clone() As CBaseElm
        Dim cloneData As CBaseElm = Me.pCreateClone()
        Me.Copy(cloneData)
        Return cloneData
    End Function

    ''' <summary>
    ''' Links both directions: this element's CloneLink points to the copy and the copy's
    ''' CloneOrigLink points back here. GetCloneLink and SetCloneDataLink overrides use these links
    ''' to map references between the two sets.
    ''' </summary>
    Public Function CloneForEdit() As CBaseElm
        Dim cloneData As CBaseElm = Me.Clone()
        CloneLink = cloneData
        cloneData.CloneOrigLink = Me
        Return cloneData
    End Function

    ''' <summary>
    ''' Clears the links only on the new copy, so this element's CloneLink still points to it.
    ''' </summary>
    Public Overridable Function CloneForNewRecord() As CBaseElm
        Dim cloneData As CBaseElm = CloneForEdit()
        cloneData.ClrCloneLink()
        Return cloneData
    End Function

    ''' <summary>
    ''' Nm and Dscn go through the target's setters, so the target records its old values in BefNm
    ''' and BefDscn. Reading Me.Dscn also fills an empty source description with the name first.
    ''' Key, clone links, edit form, WorkRef and the work flags are not copied.
    ''' </summary>
    Public Overridable Sub Copy(ByVal v_mdlData As CBaseElm)
        v_mdlData.Nm = Me.Nm
        v_mdlData.Dscn = Me.Dscn
        v_mdlData.m_sNote = Me.m_sNote

        v_mdlData.m_bIsDeletable = Me.m_bIsDeletable
        v_mdlData.m_bIsInvalid = Me.m_bIsInvalid
        v_mdlData.m_mdlRefLink = Me.m_mdlRefLink
    End Sub

    ''' <summary>
    ''' Copies from the clone back into this element through the clone's Copy override, so subclass
    ''' fields are included. The flag is set on the clone only for the duration of the call.
    ''' </summary>
    Public Sub ReverseCopy(ByVal v_mdlClone As CBaseElm)
        v_mdlClone.m_bReverseCopy = True
        v_mdlClone.Copy(Me)
        v_mdlClone.m_bReverseCopy = False
    End Sub
    ''' <summary>
    ''' Unlike Copy, this transfers only the two flags and the reference link and leaves the name,
    ''' description and note alone.
    ''' </summary>
    Public Overridable Sub SynchronusModel(ByVal v_recTargetData As CBaseElm)
        v_recTargetData.m_bIsDeletable = Me.m_bIsDeletable
        v_recTargetData.m_bIsInvalid = Me.m_bIsInvalid
        v_recTargetData.m_mdlRefLink = Me.m_mdlRefLink
    End Sub

    Public Overridable Sub InitOprt()
    End Sub

    ''' <summary>
    ''' Under MultiLangDiffChk the three text fields are skipped and the reference link is compared
    ''' by Nm; otherwise it is compared by identity. The raw fields are compared, so one element
    ''' whose empty description has been read (and filled with the name) differs from an unread
    ''' twin.
    ''' </summary>
    Public Overridable Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
        With v_mdlData
            If Not CMainCtrl.MultiLangDiffChk Then
                If (.m_sNm <> Me.m_sNm) Then Return True
                If (.m_sDscn <> Me.m_sDscn) Then Return True
                If (.m_sNote <> Me.m_sNote) Then Return True
            End If

            If (.m_bIsDeletable <> Me.m_bIsDeletable) Then Return True
            If (.m_bIsInvalid <> Me.m_bIsInvalid) Then Return True
            If (Not Me.pMdlEqualChk(.m_mdlRefLink, Me.m_mdlRefLink)) Then Return True
        End With

        Return False
    End Function

#End Region

#Region "XML"

    ''' <summary>
    ''' The group is named by v_TblNm and filled by the SetInfoToNode override, so subclasses add
    ''' their items there.
    ''' </summary>
    Public Overridable Function MakeXmlNode(ByVal v_TblNm As String) As CXml.NodeTree
        Dim ndGroup As CXml.NodeGroup = New CXml.NodeGroup(v_TblNm)

        SetInfoToNode(ndGroup)
        Return ndGroup
    End Function

    'Overridable : ElmBaseの内容をノードにセットする
    Public Overridable Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
        With v_ndGroup
            ' Key and name are joined with a comma into one item, which GetInfoByNode splits back
            ' as the first two parts.
            .AddData("KEYNM", Me.m_sKey & "," & Me.m_sNm)

            ' Items at their defaults are omitted: an empty description or note, deletable True,
            ' invalid False and no reference link.
            If (Me.m_sDscn.Length > 0) Then .AddData("DSCN", Me.m_sDscn)
            If (Me.m_sNote.Length > 0) Then .AddData("NOTE", Me.m_sNote)
            If (Me.m_bIsDeletable = False) Then
                .AddData("IS_DELETABLE", CStr(Me.m_bIsDeletable))
            End If
            If (Me.m_bIsInvalid) Then
                .AddData("IS_INVALID", CStr(Me.m_bIsInvalid))
            End If

            ' Only the referenced element's key is written, not its contents.
            If (Not IsNothing(Me.m_mdlRefLink)) Then .AddData("REF_LINK_KEY", Me.m_mdlRefLink.m_sKey)
        End With

    End Sub

    ' In : ノード
    Public Overridable Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
        ' A missing node leaves every field unchanged.
        If IsNothing(v_ndGroup) Then Exit Sub

        Dim ndGroup As CXml.NodeTree = v_ndGroup

        ' The combined KEYNM item is preferred; without it, separate KEY and NM items are read.
        If (ndGroup.ChildExists("KEYNM")) Then
            Dim saKeyNm() As String = ndGroup.GetStrAryFromCommaAry("KEYNM", ",")
            m_sKey = saKeyNm(0)
            m_sNm = saKeyNm(1)
        Else
            m_sKey = ndGroup.GetChildVal("KEY")
            m_sNm = ndGroup.GetChildVal("NM")
        End If


        m_sDscn = ndGroup.GetChildVal("DSCN")

        m_sNote = ndGroup.GetChildVal("NOTE")

        ' When absent, the current value is kept, which is True on a new instance. CBool parses
        ' the "True" or "False" text that CStr wrote.
        If (ndGroup.GetChildVal("IS_DELETABLE").Length > 0) Then
            m_bIsDeletable = CBool(ndGroup.GetChildVal("IS_DELETABLE"))
        End If

        ' Unlike IS_DELETABLE, a missing IS_INVALID resets the flag to False.
        If (ndGroup.GetChildVal("IS_INVALID").Length > 0) Then
            m_bIsInvalid = CBool(ndGroup.GetChildVal("IS_INVALID"))
        Else
            m_bIsInvalid = False
        End If

        ' Only the key text is kept here. Turning it into an object in m_mdlRefLink is left to
        ' code that reads pRefLinkKey after loading.
        If (ndGroup.GetChildVal("REF_LINK_KEY").Length > 0) Then
            m_sRefLinkKey = ndGroup.GetChildVal("REF_LINK_KEY")
        Else
            m_sRefLinkKey = ""
        End If

        ndGroup = Nothing

    End Sub

#End Region

#Region "その他"

    ''' <summary>
    ''' The pSetDscnTree override builds the tree, and each top-level child is rendered at indent 0.
    ''' The root node itself produces no line.
    ''' </summary>
    Public Function MakeFormatedDscn() As String
        Dim oRootNode As CTreeNode = New CTreeNode
        Me.pSetDscnTree(oRootNode)

        Dim sbDscn As StringBuilder = New StringBuilder

        ' ノードデータ作成
        For i As Integer = 0 To (oRootNode.ChildCnt - 1)
            Me.pMakeFormatedDscnSub(oRootNode.GetChild(i), sbDscn, 0)
        Next

        Return sbDscn.ToString()
    End Function

    ''' <summary>
    ''' All four overloads delegate to pMakeViewItem; the base version adds nothing, so the manager
    ''' stays empty unless a subclass overrides it.
    ''' </summary>
    Public Function MakeViewItem() As CElmMgr
        Dim ElmMgr As CElmMgr = New CElmMgr()
        Me.pMakeViewItem(ElmMgr)

        Return ElmMgr
    End Function

    Public Function MakeViewItem(ByVal v_szSize As Size) As CElmMgr
        Dim ElmMgr As CElmMgr = New CElmMgr()
        Me.pMakeViewItem(ElmMgr, v_szSize)

        Return ElmMgr
    End Function

    Public Sub MakeViewItem(ByVal v_oItemMgr As CElmMgr)
        Me.pMakeViewItem(v_oItemMgr)
    End Sub

    Public Sub MakeViewItem(ByVal v_oItemMgr As CElmMgr, ByVal v_szSize As Size)
        Me.pMakeViewItem(v_oItemMgr, v_szSize)
    End Sub

    ''' <summary>
    ''' Builds the view items, sets the background colour and asks the manager to render the bitmap;
    ''' the sized overload passes the size to both steps.
    ''' </summary>
    Public Function MakeBmpImage(ByVal v_oBgColor As Color) As Bitmap
        Dim objData As CElmMgr = Me.MakeViewItem()
        objData.BgColor = v_oBgColor

        Return objData.MakeBmpImage()
    End Function

    Public Function MakeBmpImage(ByVal v_szSize As Size, ByVal v_oBgColor As Color) As Bitmap
        Dim objData As CElmMgr = Me.MakeViewItem(v_szSize)
        objData.BgColor = v_oBgColor

        Return objData.MakeBmpImage(v_szSize)
    End Function

    ''' <summary>
    ''' Strips the qualifier made of the name plus a dot (for Nm "Tbl" the text searched is "Tbl.").
    ''' The cheap IndexOf test skips ReplaceWord when the plain text does not occur at all.
    ''' </summary>
    Public Overridable Function DelElmFromStr(ByVal v_sCode As String) As String
        Dim sCode As String = v_sCode
        Dim sKeyNm As String = Me.Nm & CStr(".")

        If sCode.IndexOf(sKeyNm) >= 0 Then
            sCode = CSrchRep.ReplaceWord(sCode, sKeyNm, "")
        End If

        Return sCode
    End Function

#Region " デバッグ用 "

    ''' <summary>
    ''' Base returns an empty dump; DbgDumpData passes whatever an override returns to
    ''' CComDbg.DumpDt.
    ''' </summary>
    Public Overridable Function DbgGetDumpData() As String
        Return ""
    End Function

    ''' <summary>
    ''' A plain substring test; with an empty Nm, IndexOf returns 0, so any string counts as a hit.
    ''' </summary>
    Public Overridable Function ChkNmHit(ByVal v_sStr As String) As Boolean
        If (v_sStr.IndexOf(Me.Nm) <> -1) Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' IndexOf acts as a fast filter, and only on a hit does SearchWordOnCCode do the word-level
    ''' search from position 0, where a result of 0 or more means found.
    ''' </summary>
    Public Overridable Function ChkElmUsedOnCode(ByVal v_sCode As String) As Boolean
        If (v_sCode.IndexOf(Me.Nm) < 0) Then Return False

        If (CSrchRep.SearchWordOnCCode(v_sCode, Me.Nm, 0, False) >= 0) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The existence check first keeps the same element from being added to the list twice.
    ''' </summary>
    Public Overridable Sub GetUsingElmOnCode(ByVal v_sCode As String, ByVal v_acsMdlList As CBaseList)
        If (v_acsMdlList.ElmExists(Me)) Then Return
        If (Me.ChkElmUsedOnCode(v_sCode)) Then
            v_acsMdlList.AddRec(Me)
        End If
    End Sub

    Public Overridable Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
        Return False
    End Function

    Public Sub DbgDumpData(ByVal v_sTitle As String)
        Dim sDumpLine As String = Me.DbgGetDumpData()
        CComDbg.DumpDt(v_sTitle, sDumpLine)
    End Sub

#End Region

    '-------------------------------------------------------------------------
    ' XMLにアイテムキーをセットする
    '-------------------------------------------------------------------------
    ' v_ndGroup    : XMLノードグループ
    ' v_mdlData    : モデルデータ
    ' v_sItemNm    : アイテム名
    '-------------------------------------------------------------------------
    Protected Sub pSetInfoToXmlNodeAsKey(ByVal v_ndGroup As CXml.NodeGroup, _
                                         ByVal v_mdlData As CBaseElm, ByVal v_sItemNm As String)
        ' A missing element still writes the item, with an empty value, so the item name is always
        ' present.
        If (IsNothing(v_mdlData)) Then
            v_ndGroup.AddData(v_sItemNm, "")
            Return
        End If

        v_ndGroup.AddData(v_sItemNm, v_mdlData.Key)
    End Sub

    Protected Sub pGetStringListFromXml(ByVal v_ndGroup As CXml.NodeGroup, ByVal v_sItemKey As String, ByVal v_lstStrList As CList)
        ' The item must be a NodeArray whose children are NodeData, otherwise CType throws. A
        ' missing item gives Nothing, and the method returns before the loop.
        Dim ndAryParent As CXml.NodeArray = CType(v_ndGroup.GetChild(v_sItemKey), CXml.NodeArray)
        If (IsNothing(v_ndGroup.GetChild(v_sItemKey))) Then
            Return
        End If

        With ndAryParent.ChildNodes
            For i As Integer = 0 To (.Count - 1)
                Dim ndData As CXml.NodeData = CType(.Item(i), CXml.NodeData)
                v_lstStrList.Add(ndData.Val, Nothing)
            Next
        End With
    End Sub

#End Region

    Public Overridable Sub Refactoring(ByVal v_mdlBefData As CBaseElm)
    End Sub


#Region "ComFormWorkDon"
    Public Function ViewEditForm() As FBaseEdit
        Return ViewEditForm(Nothing)
    End Function
    ''' <summary>
    ''' Stores the returned form in the WithEvents field so the update and close handlers attach,
    ''' and IsEditing becomes True.
    ''' </summary>
    Public Overridable Function ViewEditForm(ByVal v_oTag As Object) As FBaseEdit
        m_frmEdit = CMainCtrl.ViewMdlElmForm(Me, v_oTag)
        Return m_frmEdit
    End Function
#End Region

#Region " 汎用処理 "
    ''' <summary>
    ''' Normally compares references by identity; under MultiLangDiffChk it compares by Nm.
    ''' </summary>
    Friend Function pMdlEqualChk(ByVal v_mdlData1 As CBaseElm, ByVal v_mdlData2 As CBaseElm) As Boolean
        If CMainCtrl.MultiLangDiffChk Then
            Return pMdlEqualChk(v_mdlData1, v_mdlData2, EEqaulChkMode.NM)
        End If
        Return pMdlEqualChk(v_mdlData1, v_mdlData2, EEqaulChkMode.OBJ)
    End Function
    ''' <summary>
    ''' Like pMdlEqualChk, but compares by Key instead of identity when MultiLangDiffChk is off.
    ''' </summary>
    Friend Function pMdlEqualChkKeyNm(ByVal v_mdlData1 As CBaseElm, ByVal v_mdlData2 As CBaseElm) As Boolean
        If CMainCtrl.MultiLangDiffChk Then
            Return pMdlEqualChk(v_mdlData1, v_mdlData2, EEqaulChkMode.NM)
        End If
        Return pMdlEqualChk(v_mdlData1, v_mdlData2, EEqaulChkMode.KEY)
    End Function
    ''' <summary>
    ''' Compares contents: two Nothing values give no difference, and one Nothing gives a
    ''' difference.
    ''' </summary>
    Protected Function pRefChkDiff(ByVal v_mdlData1 As CBaseElm, ByVal v_mdlData2 As CBaseElm) As Boolean
        Return Not pMdlEqualChk(v_mdlData1, v_mdlData2, EEqaulChkMode.CONTS)
    End Function
    Friend Function pMdlEqualChk(ByVal v_mdlData1 As CBaseElm, ByVal v_mdlData2 As CBaseElm, ByVal v_eMode As EEqaulChkMode) As Boolean
        ' OBJ returns before the null checks; two Nothing values are the same reference, so they
        ' count as equal.
        If v_eMode = EEqaulChkMode.OBJ Then
            Return (v_mdlData1 Is v_mdlData2)
        End If
        If IsNothing(v_mdlData1) Then
            If IsNothing(v_mdlData2) Then Return True
            Return False
        End If
        If IsNothing(v_mdlData2) Then Return False


        ' Example: in KEY mode with both keys "K1" the result is True, and with "K1" and "K2" it
        ' falls through to False. CONTS calls HasDiff on the first argument, so the first
        ' argument's override decides.
        Select Case v_eMode
            Case EEqaulChkMode.KEY
                If v_mdlData1.Key = v_mdlData2.Key Then Return True
            Case EEqaulChkMode.NM
                If v_mdlData1.Nm = v_mdlData2.Nm Then Return True
            Case EEqaulChkMode.CONTS
                Return (Not v_mdlData1.HasDiff(v_mdlData2))
        End Select


        Return False
    End Function
#End Region

    Public Overridable Function SearchLink(ByVal v_sKey As String) As CBaseElm
        Return Nothing
    End Function

    Public Overridable Sub SetMdlLinkByNm()
    End Sub


    Public Overridable Sub SetCloneDataLink(ByVal v_bReverse As Boolean)
    End Sub

    ''' <summary>
    ''' With v_bReverse False it maps an original to its edit copy, and with True it maps the copy
    ''' back to the original. It returns Nothing for Nothing or for an unlinked element.
    ''' </summary>
    Public Function GetCloneLink(ByVal v_mdlData As CBaseElm, ByVal v_bReverse As Boolean) As CBaseElm
        If (IsNothing(v_mdlData)) Then
            Return Nothing
        End If
        If v_bReverse Then
            Return v_mdlData.CloneOrigLink
        End If
        Return v_mdlData.CloneLink
    End Function
    Public Sub ClrCloneLink()
        CloneLink = Nothing
        CloneOrigLink = Nothing
    End Sub

    ''' <summary>
    ''' The base only reports the flag; overrides can add further conditions.
    ''' </summary>
    Public Overridable Function CanDelete() As Boolean
        If m_bIsDeletable Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The editing check comes first: an element with an open form is refused even if deletable,
    ''' and ViewEditForm is called again after the warning. Only then is CanDelete checked.
    ''' </summary>
    Public Function DelChkWithMsg() As Boolean
        If IsEditing() Then
            CMsgMgr.ViewWarn(CComMsgRes.EDITING_DATA, "", "", "")
            ViewEditForm(Nothing)
            Return False
        End If

        If Not CanDelete() Then
            CMsgMgr.ViewWarn(CComMsgRes.NOT_DELETABLE_DATA, "", "", "")
            Return False
        End If
        Return True
    End Function
    Public Overridable Sub DeleteOprt()
    End Sub

    ''' <summary>
    ''' v_mdlUpdateInfo is the edited copy. Its contents come back through ReverseCopy, and the key
    ''' is assigned separately because Copy leaves Key alone. The base always returns True.
    ''' </summary>
    Public Overridable Function UpdateOprt(ByVal v_mdlUpdateInfo As CBaseElm) As Boolean
        ReverseCopy(v_mdlUpdateInfo)
        Key = v_mdlUpdateInfo.Key
        Return True
    End Function

    ''' <summary>
    ''' The base always returns True; subclasses override it with a real check.
    ''' </summary>
    Public Overridable Function ChkNmDup(ByVal v_sNm As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' When Title equals Nm, for example when TitleByDscn is off, each name is replaced by itself.
    ''' </summary>
    Public Overridable Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
        Return CSrchRep.ReplaceWord(v_sCode, Nm, Title)
    End Function

#Region "Search Replace"
    Public Overridable Function MakeSearchInfoList(ByVal v_sSearch As String, _
                                 ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        Return MakeSearchInfoList(v_sSearch, v_lstInfoList, Me)
    End Function

    ''' <summary>
    ''' Counts one hit per field that contains the search text, not per occurrence. Example: Nm
    ''' "order", description "order list", empty note and search "order" gives 2.
    ''' </summary>
    Public Overridable Function MakeSearchInfoList(ByVal v_sSearch As String, _
                                 ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
        Dim iCnt As Integer = 0
        If Not TitleIsInvalid Then
            iCnt += pSearchStrAndAddToList(m_sNm, v_sSearch, v_lstInfoList, v_mdlViewData)
            iCnt += pSearchStrAndAddToList(m_sDscn, v_sSearch, v_lstInfoList, v_mdlViewData)
        End If
        iCnt += pSearchStrAndAddToList(m_sNote, v_sSearch, v_lstInfoList, v_mdlViewData)
        Return iCnt
    End Function
    ''' <summary>
    ''' String.Replace changes every occurrence in a field, but each changed field counts once: a
    ''' name "ab ab" with "ab" replaced by "x" becomes "x x" and adds 1. The fields are written
    ''' directly, so BefNm and BefDscn are not updated.
    ''' </summary>
    Public Overridable Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
        Dim iCnt As Integer = 0
        If Not TitleIsInvalid Then
            iCnt += pSearchStrRep(m_sNm, v_sSearch, v_sReplace, m_sNm)
            iCnt += pSearchStrRep(m_sDscn, v_sSearch, v_sReplace, m_sDscn)
        End If

        iCnt += pSearchStrRep(m_sNote, v_sSearch, v_sReplace, m_sNote)

        Return iCnt
    End Function
    ''' <summary>
    ''' Adds at most one "Diff" entry, so the result is 0 or 1.
    ''' </summary>
    Public Overridable Function ChkModelDiffForMultiLang(ByVal v_mdlData As CBaseElm, _
                             ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
        Dim iCnt As Integer = 0
        If (Me.HasDiff(v_mdlData)) Then v_lstInfoList.AddInfo(Me, "Diff", v_mdlViewData) : iCnt += 1
        Return iCnt
    End Function

#End Region
    Friend Overridable Sub ResetChildKey()
    End Sub
    ''' <summary>
    ''' When the text is not found, the function reaches End Function and returns the Boolean
    ''' default, False. An empty search string matches, because IndexOf returns 0.
    ''' </summary>
    Protected Function pSearchStr(ByVal v_sTarget As String, ByVal v_sSearch As String) As Boolean
        If v_sTarget.IndexOf(v_sSearch) >= 0 Then Return True : Return False
    End Function
    Protected Function pSearchWord(ByVal v_sTarget As String, ByVal v_sWord As String) As Boolean
        If (CSrchRep.SearchWordOnCCode(v_sTarget, v_sWord, 0, False) >= 0) Then Return True
        Return False
    End Function
    Protected Function pSearchStrAndAddToList(ByVal v_sTarget As String, ByVal v_sSearch As String, _
                                               ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        ' Records this element as the view data.
        Return pSearchStrAndAddToList(v_sTarget, v_sSearch, v_lstInfoList, Me)
    End Function


    Protected Function pSearchStrAndAddToList(ByVal v_sTarget As String, ByVal v_sSearch As String, _
                                         ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
        If pSearchStr(v_sTarget, v_sSearch) Then
            v_lstInfoList.AddInfo(Me, v_sTarget, v_mdlViewData)
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Counts one hit per matching array element.
    ''' </summary>
    Protected Function pSearchStrAndAddToList(ByVal v_saTargetAry As String(), ByVal v_sSearch As String, _
                                         ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
        Dim iCnt As Integer = 0
        For i As Integer = 0 To (v_saTargetAry.Length - 1)
            If pSearchStr(v_saTargetAry(i), v_sSearch) Then
                v_lstInfoList.AddInfo(Me, v_saTargetAry(i), v_mdlViewData)
                iCnt += 1
            End If
        Next
        Return iCnt
    End Function
    ''' <summary>
    ''' Key and value of each entry are searched separately, so one entry can add up to 2.
    ''' </summary>
    Protected Function pSearchStrAndAddToList(ByVal v_lstTarget As CListStr, ByVal v_sSearch As String, _
                                     ByVal v_lstInfoList As CComMdlViewInfoList) As Integer
        Dim iCnt As Integer = 0
        With v_lstTarget
            For i As Integer = 0 To .Count - 1
                Dim oInfo As CListStr.Info = .Item(i)
                iCnt += Me.pSearchStrAndAddToList(oInfo.Key, v_sSearch, v_lstInfoList)
                iCnt += Me.pSearchStrAndAddToList(oInfo.Val, v_sSearch, v_lstInfoList)
            Next
        End With
        Return iCnt
    End Function

    ''' <summary>
    ''' Writes the result through r_sResult only on a hit; callers pass the same field as target and
    ''' result to update it in place.
    ''' </summary>
    Protected Function pSearchStrRep(ByVal v_sTarget As String, ByVal v_sSearch As String, _
                                     ByVal v_sReplace As String, ByRef r_sResult As String) As Integer
        If Me.pSearchStr(v_sTarget, v_sSearch) Then
            r_sResult = v_sTarget.Replace(v_sSearch, v_sReplace)
            Return 1
        End If
        Return 0
    End Function
    Protected Function pSearchStrRep(ByVal v_saTargetAry As String(), ByVal v_sSearch As String, _
                                     ByVal v_sReplace As String) As Integer
        ' Changes the array elements in place, so the caller's array holds the new strings.
        Dim iCnt As Integer = 0
        For i As Integer = 0 To (v_saTargetAry.Length - 1)
            If Me.pSearchStr(v_saTargetAry(i), v_sSearch) Then
                v_saTargetAry(i) = v_saTargetAry(i).Replace(v_sSearch, v_sReplace)
                iCnt += +1
            End If
        Next
        Return iCnt
    End Function
    Protected Function pSearchStrRep(ByVal v_lstTarget As CListStr, ByVal v_sSearch As String, _
                                     ByVal v_sReplace As String) As Integer
        ' Key and value hits are counted separately. ResetKey is called once after the loop only
        ' if a key changed, and the key hits are then added to the total: for example, 2 keys and
        ' 1 value changed gives 3.
        Dim iVCnt As Integer = 0
        With v_lstTarget
            Dim iKCnt As Integer = 0
            For i As Integer = 0 To .Count - 1
                Dim oInfo As CListStr.Info = .Item(i)
                iKCnt += Me.pSearchStrRep(oInfo.Key, v_sSearch, v_sReplace, oInfo.Key)
                iVCnt += Me.pSearchStrRep(oInfo.Val, v_sSearch, v_sReplace, oInfo.Val)
            Next
            If iKCnt > 0 Then
                .ResetKey()
                iVCnt += iKCnt
            End If
        End With
        Return iVCnt
    End Function

#Region "Private Method"

    Protected Overridable Sub pSetDscnTree(ByVal v_oRootNode As CTreeNode)
        ' The labels come from CWordRes. Reading Dscn here can fill an empty description with the
        ' name.
        v_oRootNode.AddChild(CWordRes.Inst.ID(), Me.Nm)
        v_oRootNode.AddChild(CWordRes.Inst.NM(), Me.Dscn)
        v_oRootNode.AddChild(CWordRes.Inst.NOTE(), Me.Note)
    End Sub

    '-------------------------------------------------------------------------
    ' XMLノードグループにキーを追加する
    '-------------------------------------------------------------------------
    ' v_ndGroup : XMLノードグループ
    ' v_sSection : 対象セクション名
    '-------------------------------------------------------------------------
    ' XMLノードグループから参照キーを取得し
    ' キー一覧リストの連想配列にキーを追加する
    ' 連想配列で使用する文字列は 追加キーに設定する
    '-------------------------------------------------------------------------
    Protected Sub pAddKeyFromXml(ByVal v_ndGroup As CXml.NodeTree, _
                             ByVal v_sSection As String)
        ' Stores the child's value under the section name, so pGetLinkKey can fetch it later by
        ' section.
        Me.m_lstKeyList.Add(v_ndGroup.GetChildVal(v_sSection), v_sSection)
    End Sub


    '-------------------------------------------------------------------------
    ' 追加キーリストから指定セクションのキーを取り出す
    '-------------------------------------------------------------------------
    ' v_sSection : セクション名
    '-------------------------------------------------------------------------
    ' 連想配列から指定文字(列)のキーの値を返す
    ' 指定の文字(列)が無ければ空文字を返す
    '-------------------------------------------------------------------------
    Protected Function pGetLinkKey(ByVal v_sSection As String) As String

        Dim sKeyNm As String = ""
        With Me.m_lstKeyList
            ' Read-once lookup: the entry is removed after reading, so a second call for the same
            ' section returns "".
            If (.Contains(v_sSection) = False) Then
                Return ""
            End If

            sKeyNm = CStr(Me.m_lstKeyList.Item(v_sSection))
            .Remove(v_sSection)
        End With

        Return sKeyNm
    End Function


    '-------------------------------------------------------------------------
    ' 文字列をBool値にする
    '-------------------------------------------------------------------------
    ' v_sStr : 変換元文字列
    '-------------------------------------------------------------------------
    '-------------------------------------------------------------------------
    Protected Function pChgBool(ByVal v_sStr As String) As Boolean
        ' Empty text gives False; other text goes to CBool, which throws on text it cannot
        ' convert.
        If v_sStr.Length = 0 Then
            Return False
        End If
        Return CBool(v_sStr)
    End Function


    '-------------------------------------------------------------------------
    ' 文字列をInteger値にする
    '-------------------------------------------------------------------------
    ' v_sStr : 変換元文字列
    '-------------------------------------------------------------------------
    '-------------------------------------------------------------------------
    Protected Function pChgInt(ByVal v_sStr As String) As Integer
        ' Empty text gives 0; CInt rounds fractional text to even, so "2.5" gives 2 and "3.5"
        ' gives 4.
        If v_sStr.Length = 0 Then
            Return 0
        End If
        Return CInt(v_sStr)
    End Function

    '-------------------------------------------------------------------------
    ' 文字列をInteger値にする
    '-------------------------------------------------------------------------
    ' v_sStr : 変換元文字列
    ' v_sDefVal : デフォルト値
    '-------------------------------------------------------------------------
    '-------------------------------------------------------------------------
    Protected Function pGetDefIfNull(ByVal v_sStr As String, _
                                     ByVal v_sDefVal As String) As Integer
        ' Returns an Integer even though the default is passed as text: ("", "10") gives 10 and
        ' ("7", "10") gives 7.
        If v_sStr.Length = 0 Then
            Return CInt(v_sDefVal)
        End If
        Return CInt(v_sStr)
    End Function

    ''' <summary>
    ''' Called from the edit form's UpdateDone handler; the base does nothing.
    ''' </summary>
    Protected Overridable Sub UpdatedNotify()
    End Sub
#End Region

#End Region

#Region "Private Method"

    Protected Overridable Sub pMakeViewItem(ByVal v_oItemMgr As CElmMgr)
    End Sub

    ''' <summary>
    ''' The size is ignored, so a subclass that overrides only the unsized version still serves the
    ''' sized calls.
    ''' </summary>
    Protected Overridable Sub pMakeViewItem(ByVal v_oItemMgr As CElmMgr, ByVal v_szSize As Size)
        Me.pMakeViewItem(v_oItemMgr)
    End Sub

#End Region

#Region "Event"

#Region " 情報編集フォーム関係 "
    Private Sub m_frmEdit_UpdateDone(ByVal v_frmUpForm As FBaseEdit) Handles m_frmEdit.UpdateDone
        Me.UpdatedNotify()
    End Sub

    ''' <summary>
    ''' Clearing the WithEvents field detaches both handlers and makes IsEditing return False.
    ''' </summary>
    Private Sub m_frmEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_frmEdit.FormClosed
        m_frmEdit = Nothing
    End Sub
#End Region

#End Region

#Region "Function"

    '-------------------------------------------------------------------------
    ' 配下の構造を整形文字列にする
    '-------------------------------------------------------------------------
    ' v_oNode : ノード
    ' v_sbDscn : 文字列
    '-------------------------------------------------------------------------
    ' ノードのデータと
    ' 子ノードの整形文字列を設定する
    '-------------------------------------------------------------------------
    Private Sub pMakeFormatedDscnSub(ByVal v_oNode As CTreeNode, _
                                     ByVal v_sbDscn As StringBuilder, _
                                     ByVal v_iIndentCnt As Integer)
        ' Indents four spaces per level, and children are called with a level one deeper.
        For i As Integer = 0 To (v_iIndentCnt - 1)
            v_sbDscn.Append("    ")
        Next


        Dim oData As CTreeNode.BaseInfo = v_oNode.Data
        ' Three cases: a value gives "Title: Value", a title alone gives the title, and neither
        ' gives a blank line. Example: at level 1, Title "ID" with Value "Tbl" gives "    ID:
        ' Tbl".
        If oData.Value.Length > 0 Then
            ' key - val
            v_sbDscn.AppendLine(oData.Title & CStr(": ") & oData.Value)
        Else
            If oData.Title.Length > 0 Then
                ' item key
                v_sbDscn.AppendLine(oData.Title)
            Else
                ' blank line
                v_sbDscn.AppendLine()
            End If
        End If

        For i As Integer = 0 To (v_oNode.ChildCnt - 1)
            Me.pMakeFormatedDscnSub(v_oNode.GetChild(i), v_sbDscn, v_iIndentCnt + 1)
        Next
    End Sub

#End Region

End Class
End Namespace
