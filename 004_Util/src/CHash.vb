' Keeps objects under string keys in a Hashtable and moves them to and from the ordered CList.
' MakeList copies every pair into a new CList, and UpdateByList writes a CList's pairs back by
' key.
Option Explicit On
Option Strict On

Public Class CHash

    Private m_hsHash As New Hashtable()

    'カウント
    Public ReadOnly Property Count As Integer
        Get
            Return m_hsHash.Count
        End Get
    End Property

    'キー存在チェック
    Public Function Contains(ByVal v_sKey As String) As Boolean
        Return m_hsHash.Contains(v_sKey)
    End Function

    '追加
    Public Sub Add(ByVal v_oItem As Object, ByVal v_sKey As String)
        ' Hashtable.Add throws when the key is already present; AddWithKeychk checks first and
        ' leaves the old item in place.
        m_hsHash.Add(v_sKey, v_oItem)
    End Sub
    'キーチェック(keyがある場合は追加しない)
    Public Sub AddWithKeychk(ByVal v_oItem As Object, ByVal v_sKey As String)
        If Contains(v_sKey) Then Return
        Add(v_oItem, v_sKey)
    End Sub

    'インデクサー
    Default Public Property Item(ByVal v_sKey As String) As Object
        Get
            Return m_hsHash.Item(v_sKey)
        End Get
        Set(ByVal Value As Object)
            ' The setter replaces the value of an existing key or adds the key when absent, and
            ' the getter returns Nothing for an absent key.
            m_hsHash.Item(v_sKey) = Value
        End Set
    End Property
    'キーリストの作成
    Public Function MakeList() As CList
        Dim l_oRtn As New CList()

        '基本リストに設定
        For Each l_sKey As String In m_hsHash.Keys
            Dim l_oItem As Object = m_hsHash.Item(l_sKey)
            l_oRtn.add(l_oItem, l_sKey)
        Next

        Return l_oRtn
    End Function

    'リストからのハッシュテーブル変更
    Public Sub UpdateByList(ByVal v_lstHash As CList)

        Dim l_lstHash As CList = v_lstHash

        For i As Integer = 0 To l_lstHash.Count - 1

            Dim l_sKey As String = l_lstHash.Key(i)
            Dim l_oItem As Object = l_lstHash(i)
            ' Keys that are not in the list keep their current values.
            m_hsHash.Item(l_sKey) = l_oItem

        Next

    End Sub

    Public Sub New()
    End Sub

End Class
