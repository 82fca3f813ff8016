Imports Util
Imports Util.CXml
Imports CodeStruct.SimpleCode

Namespace Mdl.Behavior

    ''' <summary>
    ''' One component, that is one source file: its includes, its variables and, as child nodes,
    ''' its behaviors (functions) and classes. With IsClass it is a class inside the file of its
    ''' parent. A component is stored in its own .mdl file and edited in FrmComponent.
    ''' </summary>
    Public Class CComponent
        Inherits CNode

        ''' <summary>
        ''' Include lines as typed, e.g. "&lt;stdio.h&gt;"; CFile adds "#include " or "import "
        ''' when a line lacks it.
        ''' </summary>
        Private m_lstIncludeList As New CList
        Public ReadOnly Property IncludeList() As CList
            Get
                Return m_lstIncludeList
            End Get
        End Property

        ''' <summary>
        ''' The component's variables (CVariable), in declaration order.
        ''' </summary>
        Private m_lstVarList As New CList
        Public ReadOnly Property VarList() As CList
            Get
                Return m_lstVarList
            End Get
        End Property

        Private m_bIsClass As Boolean = False
        Public Property IsClass() As Boolean
            Get
                Return m_bIsClass
            End Get
            Set(ByVal value As Boolean)
                m_bIsClass = value
            End Set
        End Property

        Private m_bIsStatic As Boolean = False
        Public Property IsStatic() As Boolean
            Get
                Return m_bIsStatic
            End Get
            Set(ByVal value As Boolean)
                m_bIsStatic = value
            End Set
        End Property

        Private m_sNameSpace As String = ""
        Public Property NameSpace_() As String
            Get
                Return m_sNameSpace
            End Get
            Set(ByVal value As String)
                m_sNameSpace = value
            End Set
        End Property

        ''' <summary>
        ''' Written before the declaration, e.g. "public" for a class or the return type of a
        ''' behavior.
        ''' </summary>
        Private m_sPreAttr As String = ""
        Public Property PreAttr() As String
            Get
                Return m_sPreAttr
            End Get
            Set(ByVal value As String)
                m_sPreAttr = value
            End Set
        End Property

        ''' <summary>
        ''' Written after the declaration, e.g. "extends Base" for a class.
        ''' </summary>
        Private m_sPostAttr As String = ""
        Public Property PostAttr() As String
            Get
                Return m_sPostAttr
            End Get
            Set(ByVal value As String)
                m_sPostAttr = value
            End Set
        End Property

        Public Sub AddVar(ByVal v_oVar As CVariable)
            m_lstVarList.Add(v_oVar, Nothing)
        End Sub

        ''' <summary>
        ''' The source text of this component alone, with the options of its parents applied.
        ''' CBehavior overrides it with its function's text.
        ''' </summary>
        Public Overridable Function MakeCode() As String
            Dim oRepStack As New CRepStack()
            Dim oFile As New CFile
            Me.SetEffectorFromParent(oRepStack)
            Me.SetFileCodeInfo(oFile, oRepStack)
            oRepStack.PopAll()
            Return oFile.MakeCode()
        End Function

        ''' <summary>
        ''' Fills the file with this component: includes, variables, a function for each behavior
        ''' and the members of each component child. In Java a component puts its members into a
        ''' class of its own inside v_oFile, declared "[PreAttr ][static ]class Nm[ PostAttr]"; its
        ''' includes still go to v_oFile.
        ''' </summary>
        Public Sub SetFileCodeInfo(ByVal v_oFile As CFile, _
            ByVal v_oRepStack As CRepStack)
            Dim oTarget As CFile = v_oFile

            If v_oFile.IsJava() Then
                Dim oClass As CClass = v_oFile.AddClass()
                Dim sDeclare As String = "class " & Me.Nm
                If Me.IsStatic Then
                    sDeclare = "static " & sDeclare
                End If
                If Me.PreAttr.Length > 0 Then
                    sDeclare = Me.PreAttr & " " & sDeclare
                End If
                If Me.PostAttr.Length > 0 Then
                    sDeclare = sDeclare & " " & Me.PostAttr
                End If
                oClass.DeclareCode = sDeclare
                oClass.NameSpace_ = Me.NameSpace_
                oTarget = oClass
            End If

            For i As Integer = 0 To m_lstIncludeList.Count - 1
                v_oFile.AddInclude(CStr(m_lstIncludeList(i)))
            Next

            For i As Integer = 0 To m_lstVarList.Count - 1
                With CType(m_lstVarList(i), CVariable)
                    oTarget.AddVar(.Nm, .DataType, .DefValInput, .Dscn)
                End With
            Next

            For Each mdl As CNode In ChildNodes
                If TypeOf mdl Is CBehavior Then
                    DirectCast(mdl, CBehavior).SetFuncCodeInfo(oTarget.AddFunc(), v_oRepStack)
                Else
                    DirectCast(mdl, CComponent).SetFileCodeInfo(oTarget, v_oRepStack)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds the component's own values beside what CNode writes: INC_LIST (one REC per
        ''' include), VAR_LIST (one REC group per variable), NAME_SPACE, PRE_ATTR, POST_ATTR,
        ''' IS_STATIC and IS_CLASS. Empty strings and False flags are not written.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                .AddStrListAsNodeAry(m_lstIncludeList, "INC_LIST")

                Dim ndaVar As NodeArray = .AddGrpArray("VAR_LIST")
                For i As Integer = 0 To m_lstVarList.Count - 1
                    CType(m_lstVarList(i), CVariable).SetInfoToNode(ndaVar.AddGroup())
                Next

                If m_sNameSpace.Length > 0 Then .AddData("NAME_SPACE", m_sNameSpace)
                If m_sPreAttr.Length > 0 Then .AddData("PRE_ATTR", m_sPreAttr)
                If m_sPostAttr.Length > 0 Then .AddData("POST_ATTR", m_sPostAttr)
                If m_bIsStatic Then .AddData("IS_STATIC", CStr(m_bIsStatic))
                If m_bIsClass Then .AddData("IS_CLASS", CStr(m_bIsClass))
            End With
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                m_lstIncludeList.Clear() : .GetStrListFromNodeAry("INC_LIST", m_lstIncludeList)

                m_lstVarList.Clear()
                If .ChildExists("VAR_LIST") Then
                    For Each ndVar As NodeTree In CType(.GetChild("VAR_LIST"), NodeTree).ChildNodes
                        Dim oVar As CVariable = CType(CVariable.GetNewRec(), CVariable)
                        oVar.GetInfoByNode(ndVar)
                        AddVar(oVar)
                    Next
                End If

                m_sNameSpace = .GetChildVal("NAME_SPACE")
                m_sPreAttr = .GetChildVal("PRE_ATTR")
                m_sPostAttr = .GetChildVal("POST_ATTR")
                m_bIsStatic = False
                If .GetChildVal("IS_STATIC").Length > 0 Then
                    m_bIsStatic = CBool(.GetChildVal("IS_STATIC"))
                End If
                ' IS_CLASS is written only for a class; without it the value set before loading
                ' (CreateElm("class")) stays.
                If .GetChildVal("IS_CLASS").Length > 0 Then
                    m_bIsClass = CBool(.GetChildVal("IS_CLASS"))
                End If
            End With
        End Sub

        ''' <summary>
        ''' Copies from Me into v_mdlData. Variables are cloned, so editing the copy leaves these
        ''' untouched.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CComponent)
                .m_bIsClass = m_bIsClass
                .m_bIsStatic = m_bIsStatic
                .m_sNameSpace = m_sNameSpace
                .m_sPreAttr = m_sPreAttr
                .m_sPostAttr = m_sPostAttr

                .m_lstIncludeList.Clear()
                For i As Integer = 0 To m_lstIncludeList.Count - 1
                    .m_lstIncludeList.Add(m_lstIncludeList(i), Nothing)
                Next

                .m_lstVarList.Clear()
                For i As Integer = 0 To m_lstVarList.Count - 1
                    .AddVar(CType(CType(m_lstVarList(i), CVariable).Clone(), CVariable))
                Next
            End With
        End Sub

        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If

            With DirectCast(v_mdlData, CComponent)
                If .m_bIsClass <> m_bIsClass Then Return True
                If .m_bIsStatic <> m_bIsStatic Then Return True
                If .m_sNameSpace <> m_sNameSpace Then Return True
                If .m_sPreAttr <> m_sPreAttr Then Return True
                If .m_sPostAttr <> m_sPostAttr Then Return True

                If .m_lstIncludeList.Count <> m_lstIncludeList.Count Then Return True
                For i As Integer = 0 To m_lstIncludeList.Count - 1
                    If CStr(.m_lstIncludeList(i)) <> CStr(m_lstIncludeList(i)) Then Return True
                Next

                If .m_lstVarList.Count <> m_lstVarList.Count Then Return True
                For i As Integer = 0 To m_lstVarList.Count - 1
                    If CType(m_lstVarList(i), CVariable).HasDiff(CType(.m_lstVarList(i), CVariable)) Then
                        Return True
                    End If
                Next
            End With

            Return False
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return New FrmComponent
        End Function

        Public Shared Function GetNewRec() As CBaseElm
            Return New CComponent()
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' Protected so that records are created through GetNewRec.
        ''' </summary>
        Protected Sub New()
        End Sub

    End Class

End Namespace
