' Provides an editor panel for a logic state element, plus a menu that lists model elements.
' TExpStateElm runs each lifecycle step (Init, menu setup, resource load, Term, SetInfo, GetInfo)
' on its base class first and then on the embedded code editor. It moves the state's name and
' description between the text boxes and the CStateExp record passed in. CComMnuModifier fills
' itself from an element list and turns a menu click into a DataSelected event that carries the
' clicked element.
Imports Util

Public Class TExpStateElm
    Inherits TActionBase
    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        MyBase.Init()
        pnlCodeEditor.Init()
    End Sub

    ''' <summary>
    ''' パレットプロパティのセット
    ''' </summary>
    ''' <param name="v_mnuInsertMenu"></param>
    ''' <param name="v_mnuSelectionMenu"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetInsertAndSelectionMenu(ByVal v_mnuInsertMenu As CComMnuInsert, ByVal v_bHasDlyOprt As Boolean, ByVal v_mnuSelectionMenu As CComMnuGrpSelection)
        MyBase.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
        pnlCodeEditor.SetInsertAndSelectionMenu(v_mnuInsertMenu, v_bHasDlyOprt, v_mnuSelectionMenu)
    End Sub

    '''/ <summary>
    ''/ 言語リソースのロード
    ''/ </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        pnlCodeEditor.LoadCtlRes()
        With Mdl.CWordRes.Inst
            lblID.Text = .ID()
            lblDscn.Text = .NM()
        End With
    End Sub

    ''' <summary>
    ''' 終了処理
    ''' </summary>
    Public Overrides Sub Term()
        MyBase.Term()
        pnlCodeEditor.Term()
    End Sub

    ''' <summary>
    ''' 情報のセット
    ''' </summary>
    ''' <param name="v_recLogicExp"></param>
    Public Overrides Sub SetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.SetInfo(v_recLogicExp)
        With CType(v_recLogicExp, Models.Logics.Exp.CLogicState.CElmState.CStateExp).MyState
            txtNm.Text = .Nm
            ' Tag keeps the name as loaded, so ChkValid runs the duplicate check only when the
            ' user has edited the name.
            txtNm.Tag = .Nm
            txtDscn.Text = .Dscn
            ' The code editor is given the state's ProcExp record, and GetInfo later writes the
            ' editor's contents back into that same record.
            pnlCodeEditor.SetInfo(CType(.ProcExp, Models.Logics.Exp.CActionBase))
        End With
    End Sub

    ''' <summary>
    ''' 情報のゲット
    ''' </summary>
    ''' <param name="v_recLogicExp"></param>
    Public Overrides Sub GetInfo(ByVal v_recLogicExp As Models.Logics.Exp.CActionBase)
        MyBase.GetInfo(v_recLogicExp)
        With CType(v_recLogicExp, Models.Logics.Exp.CLogicState.CElmState.CStateExp).MyState
            .Nm = txtNm.Text
            .Dscn = txtDscn.Text
            pnlCodeEditor.GetInfo(CType(.ProcExp, Models.Logics.Exp.CActionBase))
        End With
    End Sub

    Public Overrides Function ChkValid() As Boolean
        If Not MyBase.ChkValid() Then
            Return False
        End If
        ' A False result from ChkNmDup on the edited name is treated as a duplicate: the name box
        ' is highlighted and a DUP warning is shown.
        If txtNm.Text <> txtNm.Tag Then
            If Not CType(CType(DataInfo, Models.Logics.Exp.CLogicState.CElmState.CStateExp).MyState.ParentRec, Models.Logics.Exp.CLogicState).StatePosList.ChkNmDup(txtNm.Text) Then
                txtNm.HighlightAndFocus()
                CMsgMgr.ViewWarn(CComMsgRes.DUP, Mdl.CWordRes.Inst.ID(), "", "")
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub TLogicExpStdState_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        With Me.pnlCodeEditor
            ' Stretches the code editor from its current Left and Top to the right and bottom
            ' edges of the client area.
            .Width = Me.ClientSize.Width - .Left
            .Height = Me.ClientSize.Height - .Top
        End With
    End Sub
End Class

Public Class CComMnuModifier
    Inherits CMnu

    Public Event DataSelected(ByVal v_recParamValInfo As Models.Mdl.CSubParamInf.IEffector)

    ''' <summary>
    ''' Adds one menu entry for each element except the one equal to v_recExceptElm, and stores the
    ''' element itself as the entry's tag.
    ''' </summary>
    Public Sub AddList(ByVal v_acsElmList As Models.Mdl.CBaseList, ByVal v_recExceptElm As Models.Mdl.CBaseElm)
        With v_acsElmList
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                Dim l_recElm As Models.Mdl.CBaseElm = .GetElm(l_i)
                If Not l_recElm.Equals(v_recExceptElm) Then
                    Me.AddMenu("", l_recElm.Title, l_recElm.Key, l_recElm)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' The clicked entry's tag is cast to IEffector, so each element added by AddList must
    ''' implement it or CType throws InvalidCastException.
    ''' </summary>
    Protected Overrides Sub pRaiseClickEvent(ByVal v_sMenuKey As String, ByVal v_otag As Object)
        RaiseEvent DataSelected(CType(v_otag, Models.Mdl.CSubParamInf.IEffector))
    End Sub
End Class
