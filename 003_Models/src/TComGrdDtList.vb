' Shows data elements in a grid with a right-click menu for editing, searching and list
' operations. Init picks the row builder according to ByFlowList. That builder defines the columns
' and turns each element into a row holding the element itself, its short element name and its
' title. A right click stores the clicked element in the menu's LinkData. The menu handlers read
' it back to open the edit form, run a search, or raise MenuClick or AddedMenuClick for the owner
' to handle.
Imports System.Windows.Forms
Imports System.Drawing
Imports Models.Mdl
Imports Models.Mdl.Worker.Dt
Imports Util

''' <summary>
''' Data List用リストコントロール
''' </summary>
''' <remarks></remarks>
Partial Public Class TComGrdDtList
    Inherits TComGrdRec    ' TComGrdRecを継承

#Region "列挙"
    Private Enum EDtKind
        KindData = 0
        KindEvent = 1
    End Enum
#End Region

#Region "メンバー"
    ' -------------------------------------------------------------
    ' Logger
    ' -------------------------------------------------------------
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Grd.DtList")
    Private m_bEditable As Boolean = False
    ''' <summary>
    ''' Read only in Init, so ByFlowList has to be set before Init runs to have any effect on the
    ''' row builder.
    ''' </summary>
    Private m_bByFlowList As Boolean = False
    Private WithEvents m_mnuEdit As New CComMnu        ' データ操作用メニュー

    Private m_bDeletable As Boolean = False

#End Region

#Region "イベント"
    ' 右クリックメニュークリック時
    Public Event MenuClick(ByVal v_oGrd As TComGrdDtList, ByVal v_eMenuKey As CComMnu.EMenu, ByVal v_recData As CDtBase)
    ' 右クリックメニュー拡張部分クリック
    Public Event AddedMenuClick(ByVal v_oGrd As TComGrdDtList, ByVal v_sMenuKey As String, ByVal v_recData As CDtBase)
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Turning editing on enables copy/paste and up/down, takes delete from Deletable, and disables
    ''' the paste item. Turning it off clears only delete, so copy/paste and up/down keep whatever
    ''' state they had.
    ''' </summary>
    Public Property Editable() As Boolean
        Get
            Return m_bEditable
        End Get
        Set(ByVal value As Boolean)
            m_bEditable = value

            With m_mnuEdit
                If m_bEditable Then
                    ' 削除可・コピペ可
                    .HasDelete = m_bDeletable
                    .HasCopyPaste = True
                    .HasUpDown = True

                    .MenuEnable(CComMnu.EMenu.PASTE) = False
                Else
                    ' 削除不可・コピペ不可
                    .HasDelete = False
                End If
            End With
        End Set
    End Property

    ''' <summary>
    ''' Writes straight to the menu's delete flag whatever Editable is, so whichever of the two
    ''' setters runs last decides whether delete is offered.
    ''' </summary>
    Public Property Deletable() As Boolean
        Get
            Return m_bDeletable
        End Get
        Set(ByVal value As Boolean)
            m_bDeletable = value
            m_mnuEdit.HasDelete = value
        End Set
    End Property

    Public Property ByFlowList() As Boolean
        Set(ByVal value As Boolean)
            m_bByFlowList = value
        End Set
        Get
            Return m_bByFlowList
        End Get
    End Property


    ''' <summary>
    ''' m_oDtList is assigned in Init, so this returns the DtAcs of the builder chosen there.
    ''' </summary>
    Public Function GetMdlAcs() As CBaseList
        Return m_oDtList.DtAcs
    End Function

#End Region

#Region "publicメソッド"

    ''' <summary>
    ''' Keys already present are skipped, so calling this again with the same key leaves the
    ''' existing title unchanged.
    ''' </summary>
    Public Sub AddMenu(ByVal v_sKey As String, ByVal v_sTitle As String)
        With m_mnuEdit
            If .HasMenu(v_sKey) = False Then
                .AddMenu(v_sTitle, v_sKey)
            End If
        End With
    End Sub

#End Region

#Region "保護メソッド"

    ''' <summary>
    ''' リソース読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
    End Sub

#End Region

#Region "コントロールイベント"

    Public Overrides Sub Init()
        MyBase.Init()
        Me.CanDragDrop = True

        ' Flow lists use DtListByFlow so that rows for CFlow elements show the flow's data entity.
        If m_bByFlowList Then
            m_oDtList = New DtListByFlow()
        Else
            m_oDtList = New DtList()
        End If

        ' Columns come from the chosen builder, so they can only be built after it is picked.
        m_oDtList.InitClm(Me.grdList)
    End Sub

    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub TComGrdDtList_RightClick(ByVal v_recData As Mdl.CBaseElm, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.RightClick
        With m_mnuEdit
            ' LinkData keeps the clicked element until the next right click, and the click
            ' handlers below read it back.
            .LinkData = v_recData
            .ShowMenu(Me.grdList, e.X, e.Y)
        End With
    End Sub

    Private Sub m_mnuEdit_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles m_mnuEdit.AddedMenuClick
        ' The menu's tag argument is not passed on; listeners get the key and the element stored
        ' at right-click time.
        RaiseEvent AddedMenuClick(Me, v_sMenuKey, CType(m_mnuEdit.LinkData, CDtBase))
    End Sub

    Private Sub m_mnuEdit_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles m_mnuEdit.MenuClick
        Select Case v_eMenuKey
            Case CComMnu.EMenu.EDIT
                ' EDIT and SEARCH are handled here and never raised to the owner, and both treat
                ' the linked element as a CNode.
                CType(m_mnuEdit.LinkData, Mdl.CNode).ViewEditForm()
            Case CComMnu.EMenu.SEARCH
                CMainCtrl.SearchString(CType(m_mnuEdit.LinkData, Mdl.CNode).Nm)
            Case Else
                ' Every other key, including copy, paste, delete and the moves, goes to the owner
                ' with the element cast to CDtBase.
                RaiseEvent MenuClick(Me, v_eMenuKey, CType(m_mnuEdit.LinkData, CDtBase))
        End Select
    End Sub


    ''' <summary>
    ''' Data表示用 リスト情報クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class DtList
        Inherits TComGrdRec.RecList

        ''' <summary>
        ''' 初期化
        ''' </summary>
        ''' <param name="v_grdList"></param>
        ''' <remarks></remarks>
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            MyBase.InitClm(v_grdList)

            With v_grdList
                .AddInvisibleClm("Obj")
                Dim resWord As CWordRes = CWordRes.Inst
                ' The type column is 90 wide and the name column takes the rest of the grid width
                ' less 15; for example, a 400 wide grid gives 400 - 90 - 15 = 295.
                .AddTextClm("InDataType", resWord.DATA_KIND(), 90, True)
                .AddTextClm("InDataName", resWord.NM(), .Width - 90 - 15, True)
            End With
        End Sub

        ''' <summary>
        ''' レコード情報取得
        ''' </summary>
        ''' <param name="v_recData"></param>
        ''' <param name="v_lstDataInfo"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetRecord(ByVal v_recData As CBaseElm, ByVal v_lstDataInfo As CList)
            Dim recDt As CDtBase = CType(v_recData, CDtBase)
            With recDt
                ' Values are added in column order: the element for the hidden Obj column, then
                ' the type text, then the name text.
                v_lstDataInfo.Add(recDt)
                v_lstDataInfo.Add(recDt.ElmNmShort)
                ' Array elements show their count, so a title Buf with AryCnt 8 becomes Buf[8].
                If recDt.IsArray Then
                    v_lstDataInfo.Add(recDt.Title & "[" & recDt.AryCnt & "]")
                Else
                    v_lstDataInfo.Add(recDt.Title)
                End If
            End With
        End Sub
    End Class

    Private Class DtListByFlow
        Inherits DtList

        Public Overrides Sub GetRecord(ByVal v_recData As Mdl.CBaseElm, ByVal v_lstDataInfo As Util.CList)
            Dim recDt As CDtBase = Nothing
            ' The exact-type check matches CFlow only, not types derived from it; those fall
            ' through to the CDtBase cast.
            If v_recData.GetType().Equals(GetType(CFlow)) Then
                recDt = CType(v_recData, CFlow).DtEntity
            Else
                recDt = CType(v_recData, CDtBase)
            End If

            With recDt
                v_lstDataInfo.Add(recDt)
                v_lstDataInfo.Add(recDt.ElmNmShort)
                If recDt.IsArray Then
                    v_lstDataInfo.Add(recDt.Title & "[" & recDt.AryCnt & "]")
                Else
                    v_lstDataInfo.Add(recDt.Title)
                End If
            End With

        End Sub
    End Class
    
#End Region

End Class
