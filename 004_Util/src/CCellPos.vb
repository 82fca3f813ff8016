''' <summary>
''' A mutable row and column pair for a cell position. The Move methods shift this same instance by
''' one step and return it, so calls can be chained. Clone gives an independent copy when the
''' original must stay put.
''' </summary>
Public Class CCellPos

#Region "変数"
    Private m_iRow As Integer = 0
    Private m_iClm As Integer = 0
#End Region

#Region "プロパティ"
    Public Property Row() As Integer
        Get
            Return m_iRow
        End Get
        Set(ByVal value As Integer)
            m_iRow = value
        End Set
    End Property

    Public Property Clm() As Integer
        Get
            Return m_iClm
        End Get
        Set(ByVal value As Integer)
            m_iClm = value
        End Set
    End Property
#End Region

#Region "メソッド"
    Public Function MoveUp() As CCellPos
        ' No lower bound is kept, so moving up from row 0 gives -1.
        m_iRow -= 1
        Return Me
    End Function

    Public Function MoveDown() As CCellPos
        m_iRow += 1
        Return Me
    End Function

    Public Function MoveLeft() As CCellPos
        m_iClm -= 1
        Return Me
    End Function

    Public Function MoveRight() As CCellPos
        m_iClm += 1
        Return Me
    End Function

    Public Sub SetData(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        m_iRow = v_iRow
        m_iClm = v_iClm
    End Sub

    ''' <summary>
    ''' Copies through SetData, so later moves on either object leave the other unchanged.
    ''' </summary>
    Public Function Clone() As CCellPos
        Dim l_oPos As New CCellPos()
        l_oPos.SetData(Me.Row, Me.Clm)
        Return l_oPos
    End Function
#End Region

#Region "コンストラクタ/デストラクタ"
    Public Sub New(ByVal v_iRow As Integer, ByVal v_iClm As Integer)
        m_iRow = v_iRow
        m_iClm = v_iClm
    End Sub

    Public Sub New()

    End Sub
#End Region
End Class
