' Holds a vertical stack of parameter input panels, one per CSubParamInf, and merges their value
' changes into one ValueChanged event. SetData rebuilds the stack from a parameter list and a
' name-to-value list. AddOneParam, UpdateOneParam and DeleteOneParam keep the stack in step with
' single-parameter edits, and GetParamSettings reads back only the values that differ from each
' default. Panels live in m_lstItem in display order, the first 2 pixels from the top with 5
' pixels between panels. Each panel is wired to pValueChanged when added and unwired before
' disposal.
Option Strict On

Imports System.Windows.Forms
Imports System.Drawing
Imports Util
Imports Models.Mdl

Public Class TComPnlSettigsList
    Inherits TComCtrlDef

    Private Const PNL_DEF_WIDTH As Integer = 420
    Private Const PARAM_DEF_WIDTH As Integer = 400

    ''' <summary>
    ''' Current width for every parameter panel; the Resize handler updates it, and pMakeParamInput
    ''' applies it to new panels so they match panels that were already resized.
    ''' </summary>
    Private m_iParamWidth As Integer = PARAM_DEF_WIDTH
    ''' <summary>
    ''' Parameter panels in top-to-bottom order; the layout code takes each panel's Top from the
    ''' Bottom of the panel before it in this list.
    ''' </summary>
    Private m_lstItem As New Util.CList
    Private m_lstRepTarget As New Util.CList
    ''' <summary>
    ''' While True, pValueChanged does not raise ValueChanged, so values loaded in bulk by AddData
    ''' are not reported as user edits.
    ''' </summary>
    Private m_bNoEvent As Boolean = False

    Public Event ValueChanged(ByVal v_oParamPanel As TComPnlSettigsList, ByVal v_recParam As CSubParamInf)

    Public Sub SetData(ByVal v_pnlParamList As TComPnlModifierList, ByVal v_lstParamValList As Util.CListStr)
        Me.SuspendLayout()
        Me.InitData()
        Me.AddData(v_pnlParamList, v_lstParamValList)
        Me.ResumeLayout()
    End Sub

    Public Sub InitData()
        ' With no panels there is nothing to dispose, so the Term and Refresh calls are skipped.
        If m_lstItem.Count <= 0 Then Exit Sub
        Me.Term()
        Refresh()
    End Sub

    Public Sub AddData(ByVal v_pnlParamList As TComPnlModifierList, ByVal v_lstParamValList As Util.CListStr)
        ' Setting values on the new panels may fire their ValueChanged; the flag keeps those
        ' events from reaching this control's listeners until loading ends.
        m_bNoEvent = True
        With v_pnlParamList
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                With .GetParam(l_i)
                    Dim l_pnlConfParam As TComPnlParamSetBase = Me.AddOneParam(v_pnlParamList.GetParam(l_i))
                    ' Only parameters named in the value list get a value here; the others keep
                    ' whatever InitByParam gave them.
                    If v_lstParamValList.Contains(.Nm) Then
                        l_pnlConfParam.Val = v_lstParamValList.Val(.Nm)
                    End If
                End With
            Next
        End With
        m_bNoEvent = False
    End Sub

    Public Function AddOneParam(ByVal v_recParam As CSubParamInf) As TComPnlParamSetBase
        ' Computes the new panel's Top before the panel is added: 2 for an empty list, otherwise
        ' the last panel's Bottom plus 5. Example: if the last panel has Top 2 and Height 30, then
        ' Bottom is 32 and the new panel goes at 37.
        Dim l_iLatestBottom As Integer = 2
        With m_lstItem
            If .Count > 0 Then
                With CType(.Item(.Count - 1), TComPnlParamSetBase)
                    l_iLatestBottom = .Bottom + 5
                End With
            End If
        End With
        Dim l_pnlParam As TComPnlParamSetBase = pAddParamPanel(v_recParam)

        l_pnlParam.Location = New Point(2, l_iLatestBottom)
        Return l_pnlParam
    End Function

    ''' <summary>
    ''' The parameter must already have a panel; pGetParamPanel returns Nothing otherwise. A
    ''' changed InputMode needs a different panel type, so the panel is replaced first; either
    ''' panel then takes a changed default.
    ''' </summary>
    Public Sub UpdateOneParam(ByVal v_recParam As CSubParamInf)
        Dim l_pnlParam As TComPnlParamSetBase = Me.pGetParamPanel(v_recParam)

        If l_pnlParam.InputMode <> v_recParam.InputMode Then
            l_pnlParam = Me.pChangeParamPanel(v_recParam)
        End If
        With l_pnlParam
            ' Saves the value shown before InitByParam. If the default is unchanged, this saved
            ' value is restored afterwards. If the default changed, the value read after
            ' InitByParam is moved to the new default only when it still equals the old one.
            ' Example: BefDefVal "0", DefVal "1", panel reads "0", so it becomes "1"; if the panel
            ' reads "5" it is left as is.
            Dim l_sBefInput As String = .Val
            .InitByParam(v_recParam)

            If v_recParam.DefVal <> v_recParam.BefDefVal Then
                If .Val = v_recParam.BefDefVal Then
                    .Val = v_recParam.DefVal
                End If
            Else
                .Val = l_sBefInput
            End If
        End With
    End Sub

    Public Sub DeleteOneParam(ByVal v_recParam As CSubParamInf)
        ' After the panel is removed, every remaining panel is restacked to close the gap.
        ' Example: panels at Top 2, 37 and 72, each 30 high; deleting the middle one moves the
        ' last from 72 to 37.
        Me.pDelParamPanel(v_recParam)
        With m_lstItem
            Dim l_i As Integer
            Dim l_recBefPanel As TComPnlParamSetBase = Nothing
            For l_i = 0 To .Count - 1
                Dim l_recPanel As TComPnlParamSetBase = CType(.Item(l_i), TComPnlParamSetBase)
                With l_recPanel
                    If l_i = 0 Then
                        .Top = 2
                    Else
                        .Top = l_recBefPanel.Bottom + 5
                    End If
                End With
                l_recBefPanel = l_recPanel
            Next
        End With
        Me.Refresh()
    End Sub

    Public Overrides Sub Term()
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                Dim l_pnlParam As TComPnlParamSetBase = CType(.Item(l_i), TComPnlParamSetBase)
                ' The handler is detached before Dispose, so a disposed panel can no longer call
                ' pValueChanged.
                RemoveHandler l_pnlParam.ValueChanged, AddressOf pValueChanged
                Controls.Remove(l_pnlParam)
                l_pnlParam.Dispose()
            Next
        End With
        m_lstItem.Clear()
    End Sub

    Public Sub SetDisableItem(ByVal v_mdlParam As CSubParamInf)
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                With CType(.Item(l_i), TComPnlParamSetBase)
                    If .ParamItem.Equals(v_mdlParam) Then
                        .Enabled = False
                        Exit For
                    End If
                End With
            Next
        End With
    End Sub

    Public Sub GetParamSettings(ByVal v_lstParamSettings As Util.CListStr)
        ' The output list is always cleared first, so it ends up empty when every panel still
        ' shows its parameter's default.
        v_lstParamSettings.Clear()
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                With CType(.Item(l_i), TComPnlParamSetBase)
                    If .Val <> .ParamItem.DefVal Then
                        v_lstParamSettings.Add(.ParamItem.Nm, .Val)
                    End If
                End With
            Next
        End With
    End Sub

    Public Sub UpdateParamVal(ByVal v_mdlParam As CSubParamInf, ByVal v_sVal As String)
        ' The parameter must already have a panel; otherwise pGetParamPanel returns Nothing and
        ' this line throws NullReferenceException.
        Me.pGetParamPanel(v_mdlParam).Val = v_sVal
    End Sub

    Public Sub UpdateParamVal(ByVal v_lstParamValList As Util.CListStr)
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                With CType(.Item(l_i), TComPnlParamSetBase)
                    ' Panels that report IsChangedPanel are skipped, so their current values are
                    ' not overwritten by the incoming list.
                    If Not .IsChangedPanel Then
                        If v_lstParamValList.Contains(.ParamItem.Nm) Then
                            .Val = v_lstParamValList.Val(.ParamItem.Nm)
                        End If
                    End If
                End With
            Next
        End With
    End Sub

    Public Function ChkParamInFormula(ByVal v_mdlParam As CSubParamInf) As Boolean
        With m_lstItem
            Dim l_i As Integer, l_recParam As CSubParamInf
            For l_i = 0 To .Count - 1
                l_recParam = CType(.Item(l_i), TComPnlParamSetBase).ParamItem
                If l_recParam.FormulaList.Count > 0 Then
                    With l_recParam.FormulaList
                        Dim l_j As Integer
                        For l_j = 0 To .Count - 1
                            ' The match is a substring search on the key and on the value of each
                            ' formula entry. A parameter named "A" also matches a formula that
                            ' mentions "AB".
                            If .Item(l_j).Key.IndexOf(v_mdlParam.Nm) >= 0 Then
                                Return True
                            End If
                            If .Item(l_j).Val.IndexOf(v_mdlParam.Nm) >= 0 Then
                                Return True
                            End If
                        Next
                    End With
                End If
            Next
        End With
        Return False
    End Function

    Public Sub UpdateParamTitle()
        ' Layout is suspended so the title updates of all panels are laid out once rather than one
        ' panel at a time.
        Me.SuspendLayout()
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                CType(.Item(l_i), TComPnlParamSetBase).UpdateTitle()
            Next
        End With
        Me.ResumeLayout()
    End Sub

    Private Function pAddParamPanel(ByVal v_recParam As CSubParamInf) As TComPnlParamSetBase
        Dim l_pnlParam As TComPnlParamSetBase = Me.pMakeParamInput(v_recParam)
        Controls.Add(l_pnlParam)
        ' The panel goes to the end of m_lstItem, which matches AddOneParam placing it below the
        ' last panel.
        m_lstItem.Add(l_pnlParam, Nothing)
        AddHandler l_pnlParam.ValueChanged, AddressOf pValueChanged
        Return l_pnlParam
    End Function

    Private Sub pDelParamPanel(ByVal v_recParam As CSubParamInf)
        Dim l_pnlParam As TComPnlParamSetBase = Me.pGetParamPanel(v_recParam)
        m_lstItem.RemoveByObj(l_pnlParam)
        RemoveHandler l_pnlParam.ValueChanged, AddressOf pValueChanged
        Controls.Remove(l_pnlParam)
        l_pnlParam.Dispose()
    End Sub

    Private Function pChangeParamPanel(ByVal v_recParam As CSubParamInf) As TComPnlParamSetBase
        Dim l_pnlConfParamOld As TComPnlParamSetBase = Me.pGetParamPanel(v_recParam)
        Dim l_pnlConfParamNew As TComPnlParamSetBase = Me.pMakeParamInput(v_recParam)
        ' The new panel copies the old one's value and position, and ExchangeDtByObj puts it in
        ' the old panel's place in m_lstItem, so the stacking order stays the same.
        l_pnlConfParamNew.Val = l_pnlConfParamOld.Val
        l_pnlConfParamNew.Location = l_pnlConfParamOld.Location
        m_lstItem.ExchangeDtByObj(l_pnlConfParamOld, l_pnlConfParamNew, Nothing)
        RemoveHandler l_pnlConfParamOld.ValueChanged, AddressOf pValueChanged
        AddHandler l_pnlConfParamNew.ValueChanged, AddressOf pValueChanged

        Controls.Remove(l_pnlConfParamOld)
        l_pnlConfParamOld.Dispose()
        Controls.Add(l_pnlConfParamNew)
        Return l_pnlConfParamNew
    End Function

    Private Function pGetParamPanel(ByVal v_recParam As CSubParamInf) As TComPnlParamSetBase
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                Dim l_pnlParam As TComPnlParamSetBase = CType(.Item(l_i), TComPnlParamSetBase)
                ' Lookup is a linear search that compares each panel's ParamItem with Equals;
                ' Nothing is returned when no panel matches.
                If l_pnlParam.ParamItem.Equals(v_recParam) Then Return l_pnlParam
            Next
        End With
        Return Nothing
    End Function

    Private Function pMakeParamInput(ByVal v_mdlParam As CSubParamInf) As TComPnlParamSetBase
        Dim l_pnlCtrl As TComPnlParamSetBase = Nothing

        ' Only the four listed input modes create a panel. Any other mode leaves l_pnlCtrl as
        ' Nothing, and the InitByParam call below then throws NullReferenceException.
        Select Case v_mdlParam.InputMode
            Case CComEnumValue.InputMode.TXT
                l_pnlCtrl = New TComPnlParamSetTxt
            Case CComEnumValue.InputMode.SLCT
                l_pnlCtrl = New TComPnlParamSetCmb
            Case CComEnumValue.InputMode.CHK
                l_pnlCtrl = New TComPnlParamSetChk
            Case CComEnumValue.InputMode.RDO
                l_pnlCtrl = New TComPnlParamSetRdo
        End Select

        l_pnlCtrl.InitByParam(v_mdlParam)
        l_pnlCtrl.Width = m_iParamWidth
        Return l_pnlCtrl
    End Function

    Private Sub pValueChanged(ByVal v_oParamCtrl As TComPnlParamSetBase, ByVal v_recParam As Mdl.CSubParamInf)
        ' ValueChanged is raised with this list as sender, so listeners see one source whichever
        ' panel changed.
        If Not m_bNoEvent Then
            RaiseEvent ValueChanged(Me, v_recParam)
        End If
    End Sub

    Private Sub TPfPnlConfParamEdit_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Panels stay 20 pixels narrower than the client area (420 versus 400). Example: a client
        ' width of 500 gives a difference of 80 and a panel width of 480.
        Dim l_iWidthDiff As Integer = Me.ClientSize.Width - PNL_DEF_WIDTH
        m_iParamWidth = PARAM_DEF_WIDTH + l_iWidthDiff
        With m_lstItem
            Dim l_i As Integer
            For l_i = 0 To .Count - 1
                CType(.Item(l_i), TComPnlParamSetBase).Width = m_iParamWidth
            Next
        End With
    End Sub

End Class
