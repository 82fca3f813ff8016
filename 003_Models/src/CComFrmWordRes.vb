Imports Util
''' <summary>
''' 表示文言リソース
''' </summary>
''' <remarks></remarks>
Public Class CComFrmWordRes
    Inherits CComResBase

    ''' <summary>
    ''' Created on first use of Inst, and Init runs once before the instance is handed out.
    ''' </summary>
    Private Shared m_oRes As CComFrmWordRes

    ''' <summary>
    ''' Creates the shared instance lazily on first read and returns that same object on every later
    ''' read, so all accessors share one set of arrays and one language setting.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CComFrmWordRes
        Get
            If IsNothing(m_oRes) Then
                ' m_oRes is stored before Init runs, so any read of Inst during Init gets this
                ' object back instead of building a second one.
                m_oRes = New CComFrmWordRes
                m_oRes.Init()
            End If
            Return m_oRes
        End Get
    End Property

    ''' <summary>
    ''' A directly constructed instance still reads its text through the shared instance, so Inst
    ''' must have been used first or the accessors fail on Nothing.
    ''' </summary>
    Public Sub New()
        'Nop
    End Sub

    '開発者メニュー-------------------------------------------------------------
    Private m_saBaseInfo As String() = New String() {
        "基本情報",
        "Base Infomation"}
    ''' <summary>
    ''' Reads through m_oRes rather than Me, so the result is the same whichever instance it is
    ''' called on.
    ''' </summary>
    Public Function BASE_INFO() As String
        Return m_oRes.m_saBaseInfo(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Each text field is a two-element array holding the Japanese text at index 0 and the English
    ''' text at index 1. The accessor uses pLang as the index, so a pLang of 1 makes
    ''' FORMULA_WITH_COND return "With condition". Any index other than 0 or 1 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private m_saFormulaWithCond As String() = New String() {
        "条件付",
        "With condition"}
    Public Function FORMULA_WITH_COND() As String
        Return m_oRes.m_saFormulaWithCond(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Some texts are exposed as ReadOnly properties and others as functions, but both read the
    ''' shared instance's array at pLang. The only difference is whether callers use parentheses.
    ''' </summary>
    Private m_saAvailableData() As String = New String() {
        "使用可能データ",
        "Available data"}
    Public ReadOnly Property AVAILABLE_DATA() As String
        Get
            Return m_oRes.m_saAvailableData(m_oRes.pLang)
        End Get
    End Property

    Private m_saCodeEdit() As String = New String() {
        "コード編集",
        "Code Edit"}
    Public ReadOnly Property CODE_EDIT() As String
        Get
            Return m_oRes.m_saCodeEdit(m_oRes.pLang)
        End Get
    End Property

    Private m_saBlkItem() As String = New String() {
        "ブロックアイテム",
        "Block item"}
    Public ReadOnly Property BLK_ITEM() As String
        Get
            Return m_oRes.m_saBlkItem(m_oRes.pLang)
        End Get
    End Property

    Private m_saArwItem() As String = New String() {
        "矢印アイテム",
        "Arrow item"}
    Public ReadOnly Property ARW_ITEM() As String
        Get
            Return m_oRes.m_saArwItem(m_oRes.pLang)
        End Get
    End Property

    '------------------------------------------------------------------------------------------------------------
    'TParamFormulaSetting
    '------------------------------------------------------------------------------------------------------------
    Private m_saParamSelect As String() = New String() {
        "Settings",
        "Settings"}
    ''' <summary>
    ''' Both entries are "Settings", so this returns the same text whichever language index is
    ''' active.
    ''' </summary>
    Public Function PARAM_SELECT() As String
        Return m_oRes.m_saParamSelect(m_oRes.pLang)
    End Function

    Private m_saParamMake() As String = New String() {
        "コード修飾",
        "Code modifier"}
    Public Function PARAM_MAKE() As String
        Return m_oRes.m_saParamMake(m_oRes.pLang)
    End Function

    Private m_saParamMacro() As String = New String() {
        "置換要素",
        "Replacer"}
    Public Function PARAM_MACRO() As String
        Return m_oRes.m_saParamMacro(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' Only m_oRes's copy of this array is ever read. The copy held by an instance built directly
    ''' through New is never used by any accessor.
    ''' </summary>
    Private m_saComplexParam() As String = New String() {
"複合パラメータ",
        "Complex params"}
    Public ReadOnly Property COMPLEX_PARAM() As String
        Get
            Return m_oRes.m_saComplexParam(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The Japanese and English entries both say that the prefix is removed when the element name
    ''' is kept, so the label reads the same way in either language.
    ''' </summary>
    Private m_saLeaveElmNmOnCode() As String = New String() {
        "コード生成時に要素名を残す。(プレフィックスは削除されます。)",
        "Leave element name on generated code. (Prefix will be cut.)"}
    Public ReadOnly Property LEAVE_ELM_NM_ON_CODE() As String
        Get
            Return m_oRes.m_saLeaveElmNmOnCode(m_oRes.pLang)
        End Get
    End Property

    '------------------------------------------------------------------------------------------------------------
    'CComMdlMgrControl
    '------------------------------------------------------------------------------------------------------------
    Private m_saViewDef() As String = New String() {
"定義を表示",
"View Definition"}
    Public Function VIEW_DEF() As String
        Return m_oRes.m_saViewDef(m_oRes.pLang)
    End Function

    Private m_saHighlightView() As String = New String() {
"強調表示",
"Highlighting"}
    Public Function HIGHLIGHT_VIEW() As String
        Return m_oRes.m_saHighlightView(m_oRes.pLang)
    End Function

    Private m_saViewInMdlMgr() As String = New String() {
"モデル管理画面上に表示",
"View in Model Management"}
    Public Function VIEW_IN_MDLMGR() As String
        Return m_oRes.m_saViewInMdlMgr(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' EDIT_MODE_LOCK and EDIT_MODE_UNLOCK are separate entries for the two opposite actions on the
    ''' edit mode. Changing one does not change the other.
    ''' </summary>
    Private m_saEditModeLock() As String = New String() {
"編集モードを固定",
"Lock Edit Mode"}
    Public Function EDIT_MODE_LOCK() As String
        Return m_oRes.m_saEditModeLock(m_oRes.pLang)
    End Function

    Private m_saEditModeUnlock() As String = New String() {
"編集モード固定を解除",
"Unlock Edit Mode"}
    Public Function EDIT_MODE_UNLOCK() As String
        Return m_oRes.m_saEditModeUnlock(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' MOVE_TO_GRP and COPY_TO_GRP differ only in the verb. Each has its own array and accessor, so
    ''' their wording can be edited independently.
    ''' </summary>
    Private m_saMoveToGrp As String() = New String() {
    "別のグループに移動",
    "Move to other group"}
    Public Function MOVE_TO_GRP() As String
        Return m_oRes.m_saMoveToGrp(m_oRes.pLang)
    End Function

    Private m_saCopyToGrp() As String = New String() {
    "別のグループにコピー",
    "Copy to other group"}
    ''' <summary>
    ''' Like every other accessor in the class, this reads through the shared instance, so it throws
    ''' if Inst has never been read.
    ''' </summary>
    Public Function COPY_TO_GRP() As String
        Return m_oRes.m_saCopyToGrp(m_oRes.pLang)
    End Function
End Class
