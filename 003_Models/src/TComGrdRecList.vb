'============================================================================================================
'
' ファンクション説明　  単票用部品作成時のグリッドデータ情報クラス
'
'	  名称  ：TComGrdRecList
'
'============================================================================================================
Public Partial Class TComGrdRecList
    Inherits TComGrdRec
#Region "メンバー宣言"
    '	その他
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Grd.RecList")
#End Region

#Region "プロパティ宣言"
    '============================================================================================================
    '
    'プロパティ名称　  MdlKind
    '
    '============================================================================================================
    Private m_eMdlKind As Mdl.CCtlr.EMdlKind = Mdl.CCtlr.EMdlKind.CTX
    ''' <summary>
    ''' Setting MdlKind rebuilds the grid. The setter stores the kind and then calls pInitGridInfo,
    ''' which picks the row provider and recreates the columns. The getter only returns the field.
    ''' Because the CTX default is a field initializer and never goes through the setter, this class
    ''' builds no columns until MdlKind is assigned.
    ''' </summary>
    Public Property MdlKind() As Mdl.CCtlr.EMdlKind
        Get
            Return m_eMdlKind
        End Get
        Set(ByVal value As Mdl.CCtlr.EMdlKind)
            ' The field is stored before the rebuild, so MdlKind already reports the new kind
            ' while pInitGridInfo runs and afterwards.
            m_eMdlKind = value
            '   グリッドの持つべき情報の初期化
            Me.pInitGridInfo(value)
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    '============================================================================================================
    '
    'コンストラクタ名称　  TComGrdRecList()
    '
    '============================================================================================================
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.pLoadRes()

    End Sub
#End Region

#Region "メソッド宣言"
    '============================================================================================================
    '
    'メソッド概要　　一覧リソースロード
    '
    '============================================================================================================
    Protected Overrides Sub pLoadRes()

        ' Nothing is added to the base loading. The constructor runs this after
        ' InitializeComponent, so the designer's controls already exist when the base resources
        ' load.
        Call MyBase.pLoadRes()

    End Sub
    '============================================================================================================
    '
    'メソッド概要　　選択されてる行の選択状態を解除
    '
    '============================================================================================================
    Public Sub ClrSelection()
        ' Row selection belongs to the inner grid, so clearing it is passed straight through.
        Me.grdList.ClrSelection()
    End Sub
    '============================================================================================================
    '
    'メソッド概要　　グリッドの初期化
    '
    '============================================================================================================
    Private Sub pInitGridInfo(ByVal v_eMdlKind As Mdl.CCtlr.EMdlKind)

        Select Case v_eMdlKind
            Case Mdl.CCtlr.EMdlKind.IO_CNST_GRP : m_oDtList = New PrConstGrp
            Case Mdl.CCtlr.EMdlKind.IoCnstAll : m_oDtList = New PrConstAll
            Case Mdl.CCtlr.EMdlKind.IoDt : m_oDtList = New PrDt
        End Select

        ' The old columns and contents are cleared before the new provider adds its own. This way,
        ' switching from IoDt (seven columns) to IO_CNST_GRP (six) starts from an empty grid
        ' instead of a mix of both layouts.
        Me.grdList.ClearClm()
        Me.grdList.Clear()
        ' The provider defines the columns itself. Its GetRecord must later add exactly one value
        ' per column, in the same order.
        Me.m_oDtList.InitClm(grdList)

    End Sub
    '============================================================================================================
    '
    'モデル名称　　　PrDt
    '
    'モデル概要　　　単票情報取得クラス
    '
    '============================================================================================================
    Private Class PrDt
        Inherits RecList
        '============================================================================================================
        '
        'メソッド概要　　グリッドのクラム設定
        '
        '============================================================
        '  引数   v_grdList :
        '    In  :データを表示するグリッドのインスタンス
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            ' The columns are one hidden Obj column plus six text columns. GetRecord adds seven
            ' values in this order: the element, Nm, DscnWithStat, DataType, the value group
            ' title, GetViewDefVal and Note. Reordering one side without the other shifts every
            ' cell.
            Dim oWordRes As Mdl.CWordRes = Mdl.CWordRes.Inst
            ' The hidden Obj column is the slot for the element object itself, which GetRecord
            ' adds as the first value of each row.
            v_grdList.AddInvisibleClm("Obj")
            v_grdList.AddTextClm("DATA", oWordRes.ID(), 100, True)
            v_grdList.AddTextClm("DSCN", oWordRes.NM(), 100, True)
            v_grdList.AddTextClm("DATATYPE", oWordRes.DATA_TYPE(), 50, True)
            v_grdList.AddTextClm("CONSTLIST", oWordRes.ELM_NM_VALUE_GRP(), 100, True)
            v_grdList.AddTextClm("DEFAULT", oWordRes.DEFAULT_VALUE(), 100, True)
            v_grdList.AddTextClm("NOTE", oWordRes.NOTE(), 60, True)

        End Sub
        '============================================================================================================
        '
        '   メソッド概要　　データ情報の取得
        '
        '============================================================
        '  引数   v_recData :
        '    In  :部品計算結果集合データインスタンス
        '        :v_colDataInfo:出力データ
        '       :
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub GetRecord(ByVal v_recData As Mdl.CBaseElm, ByVal v_colDataInfo As Util.CList)
            ' DirectCast raises InvalidCastException unless the element is a CDt, so this provider
            ' may only be fed data elements.
            Dim recDt As Mdl.Worker.Dt.CDt = DirectCast(v_recData, Mdl.Worker.Dt.CDt)
            With recDt
                v_colDataInfo.Add(recDt)
                v_colDataInfo.Add(.Nm) '名称
                v_colDataInfo.Add(.DscnWithStat) '項目
                v_colDataInfo.Add(.DataType) 'データタイプ
                ' A data element may have no value group. An empty string is added in that case so
                ' the row still has seven values and the default and note land in their own
                ' columns.
                If (Not IsNothing(.ValGrp)) Then
                    v_colDataInfo.Add(.ValGrp.Title) '値グループ
                Else
                    v_colDataInfo.Add("") '値グループ
                End If
                ' The default column shows the display form returned by GetViewDefVal, not a raw
                ' field.
                v_colDataInfo.Add(.GetViewDefVal()) 'デフォルト
                v_colDataInfo.Add(.Note) '備考
            End With
        End Sub
    End Class
    '============================================================================================================
    '
    'モデル名称　　　PrConstGrp
    '
    'モデル概要　　　データ定値群情報取得クラス
    '
    '============================================================================================================
    Private Class PrConstGrp
        Inherits RecList
        '============================================================================================================
        '
        'メソッド概要　　グリッドのクラム設定
        '
        '============================================================
        '  引数   v_grdList :
        '    In  :データを表示するグリッドのインスタンス
        '       :
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            ' The Obj column has width 0 and is the only one passed False as the last argument. It
            ' carries the element object that GetRecord adds first. The six columns match the six
            ' values GetRecord adds.
            v_grdList.AddClm("Obj", "Obj", TComGrdDef.ECellEditMode.TEXT, 0, True, False)
            ' Only this header comes from CComWordRes; the others come from Mdl.CWordRes.
            v_grdList.AddClm("CONSTKIND", CComWordRes.Inst.DEFINITION(), TComGrdDef.ECellEditMode.TEXT, 100, True, True)
            v_grdList.AddClm("GRPNM", Mdl.CWordRes.Inst.ID(), TComGrdDef.ECellEditMode.TEXT, 230, True, True)
            v_grdList.AddClm("DSCN", Mdl.CWordRes.Inst.NM(), TComGrdDef.ECellEditMode.TEXT, 150, True, True)
            v_grdList.AddClm("DATA_TYPE", Mdl.CWordRes.Inst.DATA_TYPE(), TComGrdDef.ECellEditMode.TEXT, 100, True, True)
            v_grdList.AddClm("NOTE", Mdl.CWordRes.Inst.NOTE(), TComGrdDef.ECellEditMode.TEXT, 80, True, True)
        End Sub
        '============================================================================================================
        '
        '   メソッド概要　　データ列挙の取得
        '
        '============================================================
        '  引数   v_recData :
        '    In  :列挙データインスタンス
        '        :v_colDataInfo:出力データ
        '       :
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub GetRecord(ByVal v_recData As Mdl.CBaseElm, ByVal v_colDataInfo As Util.CList)
            ' Each row here is one enumeration (a value group). Any other element type makes
            ' DirectCast throw.
            Dim recEnmIo As Mdl.Worker.Dt.CEnum = DirectCast(v_recData, Mdl.Worker.Dt.CEnum)
            With recEnmIo
                v_colDataInfo.Add(recEnmIo)
                ' DefineDscn fills CONSTKIND and Nm fills GRPNM, following the column order set in
                ' InitClm.
                v_colDataInfo.Add(.DefineDscn) '列挙名称
                v_colDataInfo.Add(.Nm) 'ID
                v_colDataInfo.Add(.DscnWithStat) '項目
                v_colDataInfo.Add(.DataType) 'データタイプ
                v_colDataInfo.Add(.Note) '備考
            End With
        End Sub
    End Class
    '============================================================================================================
    '
    'モデル名称　　　PrConstAll
    '
    'モデル概要　　　データ定値情報取得クラス
    '
    '============================================================================================================
    Private Class PrConstAll
        Inherits RecList
        '============================================================================================================
        '
        'メソッド概要　　グリッドのクラム設定
        '
        '============================================================
        '  引数   v_grdList :
        '    In  :データを表示するグリッドのインスタンス
        '       :
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub InitClm(ByVal v_grdList As TComGrdDef)
            ' There are seven columns, and GRPNM and CONSTNM both use the ID header. The first
            ' three visible columns describe the parent group, and the rest describe the single
            ' value.
            v_grdList.AddClm("Obj", "Obj", TComGrdDef.ECellEditMode.TEXT, 0, True, False)
            v_grdList.AddClm("CONSTKIND", CComWordRes.Inst.DEFINITION(), TComGrdDef.ECellEditMode.TEXT, 100, True, True)
            v_grdList.AddClm("GRPNM", Mdl.CWordRes.Inst.ID(), TComGrdDef.ECellEditMode.TEXT, 230, True, True)
            ' The column key is VARIABLE, but it uses the DATA_TYPE header, and GetRecord fills it
            ' with the parent's DataType.
            v_grdList.AddClm("VARIABLE", Mdl.CWordRes.Inst.DATA_TYPE(), TComGrdDef.ECellEditMode.TEXT, 100, True, True)
            v_grdList.AddClm("CONSTNM", Mdl.CWordRes.Inst.ID(), TComGrdDef.ECellEditMode.TEXT, 230, True, True)
            v_grdList.AddClm("DSCN", Mdl.CWordRes.Inst.NM(), TComGrdDef.ECellEditMode.TEXT, 150, True, True)
            v_grdList.AddClm("VALUE", Mdl.CWordRes.Inst.VALUE(), TComGrdDef.ECellEditMode.TEXT, 100, True, True)
        End Sub
        '============================================================================================================
        '
        '   メソッド概要　　データ列挙の取得
        '
        '============================================================
        '  引数   v_recData :
        '    In  :列挙データインスタンス
        '        :v_colDataInfo:出力データ
        '       :
        '  戻り値    :
        '        :
        '============================================================================================================
        Public Overrides Sub GetRecord(ByVal v_recData As Mdl.CBaseElm, ByVal v_colDataInfo As Util.CList)
            ' Each row is one value entry of an enumeration, not the enumeration itself, so the
            ' cast target is CIoValInf.
            Dim recEnum As Mdl.Worker.Dt.CEnum.CIoValInf = DirectCast(v_recData, Mdl.Worker.Dt.CEnum.CIoValInf)
            With recEnum
                v_colDataInfo.Add(recEnum)
                ' The parent record must be a CEnum or this cast throws. Its definition, ID and
                ' data type are repeated on every value row. For example, a group with three
                ' values gives three rows that share the same first three visible cells.
                Dim reci As Mdl.Worker.Dt.CEnum = DirectCast((.ParentRec), Mdl.Worker.Dt.CEnum)
                v_colDataInfo.Add(reci.DefineDscn) '列挙名称
                v_colDataInfo.Add(reci.Nm) '親ID
                v_colDataInfo.Add(reci.DataType) 'データタイプ
                ' FullNm goes under the second ID column (CONSTNM), distinguishing the value from
                ' its group's ID shown in GRPNM.
                v_colDataInfo.Add(.FullNm) 'ID
                v_colDataInfo.Add(.Dscn) '項目
                v_colDataInfo.Add(.Value) '値
            End With
        End Sub
    End Class
#End Region
End Class
