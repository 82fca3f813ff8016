' Keeps a single copy-and-paste record of model elements in CCommon.Copy under one fixed key. Each
' SetElm overload builds a new CopyInfo and replaces whatever was stored before, and the getters
' read that record back. Callers must call SetElmKind and set IsCut before SetElm, because the
' overloads copy m_eElmKind and m_bIsCut at that moment. The group overloads force the kind to
' BOX_GRP. The group getters return Nothing unless the stored kind is BOX_GRP, and GetElm returns
' Nothing when it is. If the stored reference is not a CopyInfo, pGetCopyInfo hands back a new
' empty record of kind NONE.
Imports Models.Mdl
Imports Util

Public Class CComElmCopy
    ''' <summary>
    ''' Every store and lookup goes through this key, so a new SetElm overwrites the previous copy
    ''' record.
    ''' </summary>
    Private Const COPY_KEY As String = "ELM_COPY"
    ''' <summary>
    ''' BOX_GRP marks a copied group. The list overloads that take a parent force it, and the group
    ''' getters require it.
    ''' </summary>
    Public Enum EElmKind
        NONE

        'Node
        NODE
        'Element
        COMPONENT
        BEHAVIOR
        STATE_STATE
        STATE_TRANS
        STATE_STATE_ORIGIN
        ELEMENT_ELM
        ELEMENT_CONNECTOR

        BOX_GRP
    End Enum
    ''' <summary>
    ''' Records what kind of element held the copied one; HasCopyInfoByParentKind matches against
    ''' it.
    ''' </summary>
    Public Enum EParentKind
        NONE
        NODE
        COMPONENT
        BEHAVIOR
        FIELD '関数で使用
        STATE '状態図(遷移元で使用)
        ELEMENT  '内部図(箱图で使用)
    End Enum
    ''' <summary>
    ''' One copy record. It holds either a single element or a group (as a CList or a CBaseList),
    ''' its kind, the parent it came from, and a base position for pasting.
    ''' </summary>
    Public Class CopyInfo
        Private m_bIsCut As Boolean = False
        Private m_eElmKind As EElmKind
        Private m_mdlElm As CBaseElm
        ''' <summary>
        ''' Starts as an empty list rather than Nothing, so a BOX_GRP record built from a CBaseList
        ''' still returns an empty CList from GetElmGrpList.
        ''' </summary>
        Private m_lstElmGrpList As New CList
        Private m_acsElmGrpAcs As CBaseList
        Private m_pntBasePos As Point
        Private m_eParentKind As EParentKind
        Private m_recParent As CBaseElm

        Public Property IsCut() As Boolean
            Get
                Return m_bIsCut
            End Get
            Set(ByVal value As Boolean)
                m_bIsCut = value
            End Set
        End Property
        Public Property ParentKind() As EParentKind
            Get
                Return m_eParentKind
            End Get
            Set(ByVal value As EParentKind)
                m_eParentKind = value
            End Set
        End Property
        Public Property Parent() As CBaseElm
            Get
                Return m_recParent
            End Get
            Set(ByVal value As CBaseElm)
                m_recParent = value
            End Set
        End Property

        Public Property ElmKind() As EElmKind
            Get
                Return m_eElmKind
            End Get
            Set(ByVal value As EElmKind)
                m_eElmKind = value
            End Set
        End Property

        Public Property Elm() As CBaseElm
            Get
                Return m_mdlElm
            End Get
            Set(ByVal value As CBaseElm)
                m_mdlElm = value
            End Set
        End Property

        Public Property ElmGrpList() As CList
            Get
                Return m_lstElmGrpList
            End Get
            Set(ByVal value As CList)
                m_lstElmGrpList = value
            End Set
        End Property
        Public Property ElmGrpAcs() As CBaseList
            Get
                Return m_acsElmGrpAcs
            End Get
            Set(ByVal value As CBaseList)
                m_acsElmGrpAcs = value
            End Set
        End Property

        Public Property BasePos() As Point
            Get
                Return m_pntBasePos
            End Get
            Set(ByVal value As Point)
                m_pntBasePos = value
            End Set
        End Property
        ''' <summary>
        ''' Both kinds start as NONE, so a fallback record from pGetCopyInfo matches neither a real
        ''' element kind nor a real parent kind.
        ''' </summary>
        Public Sub New()
            Me.ElmKind = EElmKind.NONE
            Me.ParentKind = EParentKind.NONE
        End Sub

    End Class
    Private m_bIsCut As Boolean = False
    ''' <summary>
    ''' The staged kind, set by SetElmKind. The single-element overloads and the plain CBaseList
    ''' overload copy it into the new record.
    ''' </summary>
    Private m_eElmKind As EElmKind
    Private m_frmCopyForm As FBaseEditMdl
    Private m_oUndoInfo As Object
    Public Sub SetElmKind(ByVal v_eElmKind As EElmKind)
        m_eElmKind = v_eElmKind
    End Sub
    Public Property IsCut() As Boolean
        Get
            Return m_bIsCut
        End Get
        Set(ByVal value As Boolean)
            m_bIsCut = value
        End Set
    End Property
    Public Property CopyForm() As FBaseEditMdl
        Get
            Return m_frmCopyForm
        End Get
        Set(ByVal value As FBaseEditMdl)
            m_frmCopyForm = value
        End Set
    End Property
    Public Property UndoInfo() As Object
        Get
            Return m_oUndoInfo
        End Get
        Set(ByVal value As Object)
            m_oUndoInfo = value
        End Set
    End Property
    '--単体
    Public Sub SetElm(ByVal v_mdlElm As CBaseElm)
        ' IsCut and the parent are not copied here, so the stored record keeps IsCut False and
        ' ParentKind NONE.
        Dim oInfo As New CopyInfo

        oInfo.Elm = v_mdlElm
        oInfo.ElmKind = m_eElmKind

        Me.pSetCopyInfo(oInfo)
    End Sub
    Public Sub SetElm(ByVal v_acsElmList As CBaseList)
        Dim oInfo As New CopyInfo

        ' The kind still comes from SetElmKind, so GetElmGrpAcs returns this list only if the
        ' staged kind was BOX_GRP.
        oInfo.ElmGrpAcs = v_acsElmList
        oInfo.ElmKind = m_eElmKind

        Me.pSetCopyInfo(oInfo)
    End Sub
    '--配下
    Public Sub SetElm(ByVal v_mdlElm As CBaseElm, ByVal v_recParent As CBaseElm, ByVal v_eParentKind As EParentKind)
        Dim oInfo As New CopyInfo
        oInfo.Elm = v_mdlElm
        oInfo.ElmKind = m_eElmKind
        oInfo.ParentKind = v_eParentKind
        oInfo.Parent = v_recParent
        oInfo.IsCut = m_bIsCut

        Me.pSetCopyInfo(oInfo)
    End Sub
    Public Sub SetElm(ByVal v_lstElm As CList, ByVal v_recParent As CBaseElm, ByVal v_eParentKind As EParentKind)
        Dim oInfo As New CopyInfo
        oInfo.ElmGrpList = v_lstElm
        ' With the kind forced to BOX_GRP, GetElmGrpList returns this list and GetElm returns
        ' Nothing, whatever SetElmKind staged.
        oInfo.ElmKind = EElmKind.BOX_GRP
        oInfo.ParentKind = v_eParentKind
        oInfo.Parent = v_recParent
        oInfo.IsCut = m_bIsCut

        Me.pSetCopyInfo(oInfo)
    End Sub
    'ElmGrpListとElmGrpAcs-両方している。。メモリーを使用しすぎてるかも
    Public Sub SetElm(ByVal v_acsElmList As CBaseList, ByVal v_pntBasePos As Point, ByVal v_recParent As CBaseElm, ByVal v_eParentKind As EParentKind)
        Dim oInfo As New CopyInfo
        oInfo.ElmGrpAcs = v_acsElmList
        oInfo.ElmKind = EElmKind.BOX_GRP
        ' Only this overload sets BasePos; records from the other overloads keep the default Point
        ' (0,0).
        oInfo.BasePos = v_pntBasePos
        oInfo.ParentKind = v_eParentKind
        oInfo.Parent = v_recParent
        oInfo.IsCut = m_bIsCut

        Me.pSetCopyInfo(oInfo)
    End Sub


    '--取得
    Public Function HasCopyInfoByParentKind(ByVal v_eParentKind As EParentKind) As Boolean
        ' If nothing is stored under the key, this returns False before pGetCopyInfo reads the
        ' shared reference.
        If Not (CCommon.Copy.HasRef(COPY_KEY)) Then
            Return False
        End If

        If pGetCopyInfo.ParentKind <> v_eParentKind Then
            Return False
        End If
        Return True
    End Function
    Public Function HasCopyInfo(ByVal v_eElmKind As EElmKind) As Boolean
        If Not (CCommon.Copy.HasRef(COPY_KEY)) Then
            Return False
        End If

        If pGetCopyInfo.ElmKind <> v_eElmKind Then
            Return False
        End If
        Return True
    End Function

    Public Function GetElmKind() As EElmKind
        Return pGetCopyInfo.ElmKind
    End Function
    Public Function GetElm() As CBaseElm
        Dim info As CopyInfo = pGetCopyInfo()
        If info.ElmKind = EElmKind.BOX_GRP Then
            Return Nothing
        End If

        Return info.Elm
    End Function
    Public Function GetBasePos() As Point
        Return pGetCopyInfo.BasePos
    End Function
    Public Sub UpdateBasePos(ByVal v_pntPos As Point)
        ' pGetCopyInfo returns the stored CopyInfo instance itself, so this changes the stored
        ' record. If the stored object is not a CopyInfo, the change lands on a fresh record that
        ' is then discarded.
        pGetCopyInfo.BasePos = v_pntPos
    End Sub

    Public Function GetElmGrpList() As CList
        Dim info As CopyInfo = pGetCopyInfo()
        If info.ElmKind <> EElmKind.BOX_GRP Then
            Return Nothing
        End If

        Return info.ElmGrpList
    End Function
    Public Function GetElmGrpAcs() As CBaseList
        Dim info As CopyInfo = pGetCopyInfo()
        If info.ElmKind <> EElmKind.BOX_GRP Then
            Return Nothing
        End If

        Return info.ElmGrpAcs
    End Function
    Public Function GetParent() As CNode
        ' The parent is stored as a CBaseElm and converted to CNode on return, so a parent of
        ' another element type fails that conversion.
        Return pGetCopyInfo.Parent
    End Function


    '--内部処理
    Private Sub pSetCopyInfo(ByVal v_oCopyInfo As CopyInfo)
        CCommon.Copy.SetRef(COPY_KEY, v_oCopyInfo)
    End Sub
    Private Function pGetCopyInfo() As CopyInfo
        Dim oInfo As CopyInfo = Nothing
        ' Only an exact CopyInfo type is accepted; any other object in the shared slot yields an
        ' empty record instead of its contents.
        If CCommon.Copy.GetRef.GetType.Equals(GetType(CopyInfo)) Then
            oInfo = CCommon.Copy.GetRef
        Else
            oInfo = New CopyInfo
        End If
        Return oInfo
    End Function
End Class
