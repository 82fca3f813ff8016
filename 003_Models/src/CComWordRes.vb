' Supplies the application's two-language UI vocabulary. Each term is a two-element string array
' with the Japanese text at index 0 and the English text at index 1. Each accessor returns the
' element chosen by pLang, which is inherited from CComResBase. Every accessor reads through the
' shared instance m_oRes, which Inst creates and initialises on first use, so callers should
' obtain the object through Inst before looking up any term. A few entries are templates
' containing an @1 placeholder, and only IMPORT_ANY fills one in here, by handing its template to
' CMsgMgr.MakeMsg. Adding a term means adding an array with both languages in the same order, plus
' an accessor that indexes it with pLang.
Imports Util

Partial Public Class CComWordRes
    Inherits CComResBase

    ''' <summary>
    ''' Holds the one instance that Inst hands out. It stays Nothing until Inst is first read. Every
    ''' accessor below dereferences m_oRes rather than Me, so this object's arrays and its pLang
    ''' decide every lookup, whichever reference the call was made on.
    ''' </summary>
    Private Shared m_oRes As CComWordRes

    ''' <summary>
    ''' Creates the object lazily. The first read constructs it, and the field initializers below
    ''' fill every string array during construction; Init from the base class then runs. Every later
    ''' read returns that same object without running Init again.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CComWordRes
        Get
            If IsNothing(m_oRes) Then
                m_oRes = New CComWordRes()
                ' m_oRes is assigned before Init runs, so any read of Inst made while Init is
                ' running returns this same object instead of constructing a second one.
                m_oRes.Init()
            End If

            ' From here on, callers share one object, so a change to pLang on it switches the
            ' language of every term at once.
            Return m_oRes
        End Get
    End Property

    ''' <summary>
    ''' The constructor is private, so in this file the only construction is the one inside Inst.
    ''' The empty body relies on the field initializers for all the text, and any further setup is
    ''' left to Init.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Every array below follows the same layout: index 0 holds the Japanese text and index 1 the
    ''' English text. With pLang = 1, CREATE_NEW returns "New"; with pLang = 0 it returns the
    ''' Japanese entry.
    ''' </summary>
    Private m_saNew As String() = {"新規", "New"}
    Public Function CREATE_NEW() As String
        ' pLang is used directly as the array index, so it must be 0 or 1 for these two-element
        ' tables. Any other value throws IndexOutOfRangeException, here and in every accessor in
        ' the class.
        Return m_oRes.m_saNew(m_oRes.pLang)
    End Function

    Private m_saEdit As String() = {"編集", "Edit"}
    Public Function EDIT() As String
        Return m_oRes.m_saEdit(m_oRes.pLang)
    End Function

    Private m_saDelete As String() = {"削除", "Delete"}
    Public Function DELETE() As String
        Return m_oRes.m_saDelete(m_oRes.pLang)
    End Function

    Private m_saDeleteSome As String() = {"@1を削除", "Delete @1"}
    Public Function DELETE_SOME() As String
        ' Returns the template with @1 still unfilled, for example "Delete @1" when pLang = 1.
        ' Substituting the placeholder is left to the caller, unlike IMPORT_ANY, which fills its
        ' template itself.
        Return m_oRes.m_saDeleteSome(m_oRes.pLang)
    End Function

    Private m_saAdd As String() = {"追加", "Add"}
    Public Function ADD() As String
        Return m_oRes.m_saAdd(m_oRes.pLang)
    End Function
    Private m_saAddSome As String() = {"@1を追加", "Add @1"}
    Public Function ADD_SOME() As String
        Return m_oRes.m_saAddSome(m_oRes.pLang)
    End Function

    Private m_saAssign As String() = {"割り当て", "Assign"}
    ''' <summary>
    ''' Written as a read-only property rather than a function, so callers read ASSIGN without
    ''' parentheses. The lookup is still the same pLang index into the array.
    ''' </summary>
    Public ReadOnly Property ASSIGN() As String
        Get
            Return m_oRes.m_saAssign(m_oRes.pLang)
        End Get
    End Property

    Private m_saRelease As String() = {"解放", "Release"}
    ''' <summary>
    ''' RELEASE and ASSIGN use different member kinds, so code that calls both writes ASSIGN as a
    ''' property and RELEASE() as a function.
    ''' </summary>
    Public Function RELEASE() As String
        Return m_oRes.m_saRelease(m_oRes.pLang)
    End Function

    Private m_saCut As String() = {"切り取り", "Cut"}
    Public Function CUT() As String
        Return m_oRes.m_saCut(m_oRes.pLang)
    End Function

    Private m_saCopy As String() = {"コピー", "Copy"}
    Public Function COPY() As String
        Return m_oRes.m_saCopy(m_oRes.pLang)
    End Function

    Private m_saPaste As String() = {"貼り付け", "Paste"}
    Public Function PASTE() As String
        Return m_oRes.m_saPaste(m_oRes.pLang)
    End Function

    Private m_saUndo As String() = {"元に戻す", "Undo"}
    Public Function UNDO() As String
        Return m_oRes.m_saUndo(m_oRes.pLang)
    End Function

    Private m_saRedo As String() = {"やり直し", "Redo"}
    Public Function REDO() As String
        Return m_oRes.m_saRedo(m_oRes.pLang)
    End Function

    Private m_saReplace As String() = {"置換", "Replace"}
    Public Function REPLACE() As String
        Return m_oRes.m_saReplace(m_oRes.pLang)
    End Function

    Private m_saExchange As String() = {"入れ替え", "Exchange"}
    Public Function EXCHANGE() As String
        Return m_oRes.m_saExchange(m_oRes.pLang)
    End Function

    Private m_saMove As String() = {"移動", "Move"}
    Public Function MOVE() As String
        Return m_oRes.m_saMove(m_oRes.pLang)
    End Function

    Private m_saInvalid As String() = {"無効", "Invalid"}
    ''' <summary>
    ''' INVALID and AVAILABLE are separate arrays. Changing the wording of one leaves the other
    ''' unchanged in both languages.
    ''' </summary>
    Public Function INVALID() As String
        Return m_oRes.m_saInvalid(m_oRes.pLang)
    End Function

    Private m_saAvailable As String() = {"有効", "Available"}
    Public Function AVAILABLE() As String
        Return m_oRes.m_saAvailable(m_oRes.pLang)
    End Function

    Private m_saKind As String() = {"種別", "Kind"}
    Public Function KIND() As String
        Return m_oRes.m_saKind(m_oRes.pLang)
    End Function

    Private m_saBaseData As String() = {"元データ", "Base Data"}
    Public Function BASE_DATA() As String
        Return m_oRes.m_saBaseData(m_oRes.pLang)
    End Function

    Private m_saChk As String() = {"チェック", "Check"}
    Public Function CHECK() As String
        Return m_oRes.m_saChk(m_oRes.pLang)
    End Function

    Private m_saClear As String() = {"クリア", "Clear"}
    Public Function CLEAR() As String
        Return m_oRes.m_saClear(m_oRes.pLang)
    End Function

    Private m_saChange As String() = {"変更", "Change"}
    Public Function CHANGE() As String
        Return m_oRes.m_saChange(m_oRes.pLang)
    End Function

    Private m_saClose As String() = {"閉じる", "Close"}
    Public Function CLOSE() As String
        Return m_oRes.m_saClose(m_oRes.pLang)
    End Function

    Private m_saTextInput As String() = {"テキスト入力", "Text Input"}
    Public Function TEXT_INPUT() As String
        Return m_oRes.m_saTextInput(m_oRes.pLang)
    End Function

    Private m_saValSelect As String() = {"値選択", "Value Select"}
    Public Function VAL_SELECT() As String
        Return m_oRes.m_saValSelect(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Its Japanese text is the same as in m_saSettingValue below; only the English entries differ.
    ''' In Japanese mode, SETTINGS and SETTING_VALUE therefore render identically.
    ''' </summary>
    Private m_saSettings As String() = {"設定値", "Settings"}
    Public Function SETTINGS() As String
        Return m_oRes.m_saSettings(m_oRes.pLang)
    End Function

    Private m_saSettingValue As String() = {"設定値", "Setting Value"}
    ''' <summary>
    ''' With pLang = 1 this returns "Setting Value" while SETTINGS returns "Settings"; with pLang =
    ''' 0 both return the same Japanese string.
    ''' </summary>
    Public Function SETTING_VALUE() As String
        Return m_oRes.m_saSettingValue(m_oRes.pLang)
    End Function

    Private m_saNoSetting As String() = {"未設定", "No setting"}
    Public Function NO_SETTING() As String
        Return m_oRes.m_saNoSetting(m_oRes.pLang)
    End Function

    Private m_saParam As String() = {"パラメータ", "Parameter"}
    Public Function PARAMETER() As String
        Return m_oRes.m_saParam(m_oRes.pLang)
    End Function

    Private m_saPriority As String() = {"プライオリティ", "Priority"}
    Public Function PRIORITY() As String
        Return m_oRes.m_saPriority(m_oRes.pLang)
    End Function

    Private m_saSelectionItem As String() = {"選択項目", "Choices"}
    Public Function SELECTION_ITEM() As String
        Return m_oRes.m_saSelectionItem(m_oRes.pLang)
    End Function

    Private m_saMacro As String() = {"マクロ", "Macro"}
    Public Function MACRO() As String
        Return m_oRes.m_saMacro(m_oRes.pLang)
    End Function

    Private m_saModeling As String() = {"モデリング", "Modeling"}
    Public Function MODELING() As String
        Return m_oRes.m_saModeling(m_oRes.pLang)
    End Function

    Private m_saAuto As String() = {"自動", "Auto"}
    ''' <summary>
    ''' The brackets let the keyword Auto serve as the method name. Callers still reach it as a
    ''' normal member of the instance.
    ''' </summary>
    Public Function [AUTO]() As String
        Return m_oRes.m_saAuto(m_oRes.pLang)
    End Function

    Private m_saReadOnly As String() = {"読み取り専用", "ReadOnly"}
    Public Function READ_ONLY() As String
        Return m_oRes.m_saReadOnly(m_oRes.pLang)
    End Function

    Private m_saAll As String() = {"全て", "All"}
    Public Function ALL() As String
        Return m_oRes.m_saAll(m_oRes.pLang)
    End Function

    Private m_saMode As String() = {"モード", "Mode"}
    Public Function MODE() As String
        Return m_oRes.m_saMode(m_oRes.pLang)
    End Function

    Private m_saFunc As String() = {"関数", "Function"}
    Public Function FUNC() As String
        Return m_oRes.m_saFunc(m_oRes.pLang)
    End Function

    Private m_saFuncNm As String() = {"関数名", "Function Name"}
    Public Function FUNC_NM() As String
        Return m_oRes.m_saFuncNm(m_oRes.pLang)
    End Function

    Private m_saFuncDclr As String() = {"関数宣言", "Function Declaration"}
    Public Function FUNC_DCLR() As String
        Return m_oRes.m_saFuncDclr(m_oRes.pLang)
    End Function

    Private m_saVal As String() = {"値", "Value"}
    Public Function VAL() As String
        Return m_oRes.m_saVal(m_oRes.pLang)
    End Function

    Private m_saValNm As String() = {"値の名称", "Value Name"}
    Public Function VAL_NM() As String
        Return m_oRes.m_saValNm(m_oRes.pLang)
    End Function


    Private m_saMacroFunc As String() = {"マクロ関数", "Macro Function"}
    Public Function MACRO_FUNC() As String
        Return m_oRes.m_saMacroFunc(m_oRes.pLang)
    End Function

    Private m_saFuncList As String() = {"関数一覧", "Function List"}
    Public Function FUNC_LIST() As String
        Return m_oRes.m_saFuncList(m_oRes.pLang)
    End Function

    Private m_saPragma As String() = {"プラグマ", "Pragma"}
    Public Function PRAGMA() As String
        Return m_oRes.m_saPragma(m_oRes.pLang)
    End Function

    Private m_saInclude As String() = {"インクルード", "Include"}
    ''' <summary>
    ''' Callers must use the name INCUDE exactly as spelled. It returns the entry from m_saInclude.
    ''' </summary>
    Public Function INCUDE() As String
        Return m_oRes.m_saInclude(m_oRes.pLang)
    End Function

    Private m_saDtType As String() = {"データ型", "Data Type"}
    Public Function DT_TYPE() As String
        Return m_oRes.m_saDtType(m_oRes.pLang)
    End Function

    Private m_saDtDclr As String() = {"データ宣言", "Data Declaration"}
    Public Function DT_DCLR() As String
        Return m_oRes.m_saDtDclr(m_oRes.pLang)
    End Function

    Private m_saNoDclr As String() = {"宣言無し", "No Declaration"}
    Public Function NO_DCLR() As String
        Return m_oRes.m_saNoDclr(m_oRes.pLang)
    End Function

    Private m_saConst As String() = {"定数", "Const"}
    ''' <summary>
    ''' CNST returns the Const term. Const itself is a reserved word in VB, so it cannot be used as
    ''' the member name.
    ''' </summary>
    Public Function CNST() As String
        Return m_oRes.m_saConst(m_oRes.pLang)
    End Function

    Private m_saMapping As String() = {"マッピング", "Mapping"}
    Public Function MAPPING() As String
        Return m_oRes.m_saMapping(m_oRes.pLang)
    End Function

    Private m_saLink As String() = {"リンク", "Link"}
    Public Function LINK() As String
        Return m_oRes.m_saLink(m_oRes.pLang)
    End Function

    Private m_saExternal As String() = {"外部", "External"}
    Public Function EXTERNAL() As String
        Return m_oRes.m_saExternal(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' MOVE_UP, MOVE_DOWN, UP_TO_TOP and DOWN_TO_BOTTOM each have their own array, so the short and
    ''' the "to top/bottom" labels can be reworded independently.
    ''' </summary>
    Private m_saMoveUp As String() = {"上へ", "Move up"}
    Public Function MOVE_UP() As String
        Return m_oRes.m_saMoveUp(m_oRes.pLang)
    End Function

    Private m_saMoveDown As String() = {"下へ", "Move down"}
    Public Function MOVE_DOWN() As String
        Return m_oRes.m_saMoveDown(m_oRes.pLang)
    End Function

    Private m_saUpToTop As String() = {"一番上に移動", "Move up to top"}
    Public Function UP_TO_TOP() As String
        Return m_oRes.m_saUpToTop(m_oRes.pLang)
    End Function

    Private m_saDownToBottom As String() = {"一番下に移動", "Move down to bottom"}
    Public Function DOWN_TO_BOTTOM() As String
        Return m_oRes.m_saDownToBottom(m_oRes.pLang)
    End Function

    Private m_saHigh As String() = {"高", "High"}
    Public Function HIGH() As String
        Return m_oRes.m_saHigh(m_oRes.pLang)
    End Function

    Private m_saLow As String() = {"低", "Low"}
    Public Function LOW() As String
        Return m_oRes.m_saLow(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' The four DIR_ entries are one-word direction labels. They are kept apart from TO_LEFT and
    ''' TO_RIGHT further down, whose text differs in both languages.
    ''' </summary>
    Private m_saDirRight As String() = {"右", "Right"}
    Public Function DIR_RIGHT() As String
        Return m_oRes.m_saDirRight(m_oRes.pLang)
    End Function

    Private m_saDirLeft As String() = {"左", "Left"}
    Public Function DIR_LEFT() As String
        Return m_oRes.m_saDirLeft(m_oRes.pLang)
    End Function

    Private m_saDirUp As String() = {"上", "Up"}
    Public Function DIR_UP() As String
        Return m_oRes.m_saDirUp(m_oRes.pLang)
    End Function

    Private m_saDirDown As String() = {"下", "Down"}
    Public Function DIR_DOWN() As String
        Return m_oRes.m_saDirDown(m_oRes.pLang)
    End Function


    Private m_saNothing As String() = {"無し", "Nothing"}
    ''' <summary>
    ''' Nothing is a reserved word in VB, so the method carries a trailing underscore and is called
    ''' as NOTHING_().
    ''' </summary>
    Public Function NOTHING_() As String
        Return m_oRes.m_saNothing(m_oRes.pLang)
    End Function

    Private m_saFix As String() = {"固定", "Fix"}
    Public Function FIX() As String
        Return m_oRes.m_saFix(m_oRes.pLang)
    End Function

    Private m_saRangeStart As String() = {"範囲開始", "Range Start"}
    Public Function RANGE_START() As String
        Return m_oRes.m_saRangeStart(m_oRes.pLang)
    End Function

    Private m_saRangeEnd As String() = {"範囲終了", "Range End"}
    Public Function RANGE_END() As String
        Return m_oRes.m_saRangeEnd(m_oRes.pLang)
    End Function

    Private m_saImpossible As String() = {"不可", "Impossible"}
    Public Function IMPOSSIBLE() As String
        Return m_oRes.m_saImpossible(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' The English entry is the arrow-like "&lt;-" rather than a word, while the Japanese entry has
    ''' the same text as m_saInsert. BTN_INSERT and INSERT therefore differ only in English mode.
    ''' </summary>
    Private m_saBtnInsert As String() = {"挿入", "<-"}
    Public Function BTN_INSERT() As String
        Return m_oRes.m_saBtnInsert(m_oRes.pLang)
    End Function

    Private m_saInsert As String() = {"挿入", "Insert"}
    Public Function INSERT() As String
        Return m_oRes.m_saInsert(m_oRes.pLang)
    End Function

    Private m_saInsertSome As String() = {"@1を挿入", "Insert @1"}
    Public Function INSERT_SOME() As String
        ' Like DELETE_SOME, this returns the template with @1 unfilled, for example "Insert @1"
        ' when pLang = 1.
        Return m_oRes.m_saInsertSome(m_oRes.pLang)
    End Function

    Private m_saImport As String() = {"インポート", "Import"}
    ''' <summary>
    ''' IMPORT is a read-only property, so it is read without parentheses, like ASSIGN.
    ''' </summary>
    Public ReadOnly Property IMPORT() As String
        Get
            Return m_oRes.m_saImport(m_oRes.pLang)
        End Get
    End Property

    Private m_saImportAny As String() = {"@1のインポート", "Import @1"}
    ''' <summary>
    ''' Declared Default, so indexing an instance with a string, for example oWords("Data") where
    ''' oWords holds Inst, invokes this property. Being ReadOnly, it can only be read, never
    ''' assigned.
    ''' </summary>
    Default Public ReadOnly Property IMPORT_ANY(ByVal v_sTarget As String) As String
        Get
            ' Selects the template by pLang, then passes it to CMsgMgr.MakeMsg together with the
            ' target and two empty strings, and returns whatever MakeMsg produces. With pLang = 1
            ' and v_sTarget = "Data", the template handed over is "Import @1".
            Return CMsgMgr.MakeMsg(m_oRes.m_saImportAny(m_oRes.pLang), v_sTarget, "", "")
        End Get
    End Property


    Private m_saExport As String() = {"エクスポート", "Export"}
    ''' <summary>
    ''' Property form, like IMPORT, so callers pair EXPORT and IMPORT with the same syntax.
    ''' </summary>
    Public ReadOnly Property EXPORT() As String
        Get
            Return m_oRes.m_saExport(m_oRes.pLang)
        End Get
    End Property

    Private m_saEffector As String() = {"エフェクタ", "Effector"}
    ''' <summary>
    ''' Also a read-only property. EFFECTOR is read without parentheses, unlike the neighbouring
    ''' HEADER() function.
    ''' </summary>
    Public ReadOnly Property EFFECTOR() As String
        Get
            Return m_oRes.m_saEffector(m_oRes.pLang)
        End Get
    End Property

    Private m_saHeader As String() = {"ヘッダ", "Header"}
    Public Function HEADER() As String
        Return m_oRes.m_saHeader(m_oRes.pLang)
    End Function

    Private m_saUnit As String() = {"単位", "Unit"}
    Public Function UNIT() As String
        Return m_oRes.m_saUnit(m_oRes.pLang)
    End Function

    Private m_saCount As String() = {"カウント", "Count"}
    Public Function COUNT() As String
        Return m_oRes.m_saCount(m_oRes.pLang)
    End Function

    Private m_saCounter As String() = {"カウンタ", "Counter"}
    Public Function COUNTER() As String
        Return m_oRes.m_saCounter(m_oRes.pLang)
    End Function

    Private m_saInterrupt As String() = {"割込み", "Interrupt"}
    Public Function INTERRUPT() As String
        Return m_oRes.m_saInterrupt(m_oRes.pLang)
    End Function

    Private m_saTarget As String() = {"対象", "Target"}
    Public Function TARGET() As String
        Return m_oRes.m_saTarget(m_oRes.pLang)
    End Function

    Private m_saSettingTarget As String() = {"設定対象", "Setting target"}
    ''' <summary>
    ''' The SETTING_TARGET, TARGET_DATA, TARGET_DATA_SELECT and TARGET_ITEM entries each hold their
    ''' own full phrase. Nothing is composed from TARGET at run time, so each phrase must be edited
    ''' on its own.
    ''' </summary>
    Public Function SETTING_TARGET() As String
        Return m_oRes.m_saSettingTarget(m_oRes.pLang)
    End Function

    Private m_saTargetData As String() = {"対象データ", "Target data"}
    Public Function TARGET_DATA() As String
        Return m_oRes.m_saTargetData(m_oRes.pLang)
    End Function

    Private m_saTargetDataSelect As String() = {"対象データの選択", "Target data select"}
    Public Function TARGET_DATA_SELECT() As String
        Return m_oRes.m_saTargetDataSelect(m_oRes.pLang)
    End Function

    Private m_saTargetItem As String() = {"対象項目", "Target item"}
    Public Function TARGET_ITEM() As String
        Return m_oRes.m_saTargetItem(m_oRes.pLang)
    End Function

    Private m_saCondition As String() = {"条件", "Condition"}
    Public Function CONDITION() As String
        Return m_oRes.m_saCondition(m_oRes.pLang)
    End Function

    Private m_saPattern As String() = {"パターン", "Pattern"}
    Public Function PATTERN() As String
        Return m_oRes.m_saPattern(m_oRes.pLang)
    End Function

    Private m_saLogicalOperator As String() = {"論理演算子", "Logical operator"}
    Public Function LOGICAL_OPERATOR() As String
        Return m_oRes.m_saLogicalOperator(m_oRes.pLang)
    End Function

    Private m_saExclusion As String() = {"排他", "Exclusion"}
    Public Function EXCLUSION() As String
        Return m_oRes.m_saExclusion(m_oRes.pLang)
    End Function

    Private m_saToFront As String() = {"最前面へ移動", "To Front"}
    ''' <summary>
    ''' TO_FRONT and TO_BACK are z-order labels. In Japanese they read as moving to the frontmost or
    ''' backmost position, while the English text stays short.
    ''' </summary>
    Public Function TO_FRONT() As String
        Return m_oRes.m_saToFront(m_oRes.pLang)
    End Function

    Private m_saToBack As String() = {"最背面へ移動", "To Back"}
    Public Function TO_BACK() As String
        Return m_oRes.m_saToBack(m_oRes.pLang)
    End Function

    Private m_saToLeft As String() = {"左へ", "To Left"}
    Public Function TO_LEFT() As String
        Return m_oRes.m_saToLeft(m_oRes.pLang)
    End Function

    Private m_saToRight As String() = {"右へ", "To Right"}
    Public Function TO_RIGHT() As String
        Return m_oRes.m_saToRight(m_oRes.pLang)
    End Function

    Private m_saConfiguration As String() = {"構成情報", "Configuration"}
    Public Function CONFIGURATION() As String
        Return m_oRes.m_saConfiguration(m_oRes.pLang)
    End Function

    Private m_saProject As String() = {"プロジェクト", "Project"}
    Public Function PROJECT() As String
        Return m_oRes.m_saProject(m_oRes.pLang)
    End Function

    Private m_saFile As String() = {"ファイル", "File"}
    Public Function FILE() As String
        Return m_oRes.m_saFile(m_oRes.pLang)
    End Function

    Private m_saFolder As String() = {"フォルダ", "Folder"}
    Public Function FOLDER() As String
        Return m_oRes.m_saFolder(m_oRes.pLang)
    End Function

    Private m_saFileNm As String() = {"ファイル名", "File Name"}
    Public Function FILE_NM() As String
        Return m_oRes.m_saFileNm(m_oRes.pLang)
    End Function

    Private m_saTag As String() = {"タグ", "Tag"}
    Public Function TAG() As String
        Return m_oRes.m_saTag(m_oRes.pLang)
    End Function

    Private m_saGen As String() = {"生成", "Generate"}
    Public Function GEN() As String
        Return m_oRes.m_saGen(m_oRes.pLang)
    End Function

    Private m_saVariable As String() = {"変数", "Variable"}
    Public Function VARIABLE() As String
        Return m_oRes.m_saVariable(m_oRes.pLang)
    End Function

    Private m_saDefinition As String() = {"定義", "Definition"}
    Public Function DEFINITION() As String
        Return m_oRes.m_saDefinition(m_oRes.pLang)
    End Function

    Private m_saUser As String() = {"ユーザ", "User"}
    Public Function USER() As String
        Return m_oRes.m_saUser(m_oRes.pLang)
    End Function

    Private m_saInternal As String() = {"内部", "Internal"}
    Public Function INTERNAL() As String
        Return m_oRes.m_saInternal(m_oRes.pLang)
    End Function

    Private m_saEnable As String() = {"許可", "Enable"}
    Public Function ENABLE() As String
        Return m_oRes.m_saEnable(m_oRes.pLang)
    End Function

    Private m_saDisable As String() = {"禁止", "Disable"}
    Public Function DISABLE() As String
        Return m_oRes.m_saDisable(m_oRes.pLang)
    End Function

    Private m_saStart As String() = {"開始", "Start"}
    Public Function START() As String
        Return m_oRes.m_saStart(m_oRes.pLang)
    End Function

    Private m_saStop As String() = {"停止", "Stop"}
    ''' <summary>
    ''' The method is named STP and returns the entry from m_saStop. The brackets are not required
    ''' for this name.
    ''' </summary>
    Public Function [STP]() As String
        Return m_oRes.m_saStop(m_oRes.pLang)
    End Function

    Private m_saFlag As String() = {"フラグ", "Flag"}
    Public Function FLAG() As String
        Return m_oRes.m_saFlag(m_oRes.pLang)
    End Function

    Private m_saRestart As String() = {"再開", "Restart"}
    Public Function RESTART() As String
        Return m_oRes.m_saRestart(m_oRes.pLang)
    End Function

    Private m_saSrcFile As String() = {"ソースファイル", "Source File"}
    Public Function SRC_FILE() As String
        Return m_oRes.m_saSrcFile(m_oRes.pLang)
    End Function

    Private m_saSrcCode As String() = {"ソースコード", "Source Code"}
    Public Function SRC_CODE() As String
        Return m_oRes.m_saSrcCode(m_oRes.pLang)
    End Function

    Private m_saHeaderFile As String() = {"ヘッダファイル", "Header File"}
    Public Function HEADER_FILE() As String
        Return m_oRes.m_saHeaderFile(m_oRes.pLang)
    End Function

    Private m_saElement As String() = {"エレメント", "Element"}
    Public Function ELEMENT() As String
        Return m_oRes.m_saElement(m_oRes.pLang)
    End Function

    Private m_saBehavior As String() = {"ビヘイビア", "Behavior"}
    Public Function BEHAVIOR() As String
        Return m_oRes.m_saBehavior(m_oRes.pLang)
    End Function

    Private m_saComponent As String() = {"コンポーネント", "Component"}
    Public Function COMPONENT() As String
        Return m_oRes.m_saComponent(m_oRes.pLang)
    End Function

    Private m_saNode As String() = {"ノード", "Node"}
    Public Function NODE() As String
        Return m_oRes.m_saNode(m_oRes.pLang)
    End Function


    Private m_saElmCnt As String() = {"要素数", "Element count"}
    Public Function ELM_CNT() As String
        Return m_oRes.m_saElmCnt(m_oRes.pLang)
    End Function

    Private m_saTable As String() = {"テーブル", "Table"}
    Public Function TABLE() As String
        Return m_oRes.m_saTable(m_oRes.pLang)
    End Function

    Private m_saMinVal As String() = {"最小値", "Min value"}
    Public Function MIN_VAL() As String
        Return m_oRes.m_saMinVal(m_oRes.pLang)
    End Function

    Private m_saMaxVal As String() = {"最大値", "Max value"}
    Public Function MAX_VAL() As String
        Return m_oRes.m_saMaxVal(m_oRes.pLang)
    End Function

    Private m_saList As String() = {"一覧", "List"}
    Public Function LIST() As String
        Return m_oRes.m_saList(m_oRes.pLang)
    End Function

    Private m_saSearch As String() = {"検索", "Search"}
    Public Function SEARCH() As String
        Return m_oRes.m_saSearch(m_oRes.pLang)
    End Function

    Private m_saRow As String() = {"行", "Row"}
    Public Function ROW() As String
        Return m_oRes.m_saRow(m_oRes.pLang)
    End Function

    Private m_saColumn As String() = {"列", "Column"}
    Public Function COLUMN() As String
        Return m_oRes.m_saColumn(m_oRes.pLang)
    End Function

    Private m_saOption As String() = {"オプション", "Option"}
    ''' <summary>
    ''' OPTION_INFO reads m_saOption. Option is a reserved word in VB, so the accessor name differs
    ''' from the array name.
    ''' </summary>
    Public Function OPTION_INFO() As String
        Return m_oRes.m_saOption(m_oRes.pLang)
    End Function

    Private m_saMemo As String() = {"メモ", "Memo"}
    Public Function MEMO() As String
        Return m_oRes.m_saMemo(m_oRes.pLang)
    End Function

    Private m_saFont As String() = {"フォント", "Font"}
    Public Function FONT() As String
        Return m_oRes.m_saFont(m_oRes.pLang)
    End Function

    Private m_saWave As String() = {"～", "-"}
    ''' <summary>
    ''' Separator placed between two values. The Japanese entry is a full-width wave dash and the
    ''' English one a hyphen, so joining 1, WAVE() and 10 gives "1-10" in English mode.
    ''' </summary>
    Public Function WAVE() As String
        Return m_oRes.m_saWave(m_oRes.pLang)
    End Function

    Private m_saZoom As String() = {"ズーム", "Zoom"}
    Public Function ZOOM() As String
        Return m_oRes.m_saZoom(m_oRes.pLang)
    End Function

    Private m_saRangeOfLvl As String() = {"レベル範囲", "Range of level"}
    Public Function RANGE_OF_LEVEL() As String
        Return m_oRes.m_saRangeOfLvl(m_oRes.pLang)
    End Function

    Private m_saRangeOfInput As String() = {"入力範囲", "Input range"}
    Public Function RANGE_OF_INPUT() As String
        Return m_oRes.m_saRangeOfInput(m_oRes.pLang)
    End Function

    Private m_saCalcVal As String() = {"計算値", "Calculated value"}
    Public Function CALC_VAL() As String
        Return m_oRes.m_saCalcVal(m_oRes.pLang)
    End Function

    Private m_saFormula As String() = {"計算式", "Formula"}
    Public Function FORMULA() As String
        Return m_oRes.m_saFormula(m_oRes.pLang)
    End Function

    Private m_saHowToMake As String() = {"作成方法", "How to make"}
    Public Function HOW_TO_MAKE() As String
        Return m_oRes.m_saHowToMake(m_oRes.pLang)
    End Function

    Private m_saHowToSet As String() = {"設定方法", "How to Set"}
    Public Function HOW_TO_SET() As String
        Return m_oRes.m_saHowToSet(m_oRes.pLang)
    End Function

    Private m_saHowToInput As String() = {"入力方法", "Input mode"}
    ''' <summary>
    ''' The English text "Input mode" is what appears for HOW_TO_INPUT when pLang = 1, even though
    ''' the neighbouring HOW_TO_ entries start with "How to".
    ''' </summary>
    Public Function HOW_TO_INPUT() As String
        Return m_oRes.m_saHowToInput(m_oRes.pLang)
    End Function

    Private m_saComma As String() = {"カンマ[,]", "Comma[,]"}
    ''' <summary>
    ''' The bracketed character is the literal separator shown after its name. It is the same in
    ''' both languages; only the word before it is translated.
    ''' </summary>
    Public Function COMMA() As String
        Return m_oRes.m_saComma(m_oRes.pLang)
    End Function

    Private m_saColon As String() = {"コロン[:]", "Colon[:]"}
    ''' <summary>
    ''' Same pattern as COMMA: the ":" inside the brackets stays identical whichever language pLang
    ''' selects.
    ''' </summary>
    Public Function COLON() As String
        Return m_oRes.m_saColon(m_oRes.pLang)
    End Function


    Private m_saCode As String() = {"コード", "Code"}
    Public Function CODE() As String
        Return m_oRes.m_saCode(m_oRes.pLang)
    End Function

    Private m_saCodeView As String() = {"コードビュー", "Code View"}
    Public Function CODE_VIEW() As String
        Return m_oRes.m_saCodeView(m_oRes.pLang)
    End Function

    Private m_saProcessing As String() = {"処理", "Processing"}
    Public Function PROCESSING() As String
        Return m_oRes.m_saProcessing(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Names the character combination [#/]. The bracketed characters are identical in both
    ''' entries, and only the surrounding wording is translated.
    ''' </summary>
    Private m_saSharpSla As String() = {"[#/]の組み合わせ", "Combination of [#/]"}
    Public Function SHARP_SLA() As String
        Return m_oRes.m_saSharpSla(m_oRes.pLang)
    End Function

    Private m_saNotSpecify As String() = {"指定しない", "Do not specify"}
    Public Function NOT_SPECIFY() As String
        Return m_oRes.m_saNotSpecify(m_oRes.pLang)
    End Function

    Private m_saEncoding As String() = {"エンコーディング", "Encoding"}
    Public Function ENCODING() As String
        Return m_oRes.m_saEncoding(m_oRes.pLang)
    End Function

    Private m_saDefault As String() = {"デフォルト", "Default"}
    ''' <summary>
    ''' Default is a reserved word in VB, so the accessor is DEFAULT_ with a trailing underscore and
    ''' reads m_saDefault.
    ''' </summary>
    Public Function DEFAULT_() As String
        Return m_oRes.m_saDefault(m_oRes.pLang)
    End Function

    Private m_saResident As String() = {"常駐", "Resident"}
    Public Function RESIDENT() As String
        Return m_oRes.m_saResident(m_oRes.pLang)
    End Function

    Private m_saTextBox As String() = {"テキストボックス", "Text Box"}
    Public Function TEXT_BOX() As String
        Return m_oRes.m_saTextBox(m_oRes.pLang)
    End Function

    Private m_saPullDnList As String() = {"プルダウンリスト", "Pull Down List"}
    Public Function PULL_DN_LIST() As String
        Return m_oRes.m_saPullDnList(m_oRes.pLang)
    End Function

    Private m_saChkBox As String() = {"チェックボックス", "Check Box"}
    ''' <summary>
    ''' TEXT_BOX, PULL_DN_LIST and CHK_BOX are control-type labels. The Japanese entries are
    ''' katakana forms of the English terms.
    ''' </summary>
    Public Function CHK_BOX() As String
        Return m_oRes.m_saChkBox(m_oRes.pLang)
    End Function

    Private m_saLineStraight As String() = {"直線", "Straight"}
    ''' <summary>
    ''' Property form. LINE_STRAIGHT, LINE_TWO_LINES and LINE_THREE_LINES label a straight line, a
    ''' fixed broken line and a variable broken line.
    ''' </summary>
    Public ReadOnly Property LINE_STRAIGHT() As String
        Get
            Return m_oRes.m_saLineStraight(m_oRes.pLang)
        End Get
    End Property

    Private m_saLineTwoLines As String() = {"折れ線 (固定)", "Broken line (Fixed)"}
    ''' <summary>
    ''' The English text "Broken line (Fixed)" carries its qualifier in parentheses, matching the
    ''' parenthesised qualifier in the Japanese entry.
    ''' </summary>
    Public ReadOnly Property LINE_TWO_LINES() As String
        Get
            Return m_oRes.m_saLineTwoLines(m_oRes.pLang)
        End Get
    End Property

    Private m_saLineThreeLines As String() = {"折れ線 (可変)", "Broken line (Variable)"}
    ''' <summary>
    ''' Last entry in the table. It differs from LINE_TWO_LINES only in the parenthesised qualifier,
    ''' "(Variable)" in English, so the two labels stay distinguishable in both languages.
    ''' </summary>
    Public ReadOnly Property LINE_THREE_LINES() As String
        Get
            Return m_oRes.m_saLineThreeLines(m_oRes.pLang)
        End Get
    End Property

End Class
