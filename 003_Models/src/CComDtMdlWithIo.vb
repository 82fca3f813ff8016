''' <summary>
''' Pairs one data definition with a flag saying whether it is an input; the flag starts as True and
''' the data stays Nothing until Dt is assigned.
''' </summary>
Public Class CComDtMdlWithIo
    Private m_recDt As Mdl.Worker.Dt.CDtBase = Nothing
    Private m_bIsInput As Boolean = True

    Public Sub New()

    End Sub

    Public Overloads Property Dt() As Mdl.Worker.Dt.CDtBase
        Set(ByVal value As Mdl.Worker.Dt.CDtBase)
            m_recDt = value
        End Set
        Get
            Return m_recDt
        End Get
    End Property
    Public Overloads Property IsInput() As Boolean
        Set(ByVal value As Boolean)
            m_bIsInput = value
        End Set
        Get
            Return m_bIsInput
        End Get
    End Property

End Class
