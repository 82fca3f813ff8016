' Edit form for an effector record that spreads the record over three optional panels: a modifier
' list for parameter definitions, a settings list for parameter values and a replacer list for
' macros. Display pushes the record's lists into the panels. Write-back pulls settings and macros
' back into the record. Events from the modifier and settings panels keep the settings panel in
' step and re-run formulas through pParamSelectChangeOprt, which reads settings first and
' evaluates afterwards. A copy menu adds detached clones of another effector's parameters.
Imports Models.Mdl


Public Class FBaseEditEffectorList
    Inherits FBaseEditRec

    '********************************************************************************
    '*  NAME    : pDataInfo
    '*  MEMO    : 編集対象データ取得処理
    '********************************************************************************
    Private ReadOnly Property pDataInfo() As CMdlEffector
        Get
            ' DataInfo must hold a CMdlEffector here; CType raises InvalidCastException for any
            ' other type.
            Return CType(Me.DataInfo, CMdlEffector)
        End Get
    End Property
    '*********  End of pDataInfo  *********

    '********************************************************************************
    '*  NAME    : pCloseForm
    '*  MEMO    : フォームクローズ処理
    '********************************************************************************
    Protected Overrides Sub pCloseForm()

        ' The base close runs first, and each panel's Term only runs if the panel exists, since
        ' every panel field may be Nothing in a given layout.
        Call MyBase.pCloseForm()

        If Not IsNothing(m_pnlModifierList) Then
            m_pnlModifierList.Term()
        End If

        If Not IsNothing(m_pnlSettingsList) Then
            m_pnlSettingsList.Term()
        End If

        If Not IsNothing(m_pnlReplacerList) Then
            m_pnlReplacerList.Term()
        End If

    End Sub
    '*********  End of pCloseForm  *********

    '********************************************************************************
    '*  NAME    : pLoadRes
    '*  MEMO    : リソース設定処理
    '********************************************************************************
    Protected Overrides Sub pLoadRes()

        ' Base resources load first; then each existing tab caption is taken from CComFrmWordRes
        ' and each existing panel loads its own control resources.
        Call MyBase.pLoadRes()

        '-- パネル名称ラベル設定 --
        If Not IsNothing(m_tabParamSelect) Then m_tabParamSelect.Text = CComFrmWordRes.Inst.PARAM_SELECT()

        '-- パネル名称ラベル設定 --
        If Not IsNothing(m_tabParamCreate) Then m_tabParamCreate.Text = CComFrmWordRes.Inst.PARAM_MAKE()

        '-- パネル名称ラベル設定 --
        If Not IsNothing(m_tabMacro) Then m_tabMacro.Text = CComFrmWordRes.Inst.PARAM_MACRO()

        ' リソースの読込
        If Not IsNothing(m_pnlModifierList) Then m_pnlModifierList.LoadCtlRes()
        If Not IsNothing(m_pnlSettingsList) Then m_pnlSettingsList.LoadCtlRes()
        If Not IsNothing(m_pnlReplacerList) Then m_pnlReplacerList.LoadCtlRes()

    End Sub
    '*********  End of pLoadRes  *********

    '********************************************************************************
    '*  NAME    : pSetDataInfoToForm
    '*  MEMO    : データ情報フォーム表示処理
    '********************************************************************************
    Protected Overrides Sub pSetDataInfoToForm(v_oData As Object)

        ' The base chain sets the icon, updates the title and subscribes to the original's update
        ' event before the panels are filled.
        MyBase.pSetDataInfoToForm( v_oData )

        Dim oMdlEff As CMdlEffector = CType(v_oData, CMdlEffector)

        If Not IsNothing( m_pnlModifierList ) Then
            ' The modifier panel is filled before the settings panel because SetData below
            ' receives the modifier panel itself; the formula menu is built from OrigData, the
            ' record as it was before editing, not from the edit copy.
            m_pnlModifierList.SetRecords( oMdlEff.ParamList )
            m_mnuParamFormulaAdd.InitMenu( CType(OrigData, CMdlEffector) )
            m_pnlModifierList.SetFormulaMenu( m_mnuParamFormulaAdd )
        End If

        If Not IsNothing(m_pnlReplacerList) Then
            ' Macros are loaded into the replacer panel with the flag argument False.
            m_pnlReplacerList.AddData( oMdlEff.MacroList, False )
        End If

        If Not IsNothing( m_pnlSettingsList ) Then
            ' If the modifier panel is Nothing, the settings panel receives Nothing as its source
            ' panel.
            m_pnlSettingsList.SetData(m_pnlModifierList, oMdlEff.ParamSettings)
        End If

        oMdlEff = Nothing

    End Sub
    '*********  End of pSetDataInfoToForm  *********

    '********************************************************************************
    '*  NAME    : pSetFormInfoToData
    '*  MEMO    : フォームの設定情報をデータに反映する処理
    '********************************************************************************
    Protected Overrides Sub pSetFormInfoToData(v_oData As Object)

        ' Only parameter values and macros are written back here; ParamList is not touched by this
        ' method.
        MyBase.pSetFormInfoToData(v_oData)

        Dim oMdlEff As CMdlEffector = CType(v_oData, CMdlEffector)

        If Not IsNothing(m_pnlSettingsList) Then
            m_pnlSettingsList.GetParamSettings( oMdlEff.ParamSettings )
        End If

        If Not IsNothing(m_pnlReplacerList) Then
            m_pnlReplacerList.ApplyMod( oMdlEff.MacroList )
        End If

        oMdlEff = Nothing
    End Sub
    '*********  End of pSetFormInfoToData  *********

    '********************************************************************************
    '*  NAME    : pDtChk
    '*  MEMO    : 各項目の入力チェックを行う処理
    '********************************************************************************
    Protected Overrides Function pDtChk() As Boolean

        ' No field checks are made, and True is always returned; the base FBaseEditRec version
        ' returns False, so overriding it is what lets pChkAndUpdate carry on to write the data.
        Return True

    End Function
    '*********  End of pDtChk  *********

    '********************************************************************************
    '*  NAME    : pUpdateDscnTitle
    '*  MEMO    : 説明コントロールタイトル更新処理
    '********************************************************************************
    Protected Overrides Sub pUpdateDscnTitle()

    End Sub
    '*********  End of pUpdateDscnTitle  *********

    '********************************************************************************
    '*  NAME    : pUpdateHighlightText
    '*  MEMO    : ハイライト文字列更新処理
    '********************************************************************************
    Protected Overrides Sub pUpdateHighlightText(v_sTarget As String)

        ' The search text is passed to both the macro panel and the parameter panel, so matches
        ' are marked in both.
        If Not IsNothing(m_pnlReplacerList) Then
            m_pnlReplacerList.HighlightText(v_sTarget)
        End If

        If Not IsNothing(m_pnlModifierList) Then
            m_pnlModifierList.HighlightText(v_sTarget)
        End If

    End Sub
    '*********  End of pUpdateHighlightText  *********

    Private Sub pnlParamMake_ParamOrderUpdate(v_pnlParamList As TComPnlModifierList) Handles m_pnlModifierList.ParamOrderUpdate

        ' Reordering happens only in the modifier panel; without a settings panel there is nothing
        ' to rebuild.
        If IsNothing(m_pnlSettingsList) Then Exit Sub

        With m_pnlSettingsList
            ' Current values are read out of the panel into ParamSettings before the rebuild, so
            ' values the user typed survive the new order.
            .GetParamSettings(pDataInfo.ParamSettings)
            .SetData(m_pnlModifierList, pDataInfo.ParamSettings)
        End With
    End Sub

    ''' <summary>
    ''' Mirrors one parameter change from the modifier panel into the settings panel: add, delete or
    ''' update by kind, and any other kind is ignored.
    ''' </summary>
    Private Sub pnlParamMake_ParamUpdate(v_pnlParamList As TComPnlModifierList, v_recParam As CSubParamInf, v_eModKind As TComPnlModifierList.EParamModKind) Handles m_pnlModifierList.ParamUpdate

        If IsNothing(m_pnlSettingsList) Then Exit Sub

        With m_pnlSettingsList
            Select Case v_eModKind
                Case TComPnlModifierList.EParamModKind.PARAM_ADD
                    .AddOneParam(v_recParam)

                Case TComPnlModifierList.EParamModKind.PARAM_DEL
                    .DeleteOneParam(v_recParam)

                Case TComPnlModifierList.EParamModKind.PARAM_MOD
                    .UpdateOneParam(v_recParam)

            End Select
        End With

        ' After the mirror step, formulas are re-run for the changed parameter; the Boolean result
        ' is not used here.
        pParamSelectChangeOprt( v_recParam )

    End Sub

    '********************************************************************************
    '*  NAME    : m_pnlParamSelect_ValueChanged
    '*  MEMO    : パラメータ選択値変更処理
    '********************************************************************************
    Private Sub m_pnlParamSelect_ValueChanged(v_oParamPanel As TComPnlSettigsList, v_recParam As CSubParamInf) Handles m_pnlSettingsList.ValueChanged
        ' Formulas are recomputed before the form is flagged as modified, so the ModChk check on
        ' close sees the change.
        pParamSelectChangeOprt(v_recParam)
        Me.pModified = True
    End Sub
    '*********  End of m_pnlParamSelect_ValueChanged  *********

    '********************************************************************************
    '*  NAME    : pParamSelectChangeOprt
    '*  MEMO    : パラメータ選択値変更処理
    '********************************************************************************
    Protected Overridable Function pParamSelectChangeOprt(v_recParam As CSubParamInf) As Boolean

        ' Values are pulled from the settings panel first so that UpdateFormulaVal works on what
        ' is on screen; the caller must make sure m_pnlSettingsList exists, because it is not
        ' checked here.
        m_pnlSettingsList.GetParamSettings(pDataInfo.ParamSettings)

        Dim bIsUpdFormula As Boolean = False
        ' Recompute is chosen this way: a Nothing parameter always recomputes; a parameter with at
        ' least one formula recomputes; otherwise it recomputes only if the settings panel reports
        ' that the parameter is used in a formula. For example, a plain parameter that is not
        ' referenced anywhere skips evaluation and returns True.
        If Not IsNothing(v_recParam) Then
            If 0 < v_recParam.FormulaList.Count Then
                bIsUpdFormula = True
            ElseIf m_pnlSettingsList.ChkParamInFormula(v_recParam) Then
                bIsUpdFormula = True
            End If
        Else
            bIsUpdFormula = True
        End If

        Dim bResult As Boolean = True


        If bIsUpdFormula Then

            With pDataInfo

                ' 数式実行
                Dim sErr As String = .UpdateFormulaVal()

                ' A non-empty error text gives a warning and a False result, but the computed
                ' values are still pushed back to the panel below.
                If 0 < sErr.Length Then
                    Util.CMsgMgr.ViewWarn(sErr, "", "", "")
                    bResult = False
                End If

                m_pnlSettingsList.UpdateParamVal(.ParamSettings)
            End With
        End If

        Return bResult

    End Function
    '*********  End of pParamSelectChangeOprt  *********

    Private Sub m_mnuParamCopy_DataSelected(v_recParamValInfo As CSubParamInf.IEffector) Handles m_mnuParamCopy.DataSelected
        
        ' The selected source is cast to CMdlEffector; for every one of its parameters a clone is
        ' made, and its Key and CloneOrigLink are cleared so the copy is not tied to the source
        ' record.
        Dim oPAcs As CSubParamAcs = CType(v_recParamValInfo, CMdlEffector).ParamList

        For ix As Integer = 0 To oPAcs.Count - 1
            Dim oParam As CSubParamInf = CType(oPAcs.GetElm(ix).Clone(), CSubParamInf)
            oParam.Key = ""
            oParam.CloneOrigLink = Nothing

            '                ■ パラメータ制御リストに複数登録
            '************************************************************
            m_pnlModifierList.AddParamWithDupCopy(oParam)

            ' Formulas are evaluated for the new parameter before it is added to the settings
            ' panel; the modifier panel is refreshed once after the loop.
            pParamSelectChangeOprt(oParam)
            m_pnlSettingsList.AddOneParam(oParam)
        Next

        oPAcs = Nothing

        ' 表示を更新させる
        m_pnlModifierList.Review()

    End Sub
End Class
