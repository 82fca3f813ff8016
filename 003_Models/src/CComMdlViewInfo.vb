''' <summary>
''' Wraps a main model element, a message and an optional view element as one entry in a view list.
''' Nm joins the label of the main element with the label of the view element, separated by " / ",
''' and leaves the second out when both are the same element. Each label is the description alone
''' when the title is invalid, "Title(Dscn)" when a description exists, and otherwise the title; a
''' title A with description B gives "A(B)". Kind returns the main element's description. ViewTarget
''' opens the view element's edit form when one was given, otherwise the main element's. Assigning
''' to any of the properties has no effect.
''' </summary>
Public Class CComMdlViewInfo
    Implements IComViewListInfo

    Private m_mdlData As Mdl.CBaseElm = Nothing
    Private m_mdlViewData As Mdl.CBaseElm = Nothing
    Private m_sMsg As String = ""
    Public Property Msg() As String Implements IComViewListInfo.Msg
        Get
            Return m_sMsg
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Property Nm() As String Implements IComViewListInfo.Nm
        Get
            Dim sNm As String = ""
            With m_mdlData
                If .TitleIsInvalid Then
                    sNm = sNm & .MdlDscn
                ElseIf .MdlDscn.Length > 0 Then
                    sNm = sNm & .Title & "(" & .MdlDscn & ")"
                Else
                    sNm = sNm & .Title
                End If
            End With
            If Not IsNothing(m_mdlViewData) Then
                With m_mdlViewData
                    If Not (.Equals(m_mdlData)) Then
                        If Not (sNm.Length = 0) Then
                            sNm = sNm & " / "
                        End If

                        If .TitleIsInvalid Then
                            sNm = sNm & .MdlDscn
                        ElseIf .MdlDscn.Length > 0 Then
                            sNm = sNm & .Title & "(" & .MdlDscn & ")"
                        Else
                            sNm = sNm & .Title
                        End If
                    End If
                End With
            End If
            Return sNm
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Property Kind() As String Implements IComViewListInfo.Kind
        Get
            Return m_mdlData.MdlDscn
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Sub ViewTarget() Implements IComViewListInfo.ViewTarget
        If Not IsNothing(m_mdlViewData) Then
            m_mdlViewData.ViewEditForm()
            Return
        End If
        m_mdlData.ViewEditForm()
    End Sub

    Public Sub New(ByVal v_mdlData As Mdl.CBaseElm, ByVal v_sMsg As String, ByVal v_recViewData As Mdl.CBaseElm)
        m_mdlData = v_mdlData
        m_sMsg = v_sMsg
        m_mdlViewData = v_recViewData
    End Sub
End Class
