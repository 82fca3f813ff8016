' Builds the right-click menu of the logic flow panel on top of the common menu base and
' republishes every click as one MenuClick event keyed by this class's own EMenu values. The
' constructor sets which base groups are available, then adds a "change edit mode" submenu and a
' two-level "add element" tree. Each added item's key is CStr of an EMenu value, which VB turns
' into the numeric string, so the AddedMenuClick handler can turn it back with CInt; for example
' G_IF is 507, its key is "507", and a click on it raises MenuClick(EMenu.G_IF). Base items reach
' the class through the base MenuClick instead and are matched by name.
Option Strict On
Option Explicit On

Imports Models.Mdl

'''=========================================================================
''' <summary>
'''	ロジックフロー表示パネルのメニュー
''' </summary>
'''=========================================================================
Public Class CMnuElementPnl
    Inherits CComMnu

#Region "定数"

    ''' <summary>メニュー項目キー</summary>
    Public Enum EMenu
        '　モードを追加してください。
        'ﾓｰﾄﾞ選択系
#If True Then
        'オプションの選択項目の拡張
        MODE_FIX    '固定
        ''' <summary>
        ''' Members before CHG_MODE take implicit values from 0 (MODE_FIX 0 to REDO 7), while
        ''' CHG_MODE and later start at 500, so the two ranges never collide as keys.
        ''' </summary>
        MODE_MOVE   '移動
        MODE_ELM    '要素追加
        MODE_FLOW   '流れ線追加

#End If
        '要素追加
        ADD_ELM

        '編集系
        PASTE       'はり付け
        ''' <summary>
        ''' PASTE, UNDO and REDO here are not the CComMnu.EMenu values; they are linked to those
        ''' only by the Select Case in CDfdMnuPnl_MenuClick.
        ''' </summary>
        UNDO
        REDO


#If True Then
        '編集モードの変更
        CHG_MODE = 500

        '追加
        ADD_ACTION

        ' 汎用（複数アクションを組み合わせた処理を定義）
        ELM_UNIT
        ' 特殊
        ELM_LOGIC
        ' 順序処理
        LOGIC_ELM
        ' 内部状態遷移
        LOGIC_STATE
        ' 真理値表
        LOGIC_TRUTH
        ' if
        G_IF
        ' if/else
        G_IF_ELSE
        ' if/elseif
        G_IF_ELSE_IF
        ' switch文
        G_CASE
        ' while文
        G_LOOP
        ' for文
        G_LOOP_CNT

        ' コード
        CODE
#End If
    End Enum

#End Region

#Region "イベント"

    ''' <summary>メニュークリックイベントハンドラ定義</summary>
    Public Delegate Sub MenuClickEventHandler(ByVal v_eMenuKey As EMenu)

    ''' <summary>メニュークリックイベント</summary>
    Public Event MenuClick As MenuClickEventHandler

#End Region

#Region "プロパティ"

    ''' <summary>
    '''   「貼り付け」使用可否設定・取得
    ''' </summary>
    ''' <value>True:使用可(項目使用可) / False:使用不可(項目使用不可)</value>
    ''' <returns>True:使用可(項目使用可) / False:使用不可(項目使用不可)</returns>
    Public Property CanPaste() As Boolean
        Get
            ' The enable flag lives in the base menu's paste item, so this property keeps no state
            ' of its own.
            Return MyBase.MenuEnable(CComMnu.EMenu.PASTE)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.MenuEnable(CComMnu.EMenu.PASTE) = Value
        End Set
    End Property

    ''' <summary>
    '''   「元に戻す」使用可否設定・取得
    ''' </summary>
    ''' <value>True:使用可(項目使用可) / False:使用不可(項目使用不可)</value>
    ''' <returns>True:使用可(項目使用可) / False:使用不可(項目使用不可)</returns>
    Public Property CanUndo() As Boolean
        Get
            Return MyBase.MenuEnable(CComMnu.EMenu.UNDO)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.MenuEnable(CComMnu.EMenu.UNDO) = Value
        End Set
    End Property

    ''' <summary>
    '''   「やり直し」使用可否設定・取得
    ''' </summary>
    ''' <value>True:使用可(項目使用可) / False:使用不可(項目使用不可)</value>
    ''' <returns>True:使用可(項目使用可) / False:使用不可(項目使用不可)</returns>
    Public Property CanRedo() As Boolean
        Get
            Return MyBase.MenuEnable(CComMnu.EMenu.REDO)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.MenuEnable(CComMnu.EMenu.REDO) = Value
        End Set
    End Property

#End Region

#Region "メソッド"

#Region "コンストラクタ・デストラクタ"

    ''' <summary>
    '''   コンストラクタ
    ''' </summary>
    Public Sub New()
        ' Resource singletons that supply the captions for the added items.
        Dim oBehavior As CMsgResBehavior = CMsgResBehavior.Inst
        Dim oRes As Mdl.CWordRes = Mdl.CWordRes.Inst
        Dim oResLogic As CWordResLogics = CWordResLogics.Inst

        '使用制限設定
        MyBase.HasEdit = False
        MyBase.HasDelete = False
        ' Copy and paste come in as one group, and the COPY item is then disabled, so only paste
        ' stays usable; its state is driven through CanPaste.
        MyBase.HasCopyPaste = True
        ' Undo and redo come in enabled as a group; callers switch them with CanUndo and CanRedo.
        MyBase.HasUndoRedo = True

        ' 使用不可設定
        MyBase.MenuEnable(CComMnu.EMenu.COPY) = False

#If True Then
        'stvの編集エリアのメニュー（右クリック時に表示されるメニュー）
        '編集モードの変更
        MyBase.AddNoEventMenu("", oBehavior.CHANGE_EDIT_MODE, CStr(EMenu.CHG_MODE))
        'stv編集モードの追加
        '固定
        MyBase.AddMenu(CStr(EMenu.CHG_MODE), CComWordRes.Inst.FIX, CStr(EMenu.MODE_FIX))
        '移動
        MyBase.AddMenu(CStr(EMenu.CHG_MODE), CComWordRes.Inst.MOVE, CStr(EMenu.MODE_MOVE))
        '要素を追加
        MyBase.AddMenu(CStr(EMenu.CHG_MODE), oBehavior.ADD_ACTION, CStr(EMenu.MODE_ELM))
        '流れ線を追加
        MyBase.AddMenu(CStr(EMenu.CHG_MODE), oBehavior.ADD_CONNECTOR, CStr(EMenu.MODE_FLOW))
#End If
        '要素追加
        '階層１
        MyBase.AddNoEventMenu("", oResLogic.ADD_ACTION, CStr(EMenu.ADD_ACTION))
        '　階層２
        MyBase.AddNoEventMenu(CStr(EMenu.ADD_ACTION), oResLogic.ELM_NM_LOGIC_GENERAL, CStr(EMenu.ELM_UNIT))   ' 汎用イベント
        ' Each parent key ties an item to the group header made with AddNoEventMenu; these six
        ' leaves use literal captions and sit under the general group keyed "502".
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "if", CStr(EMenu.G_IF))
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "if/else", CStr(EMenu.G_IF_ELSE))
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "if/elseif", CStr(EMenu.G_IF_ELSE_IF))
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "switch case", CStr(EMenu.G_CASE))
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "while loop", CStr(EMenu.G_LOOP))
        MyBase.AddMenu(CStr(EMenu.ELM_UNIT), "for loop", CStr(EMenu.G_LOOP_CNT))
        ' The special group is a second header under ADD_ACTION, holding the state-transition and
        ' truth-table leaves.
        MyBase.AddNoEventMenu(CStr(EMenu.ADD_ACTION), oResLogic.ELM_NM_LOGIC_SPECIAL, CStr(EMenu.ELM_LOGIC))
        MyBase.AddMenu(CStr(EMenu.ELM_LOGIC), oResLogic.ELM_NM_LOGIC_STATE, CStr(EMenu.LOGIC_STATE))
        MyBase.AddMenu(CStr(EMenu.ELM_LOGIC), oResLogic.ELM_NM_LOGIC_TTBL, CStr(EMenu.LOGIC_TRUTH))
        ' The sequence and code entries are added directly under ADD_ACTION, so they are clickable
        ' items at level two rather than headers.
        MyBase.AddMenu(CStr(EMenu.ADD_ACTION), oResLogic.ELM_NM_LOGIC_SEQ, CStr(EMenu.LOGIC_ELM))
        MyBase.AddMenu(CStr(EMenu.ADD_ACTION), oResLogic.ELM_LOGIC_CODE, CStr(EMenu.CODE))
    End Sub

#End Region

#Region "イベント処理"

    ''' <summary>
    '''   メニュークリックイベント処理
    ''' </summary>
    ''' <param name="v_eMenuKey">イベント発生元メニューキー</param>
    Private Sub CDfdMnuPnl_MenuClick(ByVal v_eMenuKey As CComMnu.EMenu) Handles MyBase.MenuClick
        ' ポップメニュー処理関数をコール
        Select Case v_eMenuKey
            ' Only paste, undo and redo are forwarded; any other base key falls through the Select
            ' Case and raises nothing.
            Case CComMnu.EMenu.PASTE
                RaiseEvent MenuClick(EMenu.PASTE)
            Case CComMnu.EMenu.UNDO
                RaiseEvent MenuClick(EMenu.UNDO)
            Case CComMnu.EMenu.REDO
                RaiseEvent MenuClick(EMenu.REDO)
        End Select
    End Sub

    ''' <summary>
    '''   追加メニュークリックイベント処理
    ''' </summary>
    ''' <param name="v_sMenuKey">イベント発生元メニューキー</param>
    Private Sub CDfdMnuPnl_AddedMenuClick(ByVal v_sMenuKey As String, ByVal v_oTag As Object) Handles Me.AddedMenuClick
        ' ポップメニュー処理関数をコール
        RaiseEvent MenuClick(CType(CInt(v_sMenuKey), EMenu))
    End Sub

#End Region

#End Region

End Class
