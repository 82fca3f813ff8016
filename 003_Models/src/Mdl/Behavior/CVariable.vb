Imports Util
Imports Util.CXml

Namespace Mdl.Behavior

    ''' <summary>
    ''' One variable of a component: its data type, name, comment (Dscn) and the initial value as
    ''' the user typed it. Edited in the component's form (FrmComponent).
    ''' </summary>
    Public Class CVariable
        Inherits CBaseElm

        Private m_sDataType As String = ""
        Public Property DataType() As String
            Get
                Return m_sDataType
            End Get
            Set(ByVal value As String)
                m_sDataType = value
            End Set
        End Property

        ''' <summary>
        ''' Empty means the variable is declared without an initial value.
        ''' </summary>
        Private m_sDefValInput As String = ""
        Public Property DefValInput() As String
            Get
                Return m_sDefValInput
            End Get
            Set(ByVal value As String)
                m_sDefValInput = value
            End Set
        End Property

        Public Shared Function GetNewRec() As CBaseElm
            Return New CVariable()
        End Function

        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CVariable)
                .m_sDataType = m_sDataType
                .m_sDefValInput = m_sDefValInput
            End With
        End Sub

        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            With DirectCast(v_mdlData, CVariable)
                If .m_sDataType <> m_sDataType Then Return True
                If .m_sDefValInput <> m_sDefValInput Then Return True
            End With
            Return False
        End Function

        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                ' Empty values are not written, and read back as "".
                If m_sDataType.Length > 0 Then .AddData("DATA_TYPE", m_sDataType)
                If m_sDefValInput.Length > 0 Then .AddData("DEF_VAL", m_sDefValInput)
            End With
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                m_sDataType = .GetChildVal("DATA_TYPE")
                m_sDefValInput = .GetChildVal("DEF_VAL")
            End With
        End Sub

        ''' <summary>
        ''' A variable has no form of its own; its component's form edits it.
        ''' </summary>
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        Public Overrides Sub SetMdlLink()
        End Sub

    End Class

End Namespace
