' Supplies the label strings for behavior-related editing commands: nested-element deletion,
' behavior assignment, invocation timing changes, data-name and code position modes, and pattern
' generation. Each label is a two-element array with Japanese text at index 0 and English text at
' index 1. Every accessor picks one entry using pLang, inherited from CComResBase. Inst creates
' one shared instance on first use and runs Init on it. The accessors read through that shared
' instance, so Inst must have been used before any accessor is called.
Option Strict On
Option Explicit On
Imports System.Windows.Forms

Public Class CWordResBehavior
    Inherits CComResBase

    ''' <summary>
    ''' The single shared instance. It is Nothing until the first access to Inst, and only Inst
    ''' assigns it.
    ''' </summary>
    Private Shared m_oRes As CWordResBehavior

    ''' <summary>
    ''' These initializers read terms from Mdl.CWordRes.Inst while this object is being built.
    ''' Building it therefore also creates that singleton, and the combined texts stay fixed
    ''' afterwards even if those terms change later.
    ''' </summary>
    Private m_saDelNestedDfd() As String = {"入れ子" + Mdl.CWordRes.Inst.ELM_NM_DFD + "の削除", _
                                            "Delete nested " + Mdl.CWordRes.Inst.ELM_NM_DFD + ""}
    Private m_saAssignLogic() As String = {Mdl.CWordRes.Inst.BEHAVIOR + "の割り当て", _
                                           "Assign " + Mdl.CWordRes.Inst.BEHAVIOR + ""}
    Private m_saLogicExpChange() As String = {Mdl.CWordRes.Inst.BEHAVIOR + "表現の変更", _
                                           "Change " + Mdl.CWordRes.Inst.BEHAVIOR + " expression"}
    Private m_saChangeToIntrDfd() As String = {"入れ子" + Mdl.CWordRes.Inst.BEHAVIOR + "に変換", _
                                           "Change to nested " + Mdl.CWordRes.Inst.BEHAVIOR + ""}

    ''' <summary>
    ''' One title label followed by three labels, one for each timing mode a user can switch to.
    ''' </summary>
    Private m_saInvokeTmg() As String = {"起動タイミング", _
                                         "Invocation Timing"}
    Private m_saTmgToInterval() As String = {"インターバル駆動に変更", _
                                         "Change to Interval"}
    Private m_saTmgToTrigger() As String = {"トリガ駆動に変更", _
                                         "Change to Torigger"}
    Private m_saTmgToResident() As String = {"常駐に変更", _
                                         "Change to Resident"}


    ''' <summary>
    ''' Manual/automatic pairs for the data name position. The code position labels further down
    ''' follow the same pattern.
    ''' </summary>
    Private m_saDtNmPosToManual() As String = {"データ名位置を任意設定に", _
                                        "Change data name position to manual"}
    Private m_saDtNmPosToAuto() As String = {"データ名位置を自動設定に", _
                                        "Change data name position to automatic"}

    Private m_saUsedElm() As String = {"使用中のモデル要素", _
                                       "Model elements beeing used"}

    Private m_saCodePosToManual() As String = {"コード位置を任意設定に", _
                                        "Change code position to manual"}
    Private m_saCodePosToAuto() As String = {"コード位置を自動設定に", _
                                        "Change code position to automatic"}

    Private m_saTtblCreateTf() As String = {"T/Fパターンを自動で作成", _
                                        "Create T/F Pattern"}
    Private m_saTtblCreateTfAster() As String = {"*/T/Fパターンを自動で作成", _
                                        "Create */T/F Pattern"}
    Private m_saTtblResetOrder() As String = {"パターン整列", _
                                        "Align Pattern"}

    ''' <summary>
    ''' Lazy creation: the object is built and Init is called only when m_oRes is still Nothing.
    ''' Every later call returns the same object without running Init again.
    ''' </summary>
    Shared ReadOnly Property Inst() As CWordResBehavior
        Get
            If IsNothing(m_oRes) = True Then
                m_oRes = New CWordResBehavior
                m_oRes.Init()
            End If

            Return m_oRes
        End Get
    End Property
    ''' <summary>
    ''' The getter indexes through m_oRes, not Me. Any instance therefore returns the shared
    ''' instance's text in the shared instance's language.
    ''' </summary>
    ReadOnly Property DEL_NESTED_DFD() As String
        Get
            Return m_oRes.m_saDelNestedDfd(m_oRes.pLang)
        End Get
    End Property
    ReadOnly Property ASSIGN_LOGIC() As String
        Get
            Return m_oRes.m_saAssignLogic(m_oRes.pLang)
        End Get
    End Property
    ReadOnly Property LOGIC_EXP_CHANGE() As String
        Get
            Return m_oRes.m_saLogicExpChange(m_oRes.pLang)
        End Get
    End Property
    ReadOnly Property CHANGE_TO_INTR_DFD() As String
        Get
            Return m_oRes.m_saChangeToIntrDfd(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Some labels are exposed as functions instead of properties. They still index the shared
    ''' arrays in the same way.
    ''' </summary>
    Function INVOKE_TMG() As String
        Return m_oRes.m_saInvokeTmg(m_oRes.pLang)
    End Function
    Function TMG_TO_INTERVAL() As String
        Return m_oRes.m_saTmgToInterval(m_oRes.pLang)
    End Function
    Function TMG_TO_TORIGGER() As String
        Return m_oRes.m_saTmgToTrigger(m_oRes.pLang)
    End Function
    Function TMG_TO_RESIDENT() As String
        Return m_oRes.m_saTmgToResident(m_oRes.pLang)
    End Function

    ReadOnly Property DTNM_POS_TO_MANUAL() As String
        Get
            Return m_oRes.m_saDtNmPosToManual(m_oRes.pLang)
        End Get
    End Property
    ReadOnly Property DTNM_POS_TO_AUTO() As String
        Get
            Return m_oRes.m_saDtNmPosToAuto(m_oRes.pLang)
        End Get
    End Property

    Function USED_ELM() As String
        Return m_oRes.m_saUsedElm(m_oRes.pLang)
    End Function

    ReadOnly Property CODE_POS_TO_MANUAL() As String
        Get
            Return m_oRes.m_saCodePosToManual(m_oRes.pLang)
        End Get
    End Property
    ReadOnly Property CODE_POS_TO_AUTO() As String
        Get
            Return m_oRes.m_saCodePosToAuto(m_oRes.pLang)
        End Get
    End Property

    Function TTBL_CREATE_TF() As String
        Return m_oRes.m_saTtblCreateTf(m_oRes.pLang)
    End Function
    Function TTBL_CREATE_TF_ASTER() As String
        Return m_oRes.m_saTtblCreateTfAster(m_oRes.pLang)
    End Function
    Function TTBL_RESET_ORDER() As String
        Return m_oRes.m_saTtblResetOrder(m_oRes.pLang)
    End Function

End Class
