' Shows either logic states or parameter records in a grid, chosen through MdlKind. Setting
' MdlKind stores the kind and creates the matching row builder. It then clears the grid's rows and
' columns and lets the builder add its columns. That builder's GetRecord fills each row in the
' same column order. The constructor loads resources after the designer setup.
Imports System.Windows.Forms
Imports System.Drawing
Imports Models.Mdl

Partial Public Class TComGrdRecList2
    Inherits TComGrdRec
#Region "列挙"
    ''' <summary>
    ''' List Kind : どのコントロールが選択されたか判別する
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EListKind
        STD_STATE
        PARAMETERS
    End Enum
#End Region

#Region "メンバー"
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Grd.RecList")
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Starts at -1, which is neither list kind, until MdlKind is set; the getter casts this value
    ''' back to EListKind.
    ''' </summary>
    Private m_eMdlKind As CCtlr.EMdlKind = -1

    Public Property MdlKind() As EListKind
        Set(ByVal v_eListKind As EListKind)
            ' The list kind is kept in a field typed as CCtlr.EMdlKind, so it is cast on the way
            ' in and again on the way out.
            m_eMdlKind = CType(v_eListKind, CCtlr.EMdlKind)
            pInitGridInfo(v_eListKind)
        End Set
        Get
            Return CType(m_eMdlKind, EListKind)
        End Get
    End Property
#End Region

#Region "publicメソッド"
    Private Class StdState
        Inherits RecList

        Public Sub New()

        End Sub
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            ' The Obj column is 0 wide and holds the state object itself, which is the first value
            ' GetRecord adds.
            v_grdList.AddClm("Obj", "Obj", TComGrdDef.ECellEditMode.TEXT, 0, True, False)
            v_grdList.AddClm("STATE", CWordRes.Inst.ID(), TComGrdDef.ECellEditMode.TEXT, 110, True, True)
            v_grdList.AddClm("DSCN", CWordRes.Inst.NM(), TComGrdDef.ECellEditMode.TEXT, 110, True, True)
        End Sub

        Public Overrides Sub GetRecord(ByVal v_recData As CBaseElm, ByVal v_colDataInfo As Util.CList)
            Dim state As Logics.Exp.CLogicState.CElmState = CType(v_recData, Logics.Exp.CLogicState.CElmState)
            With state
                v_colDataInfo.Add(state)
                ' The ID column shows Nm. The name column shows Dscn only for NORMAL states and
                ' is left blank otherwise.
                v_colDataInfo.Add(.Nm)
                If state.StateKind = Logics.Exp.CLogicState.CElmState.EStateKind.NORMAL Then
                    v_colDataInfo.Add(.Dscn)
                Else
                    v_colDataInfo.Add("")
                End If

            End With
        End Sub
    End Class

    Private Class Param
        Inherits RecList
        Public Sub New()

        End Sub
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            Dim resWord As CWordRes = CWordRes.Inst
            Dim resCommWord As CComWordRes = CComWordRes.Inst
            With v_grdList
                .AddInvisibleClm("Obj")
                .AddTextClm("NM", resWord.NM(), 100, True)
                .AddTextClm("DSCN", resWord.COMMENT(), 120, True)
                .AddTextClm("SELECT", resCommWord.HOW_TO_INPUT(), 200, True)
                .AddTextClm("DEF", resWord.DEFAULT_VALUE(), 100, True)
                .AddTextClm("RO", resCommWord.READ_ONLY(), 60, True)
            End With
        End Sub

        Public Overrides Sub GetRecord(ByVal v_recData As CBaseElm, ByVal v_lstDataInfo As Util.CList)
            Dim recParam As CSubParamInf = CType(v_recData, CSubParamInf)

            With recParam
                v_lstDataInfo.Add(recParam)
                v_lstDataInfo.Add(.Nm)
                v_lstDataInfo.Add(.Dscn)
                ' Six values are added to match the six columns: the record, its name, its
                ' comment, the input mode text, the default value and the read-only marker.
                v_lstDataInfo.Add(.InputModeDscn())
                v_lstDataInfo.Add(.DefVal)
                ' Read-only parameters show the AUTO word in the read-only column; all others show
                ' a blank.
                If .IsReadonly Then
                    v_lstDataInfo.Add(CComWordRes.Inst.AUTO())
                Else
                    v_lstDataInfo.Add("")
                End If
            End With
        End Sub
    End Class

    Private Sub pInitGridInfo(ByVal v_eListKind As EListKind)

        ' Kinds other than the two known ones return before the grid is cleared, so the current
        ' rows and columns stay as they are.
        If v_eListKind = EListKind.STD_STATE Then
            m_oDtList = New StdState()
        ElseIf v_eListKind = EListKind.PARAMETERS Then
            m_oDtList = New Param()
        Else
            Exit Sub
        End If

        ' Rows and columns are cleared before the new builder adds its columns, so switching kinds
        ' never leaves the previous layout's columns behind.
        grdList.Clear()
        grdList.ClearClm()
        m_oDtList.InitClm(grdList)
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


#Region "publicメソッド"
    ''' <summary>
    ''' 選択を外してビューを最上段に戻す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClrSelection()
        grdList.ClrSelection()
    End Sub

    ''' <summary>
    ''' 指定のテキストのセルをハイライトする
    ''' </summary>
    ''' <param name="v_sTarget"></param>
    ''' <remarks></remarks>
    Public Overrides Sub HighlightText(ByVal v_sTarget As String)
        grdList.HighlightText(v_sTarget)
    End Sub
#End Region

#Region "コントロールイベント"

    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pLoadRes()
    End Sub

#End Region

End Class
