' Builds a popup menu of an effector record's parameters so the user can pick one to insert into a
' formula. InitMenu clears the menu and adds one parent entry. AddParamMenu then adds a child per
' parameter, taking those of the linked record first when a reference link exists. Each child's
' key is the formula prefix plus the parameter name, and a click raises FormulaSelected with that
' key. SetCurParam runs after building to hide the parameter being edited.
Option Strict On
Option Explicit On

Imports Util
Imports Models.Mdl
Imports Util.CLogMgr.Logger


Public Class CComMnuMakeFormula
    Inherits CMnu

    Public Sub New()
    End Sub


    '====================================================================================================
    ' 公開インタフェース
    '====================================================================================================
    'イベント：数式が選択された
    Public Event FormulaSelected(ByVal v_sFormula As String)

    'メニュー構築
    Public Sub InitMenu(ByVal v_recPf As CMdlEffector)
        Me.ClearMenu()
        ' The parent key is CStr of the enum value, so "1", and the children are attached under
        ' that same key.
        Me.AddNoEventMenu("", CComWordRes.Inst.PARAMETER(), CStr(EMenu.SELECT_PARAM))
        Me.AddParamMenu(v_recPf, CStr(EMenu.SELECT_PARAM), "")
    End Sub

    '設定メニュー追加
    Public Sub AddParamMenu(ByVal v_recParamRec As CMdlEffector, ByVal v_sParentKey As String, ByVal v_sFormulaPrefix As String)
        'パラメータ選択
        If v_recParamRec.HasRefLink Then
            ' The linked record's parameters are registered before the record's own, so they
            ' appear first in the menu.
            With DirectCast(v_recParamRec.pRefLink, CMdlEffector)
                pAddParamMenu(v_sParentKey, .ParamList, v_sFormulaPrefix)
            End With
        End If
        pAddParamMenu(v_sParentKey, v_recParamRec.ParamList, v_sFormulaPrefix)
    End Sub

    '入力済みか否かを表示反映
    Public Sub SetCurParam(ByVal v_recCurParam As Models.Mdl.CSubParamInf)
        Me.MenuVisibleAll()
        ' All entries are shown again first so that only the current one stays hidden. The match
        ' is on the bare name, which equals the key when InitMenu built the menu with an empty
        ' prefix.
        Me.MenuVisible(v_recCurParam.Nm) = False
    End Sub

    '====================================================================================================
    ' 内部処理
    '====================================================================================================
    'パラメータのメニュー登録
    Private Sub pAddParamMenu(ByVal v_sParentKey As String, ByVal v_acsRegItem As Models.Mdl.CSubParamAcs, ByVal v_sFormulaPrefix As String)
        With v_acsRegItem
            For i As Int32 = 0 To .Count - 1 Step 1
                With DirectCast(.GetElm(i), CSubParamInf)
                    ' For name "A", description "x" and prefix "p.", the caption is "A (x)" and
                    ' the key, which is the formula text passed out, is "p.A".
                    Me.AddMenu(v_sParentKey, .Nm & " (" & .Dscn & ")", v_sFormulaPrefix & .Nm)
                End With
            Next i
        End With
    End Sub


    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Pf.Reg.Mnu.Dt")

    Private Enum EMenu As Int32
        SELECT_MAIN
        SELECT_PARAM
    End Enum

    Protected Overrides Sub pRaiseClickEvent(ByVal v_sMenuKey As String, ByVal v_otag As Object)
        ' The menu key itself is the formula text handed to listeners.
        RaiseEvent FormulaSelected(v_sMenuKey)
    End Sub
End Class
