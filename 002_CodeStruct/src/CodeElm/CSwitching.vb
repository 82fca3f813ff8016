' Represents a conditional region with several branches, each holding its condition text and one
' parsed element. Parse builds one branch per branch of the switch fragment, choosing a directive,
' a nested switch or a sentence group according to the mode of the branch's first fragment. The
' class-name rewriting and call-collection passes are forwarded only to branches holding a switch
' or logic element, so directive branches are skipped. IsDirective reports whether every branch is
' a directive.
Namespace CodeElm

Public Class CSwitching
    Inherits CBase

#Region "メンバ"
    Public SwitchingList As New Util.CList
#End Region '============================================================================================================

#Region "分析処理"
    Public Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As Util.CList)
        ' Every branch receives the same scope stack, so variables visible outside the region are
        ' visible in each branch.
        For Each oSub As CSwitching.CSub In Me.SwitchingList
            Select Case oSub.Elm.ElmKind
                Case EElmKind.SWITCHING
                    Dim oTmpElm As CSwitching = oSub.Elm
                    oTmpElm.SetClassNmToMethodCall(v_lstListOfVars)

                Case EElmKind.LOGIC
                    Dim oTmpElm As CLogic = oSub.Elm
                    oTmpElm.SetClassNmToMethodCall(v_lstListOfVars)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' 関数呼び出し要素を列挙する
    ''' </summary>
    ''' <param name="v_lstElms">戻り値</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetFuncCallElm(ByVal v_lstElms As Util.CList)
        ' Calls are gathered from all branches, not just an active one.
        For Each oSub As CSwitching.CSub In Me.SwitchingList
            Select Case oSub.Elm.ElmKind
                Case EElmKind.SWITCHING
                    Dim oTmpElm As CSwitching = oSub.Elm
                    oTmpElm.GetFuncCallElm(v_lstElms)

                Case EElmKind.LOGIC
                    Dim oTmpElm As CLogic = oSub.Elm
                    oTmpElm.GetFuncCallElm(v_lstElms)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' コンパイラディレクティブか
    ''' </summary>
    ''' <returns>結果。ディレクティブ:true。ディレクティブでない:false</returns>
    ''' <remarks></remarks>
    Public Function IsDirective() As Boolean
        ' Returns True for an empty list, and False as soon as any branch holds a non-directive
        ' element.
        For Each oSub As CSwitching.CSub In Me.SwitchingList
            If oSub.Elm.ElmKind <> EElmKind.DIRECTIVE Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' コード断片の分析
    ''' </summary>
    ''' <param name="v_oRootElm">分析対象のコード断片</param>
    ''' <returns>v_oTargetElm以降の断片</returns>
    ''' <remarks></remarks>
    Public Overrides Function Parse(ByVal v_oRootElm As CCodeFragment) As CCodeFragment

        Dim oSwitchFrag As CCodeFragmentSwitch = v_oRootElm
        For Each oSub As CCodeFragmentSwitch.CSub In oSwitchFrag.SwitchingList
            Dim oElm As CBase = Nothing
            ' The element type is chosen from the first fragment of each branch only.
            Select Case oSub.Fragment.Mode
                Case CCodeFragment.EMode.DIRECTIVE
                    oElm = New CDirective

                Case CCodeFragment.EMode.SWITCH
                    oElm = New CSwitching

                Case CCodeFragment.EMode.OTHER
                    oElm = New CSentenceGrp

            End Select
            oElm.Parse(oSub.Fragment)
            Dim oSubElm As New CSub
            ' The condition string and the parsed element are kept together, so branch order
            ' matches the order in the source fragment.
            oSubElm.Cond = oSub.CondCode
            oSubElm.Elm = oElm
            Me.SwitchingList.Add(oSubElm)
        Next

        ' The region keeps the switch fragment's own code and returns the fragment after the whole
        ' region.
        Me.Code = v_oRootElm.Code
        Return v_oRootElm.ElmNext
    End Function
#End Region '============================================================================================================

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.SWITCHING
    End Sub
#End Region '============================================================================================================

#Region "内部クラス"

    ''' <summary>
    ''' サブエレメント
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CSub
        ''' <summary>
        ''' Holds the condition expression when the branch belongs to an #if.
        ''' </summary>
        Public Cond As String = ""  '#ifの中なら条件式
        Public Elm As CBase
    End Class
#End Region '============================================================================================================

End Class

End Namespace
