' Builds a tree-view node hierarchy from a chain of code fragments linked through ElmNext.
' MakeNode creates a node labelled "root", and pAddNode adds one child per fragment in the chain.
' It recurses into each fragment's ElmChild chain beneath that fragment's node. For a switch
' fragment, it first adds one node per condition, each holding that condition's own fragment
' chain.
Imports CodeStruct

''' <summary>
''' CodeFragment用ノード
''' </summary>
Public Class CTreeViewNodeCodeFrag
    Inherits Util.CTreeViewNode

    Public Shared Function MakeNode(ByVal v_oElm As CCodeFragment) As CTreeViewNodeCodeFrag
        Dim oNode As New CTreeViewNodeCodeFrag With {.Text = "root"}
        Call oNode.pAddNode(v_oElm)
        Return oNode
    End Function

    Private Sub pAddNode(ByVal v_oNode As CCodeFragment)
        Dim oElm As CCodeFragment = v_oNode

        ' Nodes are added to the instance pAddNode runs on, so each recursive call fills the node
        ' it is invoked on.
        With MyBase.Nodes
            Dim oNode As CTreeViewNodeCodeFrag
            While oElm IsNot Nothing
                oNode = New CTreeViewNodeCodeFrag
                oNode.Text = oElm.Code.Trim

                ' The sub-code label is appended only when SubCodeList has entries.
                If oElm.SubCodeList.Count > 0 Then
                    oNode.Text &= " Sub: " & oElm.SubCode.Trim
                End If
                .Add(oNode)

                '判断
                If oElm.Mode = CCodeFragment.EMode.SWITCH Then
                    ' The cast depends on a SWITCH-mode fragment being a CCodeFragmentSwitch.
                    Dim mdl As CCodeFragmentSwitch = CType(oElm, CCodeFragmentSwitch)
                    Dim oNodeInner As CTreeViewNodeCodeFrag
                    For Each oSub As CCodeFragmentSwitch.CSub In mdl.SwitchingList
                        oNodeInner = New CTreeViewNodeCodeFrag
                        oNodeInner.Text = oSub.CondCode
                        oNode.Nodes.Add(oNodeInner)
                        Call oNodeInner.pAddNode(oSub.Fragment)
                    Next

                End If

                '子要素
                If oElm.ElmChild IsNot Nothing Then
                    Call oNode.pAddNode(oElm.ElmChild)
                End If

                ' The loop stops when ElmNext is Nothing, so a Nothing input leaves the node
                ' without children.
                oElm = oElm.ElmNext
            End While
        End With
    End Sub

    Public Sub New()
    End Sub

End Class
