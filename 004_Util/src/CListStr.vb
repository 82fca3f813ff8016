''' <summary>
''' Keeps an ordered list of string key/value pairs, each an Info object held in a CList under its
''' Key, so a pair is reached by position or, ignoring case, by key. Lookups that miss give Nothing
''' or an empty string rather than an exception. CopyTo and Add(Info) share the same Info objects
''' between lists, while AddList makes new ones. ResetKey re-adds every pair so the stored keys
''' follow Keys changed on the Info objects.
''' </summary>
Public Class CListStr

    Private m_lstInfoList As New CList()
    '***************************************
    '        コンストラクタ
    '***************************************
    Public Sub New()

    End Sub

    '***************************************
    '        情報取得
    '***************************************

    Public ReadOnly Property Count() As Integer
        Get
            Return m_lstInfoList.Count()
        End Get
    End Property

    Public Class Info
        Public Key As String = ""
        Public Val As String = ""
    End Class

    ''' <summary>
    ''' The Info pairs in order, for For Each.
    ''' </summary>
    Public ReadOnly Property Items() As IEnumerable
        Get
            Return m_lstInfoList
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal v_iIdx As Integer) As CListStr.Info
        Get
            Return CType(m_lstInfoList(v_iIdx), CListStr.Info)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal v_sKey As String) As CListStr.Info
        Get
            Return CType(m_lstInfoList(v_sKey), CListStr.Info)
        End Get
    End Property

    Public Property Val(ByVal v_iIdx As Integer) As String
        Get
            ' Positions at or past Count read as "", and the setter ignores them.
            If (v_iIdx >= m_lstInfoList.Count) Then
                Return ""
            End If
            Return CType(m_lstInfoList(v_iIdx), CListStr.Info).Val
        End Get
        Set(ByVal Value As String)
            If (v_iIdx >= m_lstInfoList.Count) Then
                Return
            End If
            CType(m_lstInfoList(v_iIdx), CListStr.Info).Val = Value
        End Set
    End Property

    Public Property Val(ByVal v_sKey As String) As String
        Get
            ' A missing key reads as "", and the setter then does nothing; it never adds a pair.
            Dim l_oInfo As CListStr.Info = CType(m_lstInfoList(v_sKey), CListStr.Info)
            If (IsNothing(l_oInfo)) Then Return ""

            Return l_oInfo.Val
        End Get
        Set(ByVal Value As String)
            Dim l_oInfo As CListStr.Info = CType(m_lstInfoList(v_sKey), CListStr.Info)
            If (IsNothing(l_oInfo)) Then Return

            l_oInfo.Val = Value
        End Set
    End Property

    Public ReadOnly Property Key(ByVal v_iIdx As Integer) As String
        Get
            If (v_iIdx >= m_lstInfoList.Count) Then
                Return ""
            End If

            Return CType(m_lstInfoList(v_iIdx), CListStr.Info).Key
        End Get
    End Property

    '配列値の取得関数
    Public Function ItemAsAry(ByVal v_iIdx As Integer) As String()
        Return New String() {Item(v_iIdx).Key, Item(v_iIdx).Val}
    End Function

    '***************************************
    '        情報操作
    '***************************************

    Public Function Contains(ByVal v_sKey As String) As Boolean
        Return m_lstInfoList.Contains(v_sKey)
    End Function

    Public Sub Clear()
        m_lstInfoList.Clear()
    End Sub

    Public Function Add(ByVal v_sKey As String, ByVal v_sVal As String) As CListStr.Info
        Dim l_oInfo As New CListStr.Info()
        l_oInfo.Key = v_sKey
        l_oInfo.Val = v_sVal
        ' A key already present, in any case, makes the CList throw. The returned Info is the
        ' stored one, so edits to it show in the list.
        m_lstInfoList.add(l_oInfo, v_sKey)

        Return l_oInfo
    End Function

    Public Sub Add(ByVal v_oInfo As CListStr.Info)
        ' The Info is stored under its Key as it is now; if Key changes later, the Info stays
        ' under the old key until ResetKey.
        m_lstInfoList.Add(v_oInfo, v_oInfo.Key)
    End Sub

    Public Function Remove(ByVal v_sKey As String) As CListStr.Info
        ' The Info is read before removing, and a missing key returns Nothing.
        Dim l_oInfo As CListStr.Info = Item(v_sKey)
        m_lstInfoList.Remove(v_sKey)

        Return l_oInfo
    End Function

    '値が異なるかチェック
    Public Function HasDiff(ByVal v_lstTarget As CListStr) As Boolean

        ' Pairs are compared by position, so the same pairs in another order count as a
        ' difference; two empty lists have none.
        With v_lstTarget
            'カウントが異なればNG
            If Count <> .Count Then
                Return True
            End If

            For I As Integer = 0 To .Count - 1
                If (Item(I).Key <> .Item(I).Key) Then
                    Return True
                End If
                If (Item(I).Val <> .Item(I).Val) Then
                    Return True
                End If
            Next
        End With

        Return False

    End Function

    'オブジェクトのコピーを作成
    Public Sub CopyTo(ByVal v_lstTarget As CListStr)
        ' The target is cleared, then given the same Info objects, so changing a Val in one list
        ' shows in the other.
        v_lstTarget.Clear()

        For I As Integer = 0 To Count - 1
            v_lstTarget.Add(Item(I))
        Next
    End Sub

    '別のリストからの追加
    Public Sub AddList(ByVal v_lstTarget As CListStr)
        With v_lstTarget
            For I As Integer = 0 To .Count - 1
                Dim l_oInfo As CListStr.Info = .Item(I)
                ' New Info objects are made, so the lists stay independent; a key already here
                ' makes Add throw.
                Add(l_oInfo.Key, l_oInfo.Val)
                l_oInfo = Nothing
            Next
        End With
    End Sub

    'キーの再構成
    Public Sub ResetKey()
        '現在の内容をいったん別リストに格納
        Dim l_lstNew As New CListStr()
        ' Copying out and back stores each Info again under its current Key: an Info added as "a"
        ' whose Key was then set to "b" is found by Contains("b") afterwards. Clearing the
        ' temporary list leaves the shared Infos here.
        CopyTo(l_lstNew)

        'リストの初期化
        Clear()

        '新リストをコピー
        l_lstNew.CopyTo(Me)
        l_lstNew.Clear()

    End Sub

End Class
