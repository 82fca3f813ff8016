' Builds and serves the choice lists the program offers for its enumerations. Each list holds
' EnumVal entries whose key is an enum member's integer value written as text and whose title is
' either a fixed label or a word or message resource string. InitEnumDt puts one list per
' EEnumKind member into m_lstEnumKindList, keyed by the EEnumKind name, and has to run before
' GetSelectionDt or GetEnumDscn look anything up. GetEnumDscn goes through GetSelectionDt to turn
' a stored key back into its title. The nested enums get their integer values from declaration
' order, so member order fixes every key.
Option Strict On

Imports Util
Imports CodeStruct
Imports Models.Mdl

''' <summary>
''' Each instance holds its own lookup table, which only that instance's InitEnumDt call fills.
''' </summary>
Public Class CComEnumValue

    ''' <summary>
    ''' 列挙キーの一覧
    ''' </summary>
    Enum EEnumKind

        ''' <summary>
        ''' Each member's name, via ToString, is the key of one list in m_lstEnumKindList, and
        ''' InitEnumDt adds a list for every member declared here.
        ''' </summary>
        IO_KIND
        ACCESS_MODE
        OUTER_DT_DEF_MODE
        INNER_DT_DEF_MODE
        DATA_TYPE
        DATA_TYPE2
        TIME_UNIT
        LEVEL_KIND
        DEFINE_MODE
        AND_OR
        INPUT_MODE
        TASK_EXEC_MODE
        PLATFORM

    End Enum

    ''' <summary>
    ''' Choice lists keyed by EEnumKind name; each entry is a CList of EnumVal keyed by the value
    ''' text.
    ''' </summary>
    Private m_lstEnumKindList As New CList

    ''' <summary>
    ''' 選択肢一覧を取得する
    ''' </summary>
    Public Function GetSelectionDt(ByVal v_eEnumKind As EEnumKind) As CList

        ' Looks the list up by the kind's name, e.g. EEnumKind.DATA_TYPE is found under
        ' "DATA_TYPE"; the cast expects the CList stored there by InitEnumDt.
        Return DirectCast( _
            m_lstEnumKindList.Item(v_eEnumKind.ToString), CList)

    End Function

    ''' <summary>
    ''' 列挙の指定キーの和訳を得る
    ''' </summary>
    Public Function GetEnumDscn(ByVal v_eEnumKind As EEnumKind, _
            ByVal v_sEnumVal As String) As String

        ' The value must be the integer text used as the key; for DATA_TYPE, "3" is DataType.U4
        ' and gives the title "U4".
        Dim oEnumVal As EnumVal = DirectCast( _
            GetSelectionDt(v_eEnumKind).Item(v_sEnumVal), _
            EnumVal)

        ' An empty string comes back when the lookup yields Nothing.
        If (IsNothing(oEnumVal)) Then
            Return ""
        Else
            Return oEnumVal.Title
        End If

    End Function

    ''' <summary>
    ''' 列挙値の初期化
    ''' </summary>
    Public Sub InitEnumDt()

        ' Titles that are not fixed literals are read from these resource singletons, so the text
        ' shown for those choices follows the resources.
        Dim oWordRes As CComWordRes = CComWordRes.Inst
        Dim oMainWordRes As CMainWordRes = CMainWordRes.Inst
        Dim oMdlWordRes As CWordRes = CWordRes.Inst
        Dim oMsgResDt As CMsgResDt = CMsgResDt.Inst

        With m_lstEnumKindList

            Dim lstVal As CList

            '入出力種別-------------------------------------------------
            lstVal = New CList
            ' Keys are built as CStr(CInt(member)); IoKind.IO is the third member, value 2, so it
            ' is stored under "2" with the title "I/O".
            pAddToValList(lstVal, CStr(CInt(IoKind.I)), "I")
            pAddToValList(lstVal, CStr(CInt(IoKind.O)), "O")
            pAddToValList(lstVal, CStr(CInt(IoKind.IO)), "I/O")
            .Add(lstVal, EEnumKind.IO_KIND.ToString)

            'アクセスモード定義-------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(AccessMode.VAR)), _
                oWordRes.VARIABLE)
            pAddToValList(lstVal, CStr(CInt(AccessMode.FUNC)), _
                oWordRes.FUNC)
            .Add(lstVal, EEnumKind.ACCESS_MODE.ToString)

            '外部データ型定義モード-------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(OuterDtDefMode.PfDef)), _
                oMsgResDt.PF_MDL_DEF)
            pAddToValList(lstVal, CStr(CInt(OuterDtDefMode.UsrDef)), _
                oMsgResDt.USER_DEF)
            .Add(lstVal, EEnumKind.OUTER_DT_DEF_MODE.ToString)

            'アプリ内のデータ型定義モード-------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(InnerDtDefMode.InnerDef)), _
                oMsgResDt.INTR_DEF)
            pAddToValList(lstVal, CStr(CInt(InnerDtDefMode.UsrDef)), _
                oMsgResDt.USER_DEF)
            .Add(lstVal, EEnumKind.INNER_DT_DEF_MODE.ToString)

            'データ種別------------------------------------------------
            lstVal = New CList
            ' Keys follow DataType's declaration order from Bool at "0" to Enm at "13", and each
            ' title is a short fixed type name.
            pAddToValList(lstVal, CStr(CInt(DataType.Bool)), "BO")
            pAddToValList(lstVal, CStr(CInt(DataType.UC)), "UC")
            pAddToValList(lstVal, CStr(CInt(DataType.U2)), "U2")
            pAddToValList(lstVal, CStr(CInt(DataType.U4)), "U4")
            pAddToValList(lstVal, CStr(CInt(DataType.U8)), "U8")
            pAddToValList(lstVal, CStr(CInt(DataType.SC)), "SC")
            pAddToValList(lstVal, CStr(CInt(DataType.S2)), "S2")
            pAddToValList(lstVal, CStr(CInt(DataType.S4)), "S4")
            pAddToValList(lstVal, CStr(CInt(DataType.S8)), "S8")
            pAddToValList(lstVal, CStr(CInt(DataType.FLT)), "FLT")
            pAddToValList(lstVal, CStr(CInt(DataType.DBL)), "DBL")
            pAddToValList(lstVal, CStr(CInt(DataType.CH)), "CH")
            pAddToValList(lstVal, CStr(CInt(DataType.Void)), "void")
            pAddToValList(lstVal, CStr(CInt(DataType.Enm)), "enum")
            .Add(lstVal, EEnumKind.DATA_TYPE.ToString)

            'データ種別------------------------------------------------
            lstVal = New CList
            ' DataType2 has its own numbering: S2 is value 2 titled "int" and S4 is value 3 titled
            ' "long", so the same key stands for different types in DATA_TYPE and DATA_TYPE2.
            pAddToValList(lstVal, CStr(CInt(DataType2.Bool)), "boolean")
            pAddToValList(lstVal, CStr(CInt(DataType2.SC)), "char")
            pAddToValList(lstVal, CStr(CInt(DataType2.S2)), "int")
            pAddToValList(lstVal, CStr(CInt(DataType2.S4)), "long")
            pAddToValList(lstVal, CStr(CInt(DataType2.FLT)), "float")
            pAddToValList(lstVal, CStr(CInt(DataType2.DBL)), "double")
            pAddToValList(lstVal, CStr(CInt(DataType2.Void)), "void")
            .Add(lstVal, EEnumKind.DATA_TYPE2.ToString)

            '定義モード
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(DefineMode.Define)), "define")
            pAddToValList(lstVal, CStr(CInt(DefineMode.Enm)), "enum")
            .Add(lstVal, EEnumKind.DEFINE_MODE.ToString)

            '時間単位------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(TimeUnit.Msec)), "msec")
            pAddToValList(lstVal, CStr(CInt(TimeUnit.Usec)), "usec")
            .Add(lstVal, EEnumKind.TIME_UNIT.ToString)

            'レベル種別------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(LevelKind.High)), oWordRes.HIGH)
            pAddToValList(lstVal, CStr(CInt(LevelKind.Low)), oWordRes.LOW)
            .Add(lstVal, EEnumKind.LEVEL_KIND.ToString)

            'AndOr------------------------------------------------
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(AndOr.KindAnd)), "AND")
            pAddToValList(lstVal, CStr(CInt(AndOr.KindOr)), "OR")
            .Add(lstVal, EEnumKind.AND_OR.ToString)

            '入力モード
            lstVal = New CList
            ' InputMode.RDO gets no entry here, so it never appears among the INPUT_MODE choices.
            pAddToValList(lstVal, CStr(CInt(InputMode.TXT)), oWordRes.TEXT_BOX)
            pAddToValList(lstVal, CStr(CInt(InputMode.SLCT)), oWordRes.PULL_DN_LIST)
            pAddToValList(lstVal, CStr(CInt(InputMode.CHK)), oWordRes.CHK_BOX)
            .Add(lstVal, EEnumKind.INPUT_MODE.ToString)

            'タスク実行モード
            lstVal = New CList
            pAddToValList(lstVal, CStr(CInt(TaskExecMode.Flag)), oMdlWordRes.PF_ATTR_START_FLAG)
            pAddToValList(lstVal, CStr(CInt(TaskExecMode.Interrupt)), oMdlWordRes.PF_ATTR_START_INTERRUPT)
            .Add(lstVal, EEnumKind.TASK_EXEC_MODE.ToString)

            '開発言語----------------------------------------------------
            lstVal = New CList
            ' JAVA goes in first under key "3", then C_LNG under key "0"; ARDUINO and GAINER are
            ' left out of the platform choices.
            pAddToValList(lstVal, CStr(CInt(EGenLang.JAVA)), "Java")
            pAddToValList(lstVal, CStr(CInt(EGenLang.C_LNG)), oMainWordRes.PLATFORM_C)
            .Add(lstVal, EEnumKind.PLATFORM.ToString)

        End With

    End Sub

    ''' <summary>
    ''' 選択肢を設定
    ''' </summary>
    Private Sub pAddToValList( _
            ByVal v_lstVal As CList, _
            ByVal v_skey As String, _
            ByVal v_sTitle As String)

        ' The same key text goes into the EnumVal and serves as its lookup key in the list, so an
        ' entry's Key matches the key it is found under.
        v_lstVal.Add( _
            New EnumVal(v_skey, v_sTitle), v_skey)
    End Sub

    ''' <summary>
    ''' 列挙の情報
    ''' </summary>
    Public Class EnumVal
        ''' <summary>
        ''' Key and title are set only here and exposed read-only, so an EnumVal does not change
        ''' after it is built.
        ''' </summary>
        Public Sub New( _
            ByVal v_sKey As String, _
            ByVal v_sTitle As String)

            m_sKey = v_sKey
            m_sTitle = v_sTitle
        End Sub

        ReadOnly Property Key() As String
            Get
                Return m_sKey
            End Get
        End Property

        ReadOnly Property Title() As String
            Get
                Return m_sTitle
            End Get
        End Property

        Private m_sKey As String = ""
        Private m_sTitle As String = ""

    End Class

    ''' <summary>
    ''' 入出力種別
    ''' </summary>
    Public Enum IoKind
        ''' <summary>
        ''' Values 0, 1 and 2 in declaration order become the IO_KIND keys.
        ''' </summary>
        I
        O
        IO
    End Enum

    ''' <summary>
    ''' PfDef and UsrDef become keys "0" and "1" of OUTER_DT_DEF_MODE.
    ''' </summary>
    Public Enum OuterDtDefMode

        ''' <summary>
        ''' プロジェクトのモデルの関数を使用
        ''' </summary>
        PfDef

        ''' <summary>
        ''' ユーザ定義
        ''' </summary>
        UsrDef

    End Enum

    ''' <summary>
    ''' InnerDef and UsrDef become keys "0" and "1" of INNER_DT_DEF_MODE, sharing the user-defined
    ''' title with the outer list.
    ''' </summary>
    Public Enum InnerDtDefMode

        ''' <summary>
        ''' 内部の関数を使用
        ''' </summary>
        InnerDef

        ''' <summary>
        ''' ユーザ定義
        ''' </summary>
        UsrDef

    End Enum

    ''' <summary>
    ''' VAR and FUNC become keys "0" and "1" of ACCESS_MODE.
    ''' </summary>
    Public Enum AccessMode

        ''' <summary>
        ''' 変数アクセス
        ''' </summary>
        VAR

        ''' <summary>
        ''' 関数
        ''' </summary>
        FUNC

    End Enum

    ''' <summary>
    ''' タイマー関数種別
    ''' </summary>
    Public Enum TmrFuncKind
        ''' <summary>
        ''' InitEnumDt builds no choice list for these timer values.
        ''' </summary>
        FuncEnable
        FuncDisable
        FuncStart
        FuncStop
        FuncRestart
    End Enum

    ''' <summary>
    ''' レベル種別
    ''' </summary>
    Public Enum LevelKind
        ''' <summary>
        ''' High and Low become keys "0" and "1" of LEVEL_KIND.
        ''' </summary>
        High
        Low
    End Enum

    ''' <summary>
    ''' 割り込み関数種別
    ''' </summary>
    Public Enum IntFuncKind
        ''' <summary>
        ''' InitEnumDt builds no choice list for these values.
        ''' </summary>
        Enable
        Disable
    End Enum

    ''' <summary>
    ''' 時間単位
    ''' </summary>
    Public Enum TimeUnit
        ''' <summary>
        ''' Msec and Usec become keys "0" and "1" of TIME_UNIT.
        ''' </summary>
        Msec
        Usec
    End Enum

    ''' <summary>
    ''' 変数型
    ''' </summary>
    Public Enum DataType

        ''' <summary>
        ''' Bool
        ''' </summary>
        Bool

        ''' <summary>
        ''' 符号なし1バイト
        ''' </summary>
        UC

        ''' <summary>
        ''' 符号なし2バイト
        ''' </summary>
        U2

        ''' <summary>
        ''' 符号なし4バイト
        ''' </summary>
        U4

        ''' <summary>
        ''' 符号なし8バイト
        ''' </summary>
        U8

        ''' <summary>
        ''' 符号付き1バイト
        ''' </summary>
        SC

        ''' <summary>
        ''' 符号付き2バイト
        ''' </summary>
        S2

        ''' <summary>
        ''' 符号付き4バイト
        ''' </summary>
        S4

        ''' <summary>
        ''' 符号付き8バイト
        ''' </summary>
        S8

        ''' <summary>
        ''' 小数点
        ''' </summary>
        FLT

        ''' <summary>
        ''' 精度のある小数点
        ''' </summary>
        DBL

        ''' <summary>
        ''' 1バイトの文字型
        ''' </summary>
        CH

        ''' <summary>
        ''' void
        ''' </summary>
        Void

        ''' <summary>
        ''' 列挙
        ''' </summary>
        Enm

    End Enum

    ''' <summary>
    ''' 変数型
    ''' </summary>
    Public Enum DataType2

        ''' <summary>
        ''' Bool
        ''' </summary>
        Bool

        ''' <summary>
        ''' 1バイト
        ''' </summary>
        SC

        ''' <summary>
        ''' 2バイト
        ''' </summary>
        S2

        ''' <summary>
        ''' 4バイト
        ''' </summary>
        S4

        ''' <summary>
        ''' 小数点
        ''' </summary>
        FLT

        ''' <summary>
        ''' 精度のある小数点
        ''' </summary>
        DBL

        ''' <summary>
        ''' void
        ''' </summary>
        Void

    End Enum

    ''' <summary>
    ''' タスク実行モード
    ''' </summary>
    Public Enum TaskExecMode

        ''' <summary>
        ''' フラグ
        ''' </summary>
        Flag

        ''' <summary>
        ''' OS割り込み
        ''' </summary>
        Interrupt

    End Enum

    ''' <summary>
    ''' 入力モード
    ''' </summary>
    Public Enum InputMode

        ''' <summary>
        ''' テキストボックス
        ''' </summary>
        TXT

        ''' <summary>
        ''' コンボ
        ''' </summary>
        SLCT

        ''' <summary>
        ''' チェックボックス
        ''' </summary>
        CHK

        ''' <summary>
        ''' ラジオボタン
        ''' </summary>
        RDO

    End Enum

    ''' <summary>
    ''' AND/OR
    ''' </summary>
    Public Enum AndOr
        ''' <summary>
        ''' KindAnd and KindOr become keys "0" and "1" of AND_OR.
        ''' </summary>
        KindAnd
        KindOr
    End Enum

    ''' <summary>
    ''' 定義モード
    ''' </summary>
    Public Enum DefineMode
        ''' <summary>
        ''' Define and Enm become keys "0" and "1" of DEFINE_MODE, which is separate from
        ''' DataType.Enm at "13".
        ''' </summary>
        Define
        Enm
    End Enum

    ''' <summary>
    ''' 開発言語
    ''' </summary>
    Public Enum EGenLang
        ''' <summary>
        ''' Declaration order gives C_LNG 0, ARDUINO 1, GAINER 2 and JAVA 3, which are the PLATFORM
        ''' keys; inserting or reordering members would shift them.
        ''' </summary>
        C_LNG
        ARDUINO
        GAINER
        JAVA
    End Enum

End Class
