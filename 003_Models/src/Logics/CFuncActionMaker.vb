' Builds function-map group boxes from parsed code elements. MakeExpByGlobal, MakeExpByDir,
' MakeExpByFile and MakeExpByClass walk the tree top-down, creating one group per directory, file
' and class and one leaf box per function. Each result is stored on its element's FuncMapExp.
' MakeFuncLinkExp then reuses those stored leaf boxes to build a call map for one function,
' following its call lists depth-first. Functions without a FuncMapExp are left out of that call
' map, so the tree maps must be built first.
Imports BoxView
Imports CodeStruct.CodeElm

Namespace Logics
    ''' <summary> 関数機能マップ生成屋さん </summary>
    Public Class CFuncActionMaker

        ''' <summary> Functions on the current link walk path </summary>
        Private m_oPath As New System.Collections.Generic.List(Of CBlockFunc)


        ''' <summary> 関数機能マップを作成 </summary>
        Public Shared Function MakeFuncExp(ByVal v_oCodeElm As CBase) As CBoxExpGrp
            ' Only global-area and file elements are handled; any other kind returns Nothing.
            Dim oMaker As New CFuncActionMaker
            Dim oExp As CFuncGrpExp = Nothing
            Select Case v_oCodeElm.ElmKind
                Case CBase.EElmKind.GLOBAL_AREA
                    oExp = oMaker.MakeExpByGlobal(v_oCodeElm)
                Case CBase.EElmKind.FILE
                    oExp = oMaker.MakeExpByFile(v_oCodeElm)
            End Select
            Return oExp
        End Function

        Public Shared Function MakeFuncLinkExpS(ByVal v_oFuncElm As CBlockFunc) As CBoxExpGrp
            Dim oMaker As New CFuncActionMaker
            Return oMaker.MakeFuncLinkExp(v_oFuncElm)
        End Function

        ''' <summary>
        ''' The function's own box is placed first and kept in PosNode. The boxes from the walk over
        ''' CallingFuncList follow, then those from the walk over FuncCallList, each stacked by
        ''' AddNewBox.
        ''' </summary>
        Public Function MakeFuncLinkExp(ByVal v_oFuncElm As CBlockFunc) As CBoxExpGrp
            Dim oExp As CFuncGrpExp = Me.pCreateFuncGrpExp
            oExp.CodeElm = v_oFuncElm
            oExp.PosNode = oExp.AddNewBox(CType(v_oFuncElm, CBlock).FuncMapExp)
            Me.pMakeFuncLinkExpCalling(oExp, v_oFuncElm)
            Me.pMakeFuncLinkExpFuncCall(oExp, v_oFuncElm)
            Return oExp
        End Function

        ''' <summary> グローバル機能マップを作成 </summary>
        Public Function MakeExpByGlobal(ByVal v_oGlobalElm As CBlockGlobal) As CBoxExpGrp

            ' An existing map on the global element is reused. Only directories still lacking a
            ' map are added, and MakeExpByDir sets that map, so a repeated call skips directories
            ' that are already placed.
            Dim oGrpExp As CBoxExpGrp = CType(v_oGlobalElm, CBlock).FuncMapExp

            If oGrpExp Is Nothing Then
                oGrpExp = Me.pCreateFuncGrpExp
                oGrpExp.CodeElm = v_oGlobalElm
                CType(v_oGlobalElm, CBlock).FuncMapExp = oGrpExp
            End If

            For Each oDir As CBlock In CType(v_oGlobalElm, CBlock).CodeElmList
                If oDir.FuncMapExp Is Nothing Then
                    Dim oDirExp As CBoxExp = Me.MakeExpByDir(oDir)
                    oGrpExp.AddNewBox(oDirExp)
                End If
            Next

            ' Returns the map stored on the element, which is oGrpExp whether it was found or
            ' created above.
            Return CType(v_oGlobalElm, CBlock).FuncMapExp
        End Function
        ''' <summary> ディレクトリの機能マップを作成 </summary>
        Public Function MakeExpByDir(ByVal v_oDirElm As CBlockDir) As CBoxExpGrp
            Dim oGrpExp As CBoxExpGrp = Me.pCreateFuncGrpExp

            ' Children that already have a map are skipped, so a child mapped earlier is not
            ' placed again under this directory.
            For Each oChild As CBlock In v_oDirElm.CodeElmList
                If oChild.FuncMapExp Is Nothing Then
                    Dim oChildExp As CBoxExp = Nothing

                    Select Case oChild.ElmKind
                        Case CBase.EElmKind.DIR
                            oChildExp = Me.MakeExpByDir(oChild)

                        Case CBase.EElmKind.FILE
                            oChildExp = Me.MakeExpByFile(oChild)
                    End Select

                    oGrpExp.AddNewBox(oChildExp)
                End If

            Next


            ' The map is stored on the directory only after its children are built; Nm and Dscn
            ' both take the directory name.
            v_oDirElm.FuncMapExp = oGrpExp
            oGrpExp.CodeElm = v_oDirElm
            oGrpExp.Nm = v_oDirElm.Nm
            oGrpExp.Dscn = v_oDirElm.Nm


            Return oGrpExp
        End Function
        ''' <summary> ファイル機能マップを作成 </summary>
        Public Function MakeExpByFile(ByVal v_oFileElm As CBlockFile) As CBoxExpGrp
            Dim oGrpExp As CBoxExpGrp = Me.pCreateFuncGrpExp

            'クラス機能マップを取得
            For Each oClass As CBase In v_oFileElm.ClassList
                Select Case oClass.ElmKind
                    Case CBase.EElmKind.CLAS
                        Dim oClassExp As CBoxExp = Me.MakeExpByClass(oClass)
                        oGrpExp.AddNewBox(oClassExp)
                End Select
            Next

            For Each oElm As CBase In CType(v_oFileElm, CBlock).CodeElmList
                Select Case oElm.ElmKind
                    Case CBase.EElmKind.FUNC
                        Dim oFuncExp As CBoxExp = Me.pMakeFuncExp(oElm)
                        oGrpExp.AddNewBox(oFuncExp)

                End Select
            Next

            v_oFileElm.FuncMapExp = oGrpExp
            oGrpExp.CodeElm = v_oFileElm
            oGrpExp.Nm = v_oFileElm.Nm
            oGrpExp.Dscn = v_oFileElm.Nm

            Return oGrpExp
        End Function

        ''' <summary> クラス機能マップ作成 </summary>
        Public Function MakeExpByClass(ByVal v_oClassElm As CBlockClass) As CBoxExpGrp


            Dim oGrpExp As CBoxExpGrp = Me.pCreateFuncGrpExp

            For Each oElm As CBase In CType(v_oClassElm, CBlock).CodeElmList
                Select Case oElm.ElmKind
                    Case CBase.EElmKind.FUNC
                        Dim oFuncExp As CBoxExp = Me.pMakeFuncExp(oElm)
                        oGrpExp.AddNewBox(oFuncExp)

                End Select
            Next

            ' Names come from ClassNm rather than Nm.
            v_oClassElm.FuncMapExp = oGrpExp
            oGrpExp.CodeElm = v_oClassElm
            oGrpExp.Nm = v_oClassElm.ClassNm
            oGrpExp.Dscn = v_oClassElm.ClassNm
            Return oGrpExp

        End Function

        ''' <summary>
        ''' Builds the leaf box for one function; storing it on FuncMapExp is what lets the call-map
        ''' walks find it later.
        ''' </summary>
        Private Function pMakeFuncExp(ByVal v_oFuncElm As CBlockFunc) As CBoxExp
            Dim oExp As CBoxExp = CBoxExp.GetNewRec
            v_oFuncElm.FuncMapExp = oExp
            oExp.CodeElm = v_oFuncElm
            oExp.Nm = v_oFuncElm.Nm
            oExp.Dscn = v_oFuncElm.Nm

            Return oExp
        End Function

        Private Function pCreateFuncGrpExp() As CBoxExpGrp
            ' Every group made by this class comes from here.
            Dim oExp As CBoxExpGrp = CFuncGrpExp.GetNewRec
            Return oExp
        End Function

        ''' <summary>
        ''' Walks CallingFuncList depth-first, skipping any function that has no map or is already
        ''' on the current branch. Example: A lists B and B lists A; from A, B is added, then A is
        ''' found in m_oPath and skipped. A function reached through two branches is added once per
        ''' branch.
        ''' </summary>
        Private Sub pMakeFuncLinkExpCalling(ByVal v_oGrp As CFuncGrpExp, ByVal v_oFuncElm As CBlockFunc)
            m_oPath.Add(v_oFuncElm)
            For Each oFunc As CBlockFunc In v_oFuncElm.CallingFuncList
                If Not oFunc.FuncMapExp Is Nothing AndAlso Not m_oPath.Contains(oFunc) Then
                    Dim oChild As CBoxExp = oFunc.FuncMapExp

                    v_oGrp.AddNewBox(oChild)
                    ' Recurses through the box's CodeElm, which pMakeFuncExp set to the function
                    ' itself.
                    Me.pMakeFuncLinkExpCalling(v_oGrp, oChild.CodeElm)
                End If
            Next
            ' Removing on exit keeps m_oPath limited to the current branch and leaves it empty for
            ' the next walk.
            m_oPath.Remove(v_oFuncElm)
        End Sub
        ''' <summary>
        ''' The same walk over FuncCallList, sharing m_oPath, which the walk over CallingFuncList
        ''' has already emptied.
        ''' </summary>
        Private Sub pMakeFuncLinkExpFuncCall(ByVal v_oGrp As CFuncGrpExp, ByVal v_oFuncElm As CBlockFunc)
            m_oPath.Add(v_oFuncElm)
            For Each oFunc As CBlockFunc In v_oFuncElm.FuncCallList
                If Not oFunc.FuncMapExp Is Nothing AndAlso Not m_oPath.Contains(oFunc) Then
                    Dim oChild As CBoxExp = oFunc.FuncMapExp

                    v_oGrp.AddNewBox(oChild)
                    Me.pMakeFuncLinkExpFuncCall(v_oGrp, oChild.CodeElm)
                End If
            Next
            m_oPath.Remove(v_oFuncElm)
        End Sub

    End Class
End Namespace
