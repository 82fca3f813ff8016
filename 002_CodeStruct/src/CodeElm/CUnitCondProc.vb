' CUnitCondProc pairs an optional condition expression with a body block for control-flow
' constructs. Parse accepts a "(" root, where the condition comes first and the next sibling's
' child is the body. It also accepts a "{" root, where the body comes first and a following "("
' marks IsInversion with the condition after the body. Parse calls InitByParent first, so Proc
' always exists after Parse, even when the root is rejected. Each later pass visits CondElm only
' when HasCond is True, then always visits Proc.
Imports Util

Namespace CodeElm
Public Class CUnitCondProc
    Inherits CUnit

#Region "変数"
    Public m_sCondCode As String = ""
    ''' <summary>
    ''' 条件式の部分
    ''' </summary>
    ''' <remarks></remarks>
    Public CondElm As CUnit
    ''' <summary>
    ''' 処理の部分
    ''' </summary>
    ''' <remarks></remarks>
    Public Proc As CBlock

    Public IsInversion As Boolean = False

    ''' <summary>
    ''' すでにパース済みか？
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bIsParsed As Boolean = False
#End Region


#Region "関連するプロパティ"
    Public Property CondCode() As String
        Get
            Return m_sCondCode
        End Get
        Set(ByVal Value As String)
            ' The value is trimmed, so a condition of only whitespace counts as no condition.
            m_sCondCode = Value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' This is based on the condition text, not on CondElm. A CondElm whose GetCode is empty is
    ''' therefore skipped by every pass.
    ''' </summary>
    Public Function HasCond() As Boolean
        If CondCode.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetCondCode() As String
        If Me.HasCond Then
            Return CondElm.GetCode()
        End If
        Return ""
    End Function
    Public Function GetProcCode() As String
        ' Relies on Proc already having been created by InitByParent.
        Return Proc.GetCodeWithComment
    End Function
    Public Function GetProcContentsCode() As String
        Return Proc.GetContentsCode
    End Function
#End Region


#Region "継承メソッド"
    Public Overrides Sub MakeVarList()
        Proc.MakeVarList()
    End Sub
    Public Overrides Sub SetFuncLink(v_oGrobal As CBlockGlobal)

        If Me.HasCond Then
            CondElm.SetFuncLink(v_oGrobal)
        End If
        Proc.SetFuncLink(v_oGrobal)
    End Sub

    Public Overrides Sub SetParentBlock(v_oParentElm As CBase, v_oParentBlock As CBlock)
        MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)

        If Me.HasCond Then
            CondElm.SetParentBlock(Me, v_oParentBlock)
        End If
        Proc.SetParentBlock(Me, v_oParentBlock)
    End Sub

    Public Overrides Sub GetFuncCallElm(v_lstElms As Util.CList)
        If Me.HasCond Then
            CondElm.GetFuncCallElm(v_lstElms)
        End If
        Proc.GetFuncCallElm(v_lstElms)
    End Sub

    Public Overrides Sub SetClassNmToMethodCall(v_lstListOfVars As CList)
        If Me.HasCond Then
            CondElm.SetClassNmToMethodCall(v_lstListOfVars)
        End If
        Proc.SetClassNmToMethodCall(v_lstListOfVars)
    End Sub
    ''' <summary>
    ''' Proc takes this unit's current ParentBlock, which may still be unset here. SetParentBlock
    ''' later passes the real block down to Proc.
    ''' </summary>
    Public Sub InitByParent()
        Proc = New CBlock()
        Proc.ParentElm = Me
        Proc.ParentBlock = ParentBlock
    End Sub

    Public Overrides Function Parse(v_oRootElm As CCodeFragment) As CCodeFragment
        InitByParent()
        Dim oCodeProc As CCodeFragment = Nothing
        Dim oCodeCond As CCodeFragment = Nothing

        ' When a "(" root has no next sibling, there is no body fragment and Proc stays empty.
        If v_oRootElm.Code.Trim = "(" Then
            oCodeCond = v_oRootElm.ElmChild
            If v_oRootElm.HasNext Then
                oCodeProc = v_oRootElm.ElmNext.ElmChild
            End If
        ElseIf v_oRootElm.Code.Trim = "{" Then    ' (if else else if)の場合の条件式不要の場合
            ' A brace followed by "(" is read as body first, condition after it.
            If v_oRootElm.HasNext AndAlso v_oRootElm.ElmNext.Code = "(" Then
                Me.IsInversion = True
            End If
            If Me.IsInversion Then
                oCodeProc = v_oRootElm.ElmChild
                oCodeCond = v_oRootElm.ElmNext.ElmChild
            Else
                CondCode = ""
                oCodeProc = v_oRootElm.ElmChild
            End If
        Else
            ' A root that is neither "(" nor "{" is rejected. Proc has already been replaced with
            ' an empty block.
            Return Nothing
        End If

        Me.ParseSub(oCodeCond, oCodeProc)

        ' Returns the root itself, unlike CUnit.Parse, which returns the next sibling.
        Return v_oRootElm
    End Function

    Public Sub ParseSub(v_oCond As CCodeFragment, v_oProc As CCodeFragment)
        If v_oCond Is Nothing Then
            CondCode = ""
        Else
            CondElm = CUnitCalcExp.MakeLogic(v_oCond, v_oCond.GetNextEnd())

            ' CondCode holds the rebuilt text, so casts and operator decoration appear in it.
            CondCode = CondElm.GetCode
        End If

        If v_oProc IsNot Nothing Then
            Proc.Parse(v_oProc)
        End If

        m_bIsParsed = True
    End Sub

#End Region

End Class
End Namespace
