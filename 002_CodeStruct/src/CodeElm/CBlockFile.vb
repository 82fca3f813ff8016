' Builds and walks the block tree for one source file. ParseFileCode turns the file fragment's
' include, define, loose-code, method and class lists into directives, sentences, function blocks
' and class blocks, and hangs each one under this file or under its class. The other methods then
' pass tree-wide steps down to the class blocks and the file-level functions. These steps are
' parent links, method registration with the global block, class-name resolution of method calls
' and function links.
Imports Util

Namespace CodeElm
    Public Class CBlockFile
        Inherits CBlock

        Public IncludeList As New CList
        Public DefineList As New CList
        Public SubCodeList As New CList
        ''' <summary>
        ''' Set once SetClassNmToMethodCall has run; nothing shown here resets it.
        ''' </summary>
        Public IsSetMethodCall As Boolean = False

        Public ClassList As New CList

        Public Overrides Function GetOverviewCode() As String
            Dim oSb As New System.Text.StringBuilder
            For Each oClass As CBlockClass In ClassList
                oSb.AppendLine("Class:" + oClass.Nm)
            Next
            For Each oFunc As CBlockFunc In Me.CodeElmList
                oSb.AppendLine(oFunc.Nm + "()")
            Next

            Return oSb.ToString
        End Function

        ''' <summary>
        ''' Clears the calling lists of every file-level function, and of the class methods through
        ''' the class blocks' inherited version of this method.
        ''' </summary>
        Sub ClearCallingUnitList()
            For Each oClass As CBlockClass In Me.ClassList
                oClass.ClearCallingUnitList()
            Next
            For Each oFunc As CBlockFunc In Me.CodeElmList
                oFunc.ClearCallingUnitList()
            Next
        End Sub

        ''' <summary>
        ''' Each class gets one CHash of its methods keyed by name, and the hash is registered
        ''' together with the class; file-level functions are registered one by one.
        ''' </summary>
        Sub RegistMethod(ByVal v_oGlobal As CBlockGlobal)
            For Each oClass As CBlockClass In Me.ClassList
                Dim oFuncHash As New CHash

                For Each oFunc As CBlockFunc In oClass.CodeElmList
                    oFuncHash.AddWithKeychk(oFunc, oFunc.Nm)
                Next

                v_oGlobal.RegistClassHash(oFuncHash, oClass)
            Next
            For Each oFunc As CBlockFunc In Me.CodeElmList
                v_oGlobal.RegistFuncHash(oFunc)
            Next
        End Sub

        Overrides Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)
            MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
            ' Classes take this file as both their parent element and their parent block.
            For Each oClass As CBlockClass In Me.ClassList
                oClass.SetParentBlock(Me, Me)
            Next
        End Sub

        Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As CList)
            ' Runs at most once per file, so a second call leaves the scope list and the children
            ' untouched.
            If Not IsSetMethodCall Then
                MyBase.SetClassNmToMethodCall(v_lstListOfVars)
                For Each oClass As CBlockClass In Me.ClassList
                    oClass.SetClassNmToMethodCall(v_lstListOfVars)
                Next
                IsSetMethodCall = True
            End If
        End Sub

        ''' <summary>
        ''' Linear search that returns the first class whose ClassNm equals the given name, or
        ''' Nothing when none does.
        ''' </summary>
        Function GetThisClass(ByVal v_sClassNm As String) As CBlockClass
            For Each oClass As CBlockClass In Me.ClassList
                If oClass.ClassNm = v_sClassNm Then
                    Return oClass
                End If
            Next
            Return Nothing
        End Function

        Overrides Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
            MyBase.SetFuncLink(v_oGrobal)
            For Each oClass As CBlockClass In Me.ClassList
                oClass.SetFuncLink(v_oGrobal)
            Next
        End Sub

        Sub ParseFileCode(ByVal v_oTargetElm As CCodeFragmentFile)
            Me.Comment = v_oTargetElm.Comment

            'include list
            For Each oElm As CCodeFragment In v_oTargetElm.IncludeList
                Dim oDirective As New CDirective
                oDirective.Parse(oElm)
                Me.IncludeList.Add(oDirective)
                oDirective.ParentElm = Me
                oDirective.ParentBlock = Me
            Next
            'define list
            For Each oElm As CCodeFragment In v_oTargetElm.DefineList
                Dim oDirective As New CDirective
                oDirective.Parse(oElm)
                Me.DefineList.Add(oDirective)
                oDirective.ParentElm = Me
                oDirective.ParentBlock = Me
            Next
            'sub code list
            For Each oElm As CCodeFragment In v_oTargetElm.SubCodeList
                Dim lstSentence As New CList
                ' Each loose code fragment runs to its GetNextEnd and may split into several
                ' sentences, all of which hang directly under the file.
                CSentence.MakeSentence(oElm, oElm.GetNextEnd(), lstSentence)
                For Each oSentence As CSentence In lstSentence
                    Me.SubCodeList.Add(oSentence)
                    oSentence.ParentElm = Me
                    oSentence.ParentBlock = Me
                Next

            Next

            'method list
            For Each oElm As CCodeFragmentMethod In v_oTargetElm.MethodList
                Dim oFuncBlock As New CBlockFunc
                oFuncBlock.ParseFunc(oElm)

                ' A method defined outside its class body is attached to the class block for its
                ' ClassNm. That block is created and added on first use, so later methods of the
                ' same class share it.
                If oFuncBlock.IsClassMethod Then
                    'locate class
                    Dim oClassBlock As CBlockClass = Me.GetThisClass(oFuncBlock.ClassNm)
                    If oClassBlock Is Nothing Then
                        oClassBlock = New CBlockClass
                        oClassBlock.ClassNm = oFuncBlock.ClassNm
                        oClassBlock.ParentElm = Me
                        oClassBlock.ParentBlock = Me
                        Me.ClassList.Add(oClassBlock)
                    End If
                    oFuncBlock.ParentElm = oClassBlock
                    oFuncBlock.ParentBlock = oClassBlock
                    oClassBlock.CodeElmList.Add(oFuncBlock)
                Else
                    Me.CodeElmList.Add(oFuncBlock)
                    oFuncBlock.ParentElm = Me
                    oFuncBlock.ParentBlock = Me
                End If

            Next


            'class list
            For Each oElm As CCodeFragmentClass In v_oTargetElm.ClassList
                Dim oClassBlock As New CBlockClass
                oClassBlock.ParseCode(oElm)
                Me.ClassList.Add(oClassBlock)
            Next
        End Sub

        Public Sub New()
            MyBase.New()
            Me.ElmKind = EElmKind.FILE
        End Sub

    End Class
End Namespace
