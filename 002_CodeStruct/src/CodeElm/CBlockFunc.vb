' Models one function: its declaration parts, its argument declarations and a body block Proc,
' plus lists and flags about calls to and from it. ParseFunc fills these from a method fragment,
' while the shared ChkFunc and ChkFuncFromat decide beforehand whether a run of fragments starts a
' function definition. Tree-wide passes such as parent links, function links, variable lists and
' class-name resolution are forwarded to Proc. GetDclrCode and GetCode rebuild the source text.
Imports Util


Namespace CodeElm
    Public Class CBlockFunc
        Inherits CBlock

        Public Arguments As New CList
        Public Proc As New CBlock
        Public IsClassMethod As Boolean = False
        Public ClassNm As String = ""

        Public VarType As String = ""
        Public PostAttr As String = ""

        ''' <summary>
        ''' ClearCallingUnitList empties these first two lists but keeps FuncCallList, which
        ''' GetInsideCallingFunc reads.
        ''' </summary>
        Public CallingUnitList As New CList
        Public CallingFuncList As New CList
        Public FuncCallList As New CList

        Public IsCalledByOutside As Boolean = False
        Public IsCalledByInside As Boolean = False
        Public IsCallingOutside As Boolean = False
        Public IsCallingInside As Boolean = False

        Public Enum EScorp
            PUB
            PRI
        End Enum

        Sub ClearCallingUnitList()
            Me.CallingUnitList.Clear()
            Me.CallingFuncList.Clear()
        End Sub

        Public Overrides Function GetOverviewCode() As String
            Return Me.GetDclrCode()
        End Function

        ''' <summary>
        ''' A candidate name fragment qualifies only when its first child is "(" and either the
        ''' fragment itself is followed by ":" or that "(" child is followed by "{". Anything else
        ''' is rejected, including a fragment with no child.
        ''' </summary>
        Shared Function ChkFuncFromat(ByVal v_oRootElm As CCodeFragment) As Boolean
            If Not v_oRootElm.HasChild() Then
                Return False
            End If
            If v_oRootElm.ElmChild.Code <> "(" Then
                Return False
            End If

            If pChkSpecialDef(v_oRootElm) Then
                Return True
            End If

            'real function
            'code like this "Void Function()"
            'attr([attr,attr]) Function()
            If pChkBlockBracket(v_oRootElm) Then
                Return True
            End If

            Return False
        End Function

        'code like this "Void Function()"
        'attrcode should be check before call this function.
        Private Shared Function pChkSpecialDef(ByVal v_oRootElm As CCodeFragment) As Boolean
            If v_oRootElm.HasNext Then
                'function def cross module
                'next back process("public :  ")
                If v_oRootElm.ElmNext.Code = ":" Then
                    'file level method definition
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks the parameter-list fragment itself, so a definition needs "{" right after the
        ''' bracket group; a prototype followed by ";" fails here.
        ''' </summary>
        Private Shared Function pChkBlockBracket(ByVal v_oRootElm As CCodeFragment) As Boolean
            If Not v_oRootElm.HasChild Then
                Return False
            End If

            Dim oElm As CCodeFragment = v_oRootElm.ElmChild
            If oElm.HasNext Then
                If oElm.ElmNext.Code = "{" Then
                    Return True
                End If
            End If
            oElm = Nothing
            Return False
        End Function

        ''' <summary>
        ''' Walks forward from v_oRootElm and returns False at the first ";" or directive, so only
        ''' fragments before the end of a statement are tried. On success r_oFuncNmElm holds the
        ''' fragment that passed ChkFuncFromat; otherwise it stays Nothing.
        ''' </summary>
        Shared Function ChkFunc(ByVal v_oRootElm As CCodeFragment, ByRef r_oFuncNmElm As CCodeFragment) As Boolean
            Dim oElm As CCodeFragment

            oElm = v_oRootElm
            r_oFuncNmElm = Nothing
            While oElm IsNot Nothing
                If oElm.Code = ";" Then
                    Return False
                End If

                '2015/06/29 add
                If oElm.Mode = CCodeFragment.EMode.DIRECTIVE Then
                    Return False
                End If

                If ChkFuncFromat(oElm) Then
                    r_oFuncNmElm = oElm
                    Return True
                End If
                oElm = oElm.ElmNext
            End While

            Return False
        End Function

        ''' <summary>
        ''' Assumes the owning file sits directly under the global block.
        ''' </summary>
        Function GetGlobal() As CBlockGlobal
            Return Me.GetParentFile.ParentElm
        End Function


        ''' <summary>
        ''' For a file named "a.c" under a block named "src", this gives "src\a.c".
        ''' </summary>
        Function GetParentFilePath() As String
            Dim oFile As CBlockFile = GetParentFile()
            Dim sDir As String = oFile.ParentBlock.Nm
            Return oFile.ParentBlock.Nm + "\" + oFile.Nm
        End Function

        Function IsSameFile(ByVal v_oFunc As CBlockFunc) As Boolean
            If Me.GetParentFile.Equals(v_oFunc.GetParentFile) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Keeps only the callees in FuncCallList whose owning file is the same object as this
        ''' function's file.
        ''' </summary>
        Function GetInsideCallingFunc() As CList
            Dim lstReturnList As New CList

            For Each oFunc As CBlockFunc In Me.FuncCallList
                If Me.IsSameFile(oFunc) Then
                    lstReturnList.Add(oFunc)
                End If
            Next

            Return lstReturnList
        End Function


        Overrides Sub SetParentBlock(ByVal v_oParentElm As CBase, ByVal v_oParentBlock As CBlock)
            MyBase.SetParentBlock(v_oParentElm, v_oParentBlock)
            Me.Proc.SetParentBlock(Me, Me)
        End Sub

        Overrides Sub SetFuncLink(ByVal v_oGrobal As CBlockGlobal)
            Me.Proc.SetFuncLink(v_oGrobal)
        End Sub

        Overrides Sub MakeVarList()
            Me.Proc.MakeVarList()
        End Sub

        ''' <summary>
        ''' Arguments act as the outermost scope of the function: the list is pushed onto the scope
        ''' list before the body is processed and removed from its end afterwards. Both steps happen
        ''' only when there are arguments, so the push and the removal stay paired.
        ''' </summary>
        Overrides Sub SetClassNmToMethodCall(ByVal v_lstListOfVars As CList)
            'arguments variable is top level variable of function
            If Me.Arguments.Count > 0 Then
                v_lstListOfVars.Add(Arguments)
            End If
            Me.Proc.SetClassNmToMethodCall(v_lstListOfVars)

            If Me.Arguments.Count > 0 Then
                v_lstListOfVars.Remove(v_lstListOfVars.Count - 1)
            End If
        End Sub

        Function GetFuncCallElms() As CList
            Dim oReturnElms As New CList
            Me.Proc.GetFuncCallElm(oReturnElms)
            Return oReturnElms
        End Function


        Public Overrides Function GetCode() As String
            Return Me.GetDclrCode + Me.Proc.GetCodeWithComment
        End Function

        ''' <summary>
        ''' Only the body is searched; the arguments are not.
        ''' </summary>
        Public Overrides Function GetElmByName(ByVal v_sElmName As String) As CBlockFunc
            Dim oFuncDclr As CBlockFunc = Proc.GetElmByName(v_sElmName)
            If oFuncDclr IsNot Nothing Then
                Return oFuncDclr
            End If
            Return Nothing
        End Function

        'IIf Start
        Function GetDclrCode() As String
            Dim sCode As String
            sCode = Me.VarType + " "
            If Me.IsClassMethod Then
                sCode += Me.ClassNm + "::"
            End If
            sCode += Me.Nm


            Dim sArgCode As String = Me.GetArgCode()
            If sArgCode.Length > 0 Then
                sArgCode = Me.AddIndent(sArgCode)
                sCode += "(" + vbCrLf + sArgCode + ")" + vbCrLf
            Else
                sCode = sCode + "()" + vbCrLf
            End If

            Return sCode
        End Function

        Function GetAttrCode() As String
            Return VarType
        End Function

        ''' <summary>
        ''' Joins each argument's code with comment using "," and a line break. No arguments give an
        ''' empty string, which GetDclrCode turns into "()".
        ''' </summary>
        Function GetArgCode() As String
            Dim sCode As String = ""
            Dim sSpliter As String = ""

            For Each oVar As CUnitVarDeclr In Me.Arguments
                If sCode.Length > 0 Then
                    sCode += "," + vbCrLf
                End If
                sCode += oVar.GetCodeWithComment
            Next
            Return sCode
        End Function

        'IIf End

        Overrides Function GetContentsCode() As String
            Return Proc.GetContentsCode()
        End Function

        ''' <summary>
        ''' Code and Nm both take the function name.
        ''' </summary>
        Sub ParseFunc(ByVal v_oMethodFrag As CCodeFragmentMethod)
            With v_oMethodFrag
                Me.VarType = .PreAttr
                Me.PostAttr = .PostAttr
                Me.Comment = .FuncComment
                Me.Code = .FuncNm

                Me.IsClassMethod = .IsClassMethod
                Me.ClassNm = .ClassNm
                Me.Nm = .FuncNm

            End With

            ' Each argument fragment is parsed up to its GetNextEnd and marked as a function
            ' argument; only ParentElm is set here.
            For Each oElm As CCodeFragment In v_oMethodFrag.Arguments
                Dim oUnitVar As New CUnitVarDeclr

                oUnitVar.ParseIn(oElm, oElm.GetNextEnd)
                oUnitVar.IsFuncArg = True

                oUnitVar.ParentElm = Me
                Me.Arguments.Add(oUnitVar)
            Next

            ' A fragment without contents leaves Proc empty, but its parent links are still set
            ' below so later passes can walk it.
            If v_oMethodFrag.Conts IsNot Nothing Then
                Proc.Parse(v_oMethodFrag.Conts)
            End If

            Proc.ParentElm = Me
            Proc.ParentBlock = Me
        End Sub

        Public Sub New()
            MyBase.New()
            ElmKind = EElmKind.FUNC
        End Sub
    End Class
End Namespace
