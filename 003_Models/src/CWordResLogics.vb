''' <summary>
''' Looks up the Japanese or English wording for logic-editor element names, using the language
''' index from the base class (0 = Japanese, 1 = English). Inst creates the one shared instance and
''' runs its Init on first use. Each accessor then reads that shared instance's two-entry array at
''' CInt(pLang), so Inst must have been read at least once before any accessor is called. ADD_ACTION
''' combines a shared "add" template with the action name, and the state-variable label is built and
''' stored on first request.
''' </summary>
Public Class CWordResLogics
    Inherits CComResBase
    ''' <summary>
    ''' Set only by Inst; every accessor below indexes through this field rather than through Me.
    ''' </summary>
    Private Shared m_oRes As CWordResLogics

    ''' <summary>
    ''' Each array holds exactly two entries, so any pLang value other than 0 or 1 raises an index
    ''' error in the accessors.
    ''' </summary>
    Private m_saLogicExpChange() As String = {
        "表現を変更",
        "Change to"}
    Private m_saElmNmLogicGeneral() As String = {
       "エレメント",
       "Element"}
    Private m_saElmNmLogicSpecial() As String = {
       "ロジック",
       "Logic"}
    Private m_saElmNmLogicSeq() As String = {
       "エレメントモデル",
       "Element Model"}
    Private m_saElmNmLogicSeqElm() As String = {
       "アクション",
       "Action"}
    Private m_saElmNmLogicSeqFlow() As String = {
       "コネクタ",
       "Connector"}
    Private m_saElmNmLogicState() As String = {
       "ステートモデル",
       "State Model"}
    Private m_saElmNmLogicStdState() As String = {
       "ステート",
       "State"}
    Private m_saElmNmLogicStdTrans() As String = {
       "遷移",
       "Transition"}
    Private m_saElmNmLogicStdStateVar() As String = {
       "",
       ""}
    Private m_saElmNmLogicTTbl() As String = {
       "トゥルースモデル",
       "Truth Table Model"}
    Private m_saElmNmLogicCode() As String = {
       "コード",
       "Code"}
    Private m_saElmNmLogicCond() As String = {
       "条件",
       "Condition"}
    Private m_saElmNmLogicCondTf() As String = {
       "条件 (T/F)",
       "Condition (T/F)"}
    Private m_saElmNmLogicMultiCond() As String = {
       "複合条件",
       "Multiple Condition"}
    Private m_saElmNmLogicCase() As String = {
       "選択",
       "Case"}
    Private m_saElmNmLogicLoop() As String = {
       "ループ",
       "Loop"}
    Private m_saElmNmLogicLoopByCnt() As String = {
       "カウントループ",
       "Count Loop"}

    ''' <summary>
    ''' Lazy creation: the first read constructs the instance and calls Init before returning it,
    ''' and every later read returns that same instance.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CWordResLogics
        Get
            If IsNothing(m_oRes) = True Then
                m_oRes = New CWordResLogics()
                m_oRes.Init()
            End If
            Return m_oRes
        End Get
    End Property


    '論理式の形式を変更
    Public ReadOnly Property LOGIC_EXP_CHANGE() As String
        Get
            ' Example: with pLang = 1 this returns the second entry of the array.
            Return m_oRes.m_saLogicExpChange(CInt(m_oRes.pLang))
        End Get

    End Property


    Public Function ELM_NM_LOGIC_GENERAL() As String
        Return m_oRes.m_saElmNmLogicGeneral(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_SPECIAL() As String
        Return m_oRes.m_saElmNmLogicSpecial(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_SEQ() As String
        Return m_oRes.m_saElmNmLogicSeq(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_ACTION() As String
        Return m_oRes.m_saElmNmLogicSeqElm(CInt(m_oRes.pLang))
    End Function
    ''' <summary>
    ''' Passes the localized action name from ELM_NM_ACTION as the first substitution value to the
    ''' shared ADD_SOME template, leaving the other two values empty.
    ''' </summary>
    Public Function ADD_ACTION() As String
        Return Util.CMsgMgr.MakeMsg(CComWordRes.Inst.ADD_SOME(), Inst.ELM_NM_ACTION(), "", "")
    End Function

    Public Function ELM_NM_CONNECTOR() As String
        Return m_oRes.m_saElmNmLogicSeqFlow(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_STATE() As String
        Return m_oRes.m_saElmNmLogicState(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_STATE_STATE() As String
        Return m_oRes.m_saElmNmLogicStdState(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_STATE_TRANS() As String
        Return m_oRes.m_saElmNmLogicStdTrans(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_STD_STATE_VAR() As String
        ' Both labels are built from the state model name on the first call and then cached, with
        ' an empty index 0 as the trigger. In English this gives "State variable of State Model".
        If m_oRes.m_saElmNmLogicStdStateVar(0).Length = 0 Then
            m_oRes.m_saElmNmLogicStdStateVar(0) = m_oRes.m_saElmNmLogicState(0) & "の状態変数"
            m_oRes.m_saElmNmLogicStdStateVar(1) = "State variable of " & m_oRes.m_saElmNmLogicState(1)
        End If
        Return m_oRes.m_saElmNmLogicStdStateVar(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_NM_LOGIC_TTBL() As String
        Return m_oRes.m_saElmNmLogicTTbl(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_CODE() As String
        Return m_oRes.m_saElmNmLogicCode(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_COND() As String
        Return m_oRes.m_saElmNmLogicCond(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_COND_TF() As String
        Return m_oRes.m_saElmNmLogicCondTf(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_MULTI_COND() As String
        Return m_oRes.m_saElmNmLogicMultiCond(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_CASE() As String
        Return m_oRes.m_saElmNmLogicCase(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_LOOP() As String
        Return m_oRes.m_saElmNmLogicLoop(CInt(m_oRes.pLang))
    End Function
    Public Function ELM_LOGIC_LOOP_BY_CNT() As String
        Return m_oRes.m_saElmNmLogicLoopByCnt(CInt(m_oRes.pLang))
    End Function
End Class
