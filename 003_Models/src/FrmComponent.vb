' An edit form moves a component record's comment, attributes, namespace, static flag, include
' lines and variable rows between the record and its text boxes and grids. The base form calls
' these overrides to load and to save. A second class supplies a C-style closing snippet after if,
' for, while or do. Its snippet is kept in one field, so ChkKeyWordAndMakeMenu must run before
' InsertToSamePos or GetInsertText read it.
Option Explicit On

Public Class FrmComponent
    Inherits FBaseEditRec

    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        With Mdl.CWordRes.Inst
            Me.lblComment.Text = .COMMENT
            Me.lblPreAttr.Text = .PRE_ATTR
            Me.lblPostAttr.Text = .POST_ATTR
        End With
        With CComWordRes.Inst
            pSetTitleInfo("", .COMPONENT)
        End With
    End Sub
    ''' <summary>
    ''' The grdVar column order set here (type, name, comment, initial value) fixes the cell indices
    ''' 0 to 3 used when loading and saving variables.
    ''' </summary>
    Protected Overrides Sub pInitForm()
        DisableAddas()
        With Me.grdInc
            .ClmHeaderVisible = False
            .AddTextClm("inc", "Include")
        End With
        With Me.grdVar
            .GridEditMode = TComGrdDef.EGridEditMode.FULL_EDITABLE
            .AddTextClm("Attrib", "Attrib", 200, False)
            .AddTextClm("Name", "Name", 100, False)
            .AddTextClm("Comment", "Comment", 100, False)
            .AddTextClm("val", "Initial value", 200, False)
        End With
    End Sub

    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        MyBase.pSetDataInfoToForm(v_oData)

        With CType(v_oData, Mdl.Behavior.CComponent)
            Me.txtComment.Text = .Dscn
            Me.txtPreAttr.Text = .PreAttr
            Me.txtPostAttr.Text = .PostAttr
            Me.txtNameSpace.Text = .NameSpace_
            Me.chkStatic.Checked = .IsStatic

            ' Row index i points at the row AddRow just appended only if grdInc starts empty.
            ' grdVar below relies on the same thing.
            For i As Integer = 0 To .IncludeList.Count - 1
                Dim sInc As String = CStr(.IncludeList(i))
                Me.grdInc.AddRow()
                Me.grdInc.CellStr(i, 0) = sInc
            Next

            For ii As Integer = 0 To .VarList.Count - 1
                Dim oVar As Mdl.Behavior.CVariable = CType(.VarList(ii), Mdl.Behavior.CVariable)
                Me.grdVar.AddRow()
                Me.grdVar.CellStr(ii, 0) = oVar.DataType
                Me.grdVar.CellStr(ii, 1) = oVar.Nm
                Me.grdVar.CellStr(ii, 2) = oVar.Dscn
                Me.grdVar.CellStr(ii, 3) = oVar.DefValInput
            Next
        End With
    End Sub

    Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)
        MyBase.pSetFormInfoToData(v_oData)

        With CType(v_oData, Mdl.Behavior.CComponent)
            .Dscn = Me.txtComment.Text
            .PreAttr = Me.txtPreAttr.Text
            .PostAttr = Me.txtPostAttr.Text
            .NameSpace_ = Me.txtNameSpace.Text
            .IsStatic = Me.chkStatic.Checked
            '----------------------------------------------------------------------
            ' Include
            '----------------------------------------------------------------------
            .IncludeList.Clear()
            For i As Integer = 0 To Me.grdInc.RowCnt - 1
                Dim sInc As String = Me.grdInc.CellStr(i, 0)
                ' Blank or whitespace-only rows are skipped. Kept lines are stored as typed,
                ' without trimming.
                If sInc.Trim.Length > 0 Then
                    .IncludeList.Add(sInc, Nothing)
                End If
            Next

            '----------------------------------------------------------------------
            ' 変数
            '----------------------------------------------------------------------
            .VarList.Clear()
            For ii As Integer = 0 To Me.grdVar.RowCnt - 1 - 1
                ' Each variable is a fresh record from GetNewRec, passed to AddVar and then filled
                ' from its grid row's four cells.
                Dim oVar As Mdl.Behavior.CVariable = CType(Mdl.Behavior.CVariable.GetNewRec(), Mdl.Behavior.CVariable)
                .AddVar(oVar)
                oVar.DataType = Me.grdVar.CellStr(ii, 0)
                oVar.Nm = Me.grdVar.CellStr(ii, 1)
                oVar.Dscn = Me.grdVar.CellStr(ii, 2)
                oVar.DefValInput = Me.grdVar.CellStr(ii, 3)
            Next
        End With
    End Sub

    ''' <summary>
    ''' No input check is made, so saving is never blocked by this form.
    ''' </summary>
    Protected Overrides Function pDtChk() As Boolean
        Return True
    End Function


    Protected Overrides Sub pUpdateDscnTitle()

    End Sub

    Protected Overrides Sub pUpdateHighlightText(ByVal v_sTarget As String)
        MyBase.pUpdateHighlightText(v_sTarget)
    End Sub
End Class

Public Class CComCodeSupport
    Inherits CComMnuGrpSelection.Search

    Private m_sInsertCode As String = ""

    Public Overrides Function NoMenu() As Boolean
        Return True
    End Function

    Public Overrides Function InsertToSamePos() As Boolean
        If m_sInsertCode.Trim.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function ChkKeyWordAndMakeMenu(ByVal v_sKeyWord As String, ByVal v_sFromKeyWord As String, ByVal v_mnuMenu As Util.CMnu) As Boolean
        ' The snippet is cleared first, so a keyword with no case leaves it empty and makes this
        ' method, InsertToSamePos and GetInsertText report nothing.
        m_sInsertCode = ""

        '文字挿入ターゲットが関数の場合は無視
        If v_sFromKeyWord.IndexOf("(") >= 0 Then Return False

        Dim NL As String = vbCrLf
        Select Case v_sKeyWord
            Case "if"
                m_sInsertCode = "){" & NL & "}"
            Case "for"
                ' For example, typing "for(" inserts "i=0; i<N; i++){", a line break and "}" after
                ' the caret.
                m_sInsertCode = "i=0; i<N; i++){" & NL & "}"
            Case "while"
                m_sInsertCode = "){" & NL & "}"
            Case "do"
                m_sInsertCode = NL & "}while();"
        End Select

        If m_sInsertCode.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both arguments are ignored, and the text returned is whatever the last ChkKeyWordAndMakeMenu
    ''' call stored.
    ''' </summary>
    Public Overrides Function GetInsertText(ByVal v_sMenuKey As String, ByVal v_oMenuTag As Object) As String
        Return m_sInsertCode
    End Function

    Public Overrides Function IsSelectionSwitch(ByVal v_cCurChar As Char, ByVal v_cPreChar As Char) As Boolean
        ' "(" switches after a space or after e, f or r, the last letters of while, if and for.
        ' "{" switches after a space or o, the end of do.
        If v_cCurChar = "(" Then
            Select Case v_cPreChar
                Case " "c, "e"c, "f"c, "r"c
                    Return True
                Case Else
                    Return False
            End Select
        ElseIf v_cCurChar = "{" Then
            Select Case v_cPreChar
                Case " "c, "o"c
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function

End Class
