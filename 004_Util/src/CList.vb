' Keeps objects in order inside a Visual Basic Collection, each wrapped in a CKeyNode with an
' optional string key. Positions are zero-based here and shifted by one for the one-based
' Collection, and keys match without regard to case. Moves such as SwapItem and MoveItemNext take
' a node out and put it back through pInsertByIdx, which appends when the target is one past the
' end. The list is also its own For Each enumerator, with one shared cursor.
Option Explicit On

Public Class CList
    Implements System.Collections.IEnumerator
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' The key is kept beside the data because the Collection cannot hand its keys back; Key,
    ''' GetIdx and the swaps read it from here.
    ''' </summary>
    Private Class CKeyNode
        Public Key As String = ""
        Public Data As Object = Nothing
        Public Sub New(ByVal v_sKey As String, ByVal v_oData As Object)
            Key = v_sKey
            Data = v_oData
        End Sub
    End Class

    ''' <summary>
    ''' Enumerator cursor: -1 before the first MoveNext, then the zero-based position of Current.
    ''' </summary>
    Private m_iCurIdx As Integer = -1 'Enumerator
    Private m_col    As New Collection()

    'カウント
    Public ReadOnly Property Count() As Integer
        Get
            Return m_col.Count
        End Get
    End Property

    'インデクサー
    Default Public Property Item(ByVal v_iIndex As Integer) As Object
        Get
            ' A position out of range gives Nothing instead of an exception, e.g. Item(3) on a
            ' three-item list.
            If (v_iIndex < 0 Or v_iIndex > m_col.Count - 1) Then
                Return Nothing
            Else
                Dim l_oNode As CKeyNode = CType(m_col(v_iIndex + 1), CKeyNode)
                If IsNothing(l_oNode) Then
                    Return Nothing
                Else
                    Return CType(l_oNode.Data, Object)
                End If
            End If
        End Get
        Set(ByVal Value As Object)
            ' The setter has no range check and replaces the node's data in place, keeping its
            ' key.
            Dim l_oNode As CKeyNode = CType(m_col(v_iIndex + 1), CKeyNode)
            If IsNothing(l_oNode) Then
                Add(Value, CStr(v_iIndex + 1))
            Else
                l_oNode.Data = Value
            End If
        End Set
    End Property
    'インデクサー
    Default Public Property Item(ByVal v_sKey As String) As Object
        Get
            ' A missing key makes the Collection throw, and the catch turns that into Nothing.
            Try
                Dim l_oNode As CKeyNode = CType(m_col(v_sKey), CKeyNode)
                If IsNothing(l_oNode) Then
                    Return Nothing
                Else
                    Return CType(l_oNode.Data, Object)
                End If
            Catch e As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Object)
            ' Sets the data of an existing key in place, otherwise appends a new item under that
            ' key.
            If (Contains(v_sKey)) Then
                With CType(m_col(v_sKey), CKeyNode)
                    .Data = Value
                End With
            Else
                Add(Value, v_sKey)
            End If
        End Set
    End Property

    Public Property LastItem() As Object
        Get
            ' On an empty list this reads Item(-1), which the range check turns into Nothing.
            Return Item(Count() - 1)
        End Get
        Set(ByVal Value As Object)
            Item(Count() - 1) = Value
        End Set
    End Property

    ReadOnly Property Key(ByVal v_iIndex As Integer) As String
        Get
            ' The index goes straight to the Collection without a range check; an item added
            ' without a key gives Nothing.
            Dim l_oNode As CKeyNode = CType(m_col(v_iIndex + 1), CKeyNode)
            If IsNothing(l_oNode) Then
                Return ""
            Else
                Return l_oNode.Key
            End If
        End Get
    End Property

    '追加
    Public Sub Add(ByVal v_oItem As Object, Optional ByVal v_sKey As String = Nothing)
        ' An item with no key can be reached only by position; a key already present, in any case,
        ' makes the Collection throw.
        m_col.Add(New CKeyNode(v_sKey, v_oItem), v_sKey)
    End Sub

    'キーチェック(keyがある場合は追加しない)
    Public Sub AddWithKeychk(ByVal v_oItem As Object, Optional ByVal v_sKey As String = Nothing)
        If Contains(v_sKey) Then Return
        Add(v_oItem, v_sKey)
    End Sub

    'リストの先頭にアイテムを追加
    Public Sub InsertFirst(ByVal v_oItem As Object, Optional ByVal v_sKey As String = Nothing)
        InsertTo(0, v_oItem, v_sKey)
    End Sub

    'アイテム挿入
    Public Sub InsertTo(ByVal v_iTargetIdx As Integer, ByVal v_oItem As Object, Optional ByVal v_sKey As String = Nothing)
        ' The Collection's Before position must name an existing item, so v_iTargetIdx must be
        ' from 0 to Count - 1; appending is done by Add.
        m_col.Add(New CKeyNode(v_sKey, v_oItem), v_sKey, v_iTargetIdx + 1)
    End Sub

    'リストアイテムの追加
    Public Sub AddList(ByVal v_lstFrom As CList)
        ' Reads the other list's Collection directly and adds new nodes with the same keys and
        ' data references, so the data objects are shared.
        With v_lstFrom.m_col
            Dim l_total As Integer = .Count
            For i As Integer = 1 To l_total
                Dim l_onode = CType(.Item(i), CKeyNode)
                Add(l_onode.Data, l_onode.Key)
            Next
        End With
    End Sub

    '指定index位置のアイテムを交換
    Public Sub ExchangeDt(ByVal v_iTargetIdx As Integer, ByVal v_oItem As Object, Optional ByVal v_sKey As String = Nothing)
        ' Removing first frees the key for the new item. If the removed item was last, Count now
        ' equals the index, so it is appended: ExchangeDt(2, x) on three items appends.
        Remove(v_iTargetIdx)
        If v_iTargetIdx = Count Then
            Add(v_oItem, v_sKey)
        Else
            InsertTo(v_iTargetIdx, v_oItem, v_sKey)
        End If
    End Sub
    '指定オブジェクトのデータを交換
    Public Sub ExchangeDtByObj(ByVal v_oItemFr As Object, ByVal v_oItemTo As Object, Optional ByVal v_sKey As String = Nothing)
        ' The position is that of the first item whose data equals v_oItemFr; the replacement then
        ' goes there as in ExchangeDt.
        Dim l_iTargetIdx As Integer = GetIdxByObj(v_oItemFr)
        Remove(l_iTargetIdx)
        If l_iTargetIdx = Count Then
            Add(v_oItemTo, v_sKey)
        Else
            InsertTo(l_iTargetIdx, v_oItemTo, v_sKey)
        End If
    End Sub

    '以降
    Public Function GetNext(ByVal v_sKey As String) As Object
        ' An unknown key gives -1, so GetNext returns the first item and GetPrev Nothing; past
        ' either end the range check of Item returns Nothing.
        Dim l_iTargetIdx As Integer = GetIdx(v_sKey)
        Return Me(l_iTargetIdx + 1)
    End Function

    '以前
    Public Function GetPrev(ByVal v_sKey As String) As Object
        Dim l_iTargetIdx As Integer = GetIdx(v_sKey)
        Return Me(l_iTargetIdx - 1)
    End Function

    'アイテムの並び変え
    Public Sub SwapItem(ByVal v_sKey1 As String, ByVal v_sKey2 As String)
        ' Both positions are read before anything moves. Swapping A and C in A, B, C: C is removed
        ' and inserted at 0, giving C, A, B; A is removed and inserted at 2, which now equals
        ' Count and appends, giving C, B, A. Nodes move whole, so each key stays with its data.
        Dim l_iIdx1 As Integer = GetIdx(v_sKey1)
        Dim l_iIdx2 As Integer = GetIdx(v_sKey2)
        Dim l_oNode1 As CKeyNode = CType(m_col(v_sKey1), CKeyNode)
        Dim l_oNode2 As CKeyNode = CType(m_col(v_sKey2), CKeyNode)

        m_col.Remove(v_sKey2)
        pInsertByIdx(l_oNode2, l_iIdx1)
        m_col.Remove(v_sKey1)
        pInsertByIdx(l_oNode1, l_iIdx2)
    End Sub
    Public Sub SwapItem(ByVal v_iIdx1 As Integer, ByVal v_iIdx2 As Integer)
        ' One-based positions for the Collection; the zero-based ones are kept for pInsertByIdx.
        Dim l_iIdx1 As Integer = v_iIdx1 + 1
        Dim l_iIdx2 As Integer = v_iIdx2 + 1
        Dim l_oNode1 As CKeyNode = CType(m_col(l_iIdx1), CKeyNode)
        Dim l_oNode2 As CKeyNode = CType(m_col(l_iIdx2), CKeyNode)
        ' Key and Data are exchanged between the two nodes in place. The nodes are then re-added
        ' at their positions so that the keys in m_col follow the exchanged keys.
        Dim l_oNodeTmp As CKeyNode = New CKeyNode(l_oNode1.Key, l_oNode1.Data)
        l_oNode1.Key = l_oNode2.Key
        l_oNode1.Data = l_oNode2.Data
        l_oNode2.Key = l_oNodeTmp.Key
        l_oNode2.Data = l_oNodeTmp.Data
        ' For one position exchanged with itself, the fields get their own values back and nothing
        ' moves.
        If l_iIdx1 <> l_iIdx2 Then
            ' The higher position goes first so the lower still names the right item: for 0 and 2
            ' on A, B, C, positions 3 then 1 are removed, leaving B.
            m_col.Remove(Math.Max(l_iIdx1, l_iIdx2))
            m_col.Remove(Math.Min(l_iIdx1, l_iIdx2))
            ' The lower target is filled first so the higher one is still valid: in the example
            ' l_oNode1, now holding C, goes to 0, then l_oNode2 goes to 2, which equals Count and
            ' appends, giving C, B, A.
            If l_iIdx1 < l_iIdx2 Then
                pInsertByIdx(l_oNode1, v_iIdx1)
                pInsertByIdx(l_oNode2, v_iIdx2)
            Else
                pInsertByIdx(l_oNode2, v_iIdx2)
                pInsertByIdx(l_oNode1, v_iIdx1)
            End If
        End If
    End Sub

    '次に移動
    Public Sub MoveItemNext(ByVal v_sKey As String)
        Dim l_iIdx1 As Integer = GetIdx(v_sKey)
        ' The last item stays put; moving A in A, B, C removes it and inserts it at 1, giving B,
        ' A, C.
        If l_iIdx1 = Count - 1 Then Return
        Dim l_oNode1 As CKeyNode = CType(m_col(v_sKey), CKeyNode)

        m_col.Remove(v_sKey)
        pInsertByIdx(l_oNode1, l_iIdx1 + 1)
    End Sub
    '前に移動
    Public Sub MoveItemPrev(ByVal v_sKey As String)
        Dim l_iIdx1 As Integer = GetIdx(v_sKey)
        ' The first item stays put; moving C in A, B, C removes it and inserts it at 1, giving A,
        ' C, B.
        If l_iIdx1 = 0 Then Return
        Dim l_oNode1 As CKeyNode = CType(m_col(v_sKey), CKeyNode)

        m_col.Remove(v_sKey)
        pInsertByIdx(l_oNode1, l_iIdx1 - 1)
    End Sub

    'Pushサポート関数
    Public Sub StackPush(ByVal v_oItem As Object)
        ' Pushed items are appended without a key and StackPop takes from the end, so the last
        ' pushed comes out first; an empty list pops Nothing.
        Add(v_oItem)
    End Sub
    'Popサポート関数
    Public Function StackPop() As Object
        If (Count > 0) Then
            Return Remove(Count - 1)
        End If

        Return Nothing
    End Function

    'Index指定で値の挿入
    Private Sub pInsertByIdx(ByVal v_oNode As CKeyNode, ByVal v_iIdx As Integer)
        ' A position equal to Count is one past the end, which Before cannot name, so the node is
        ' appended; keyless nodes go back keyless.
        If v_iIdx = m_col.Count Then
            m_col.Add(v_oNode, v_oNode.Key)
        Else
            m_col.Add(v_oNode, v_oNode.Key, v_iIdx + 1)
        End If
    End Sub

    '削除
    Public Function Remove(ByVal v_iIndex As Integer) As Object
        Dim o As Object = Nothing
        Try

            ' Returns the removed data and clears it from the node; a position out of range makes
            ' the Collection throw, which is caught, so Nothing comes back and the list is
            ' unchanged.
            Dim l_oNode As CKeyNode = CType(m_col(v_iIndex + 1), CKeyNode)
            If (Not IsNothing(l_oNode)) Then
                o = l_oNode.Data
                l_oNode.Data = Nothing
            End If
            m_col.Remove(v_iIndex + 1)
        Catch e As Exception
        End Try
        Return o
    End Function
    Public Function Remove(ByVal v_sKey As String) As Object
        Dim o As Object = Nothing
        Try

            Dim l_oNode As CKeyNode = CType(m_col(v_sKey), CKeyNode)
            If (Not IsNothing(l_oNode)) Then
                o = l_oNode.Data
                l_oNode.Data = Nothing
            End If
            m_col.Remove(v_sKey)
        Catch e As Exception
        End Try

        Return o
    End Function
    Public Sub RemoveByObj(ByVal v_oObj As Object)
        For index As Integer = 0 To Count - 1
            ' Object.Equals also matches Nothing with Nothing; only the first match is removed.
            If Object.Equals(Item(index), v_oObj) Then
                Remove(index)
                Exit For
            End If
        Next
    End Sub

    'ｲﾝﾃﾞｯｸｽ以降を削除
    Public Sub RemoveFrom(ByVal v_iIndex As Integer)
        ' Removes from the end while Count > v_iIndex: five items and RemoveFrom(2) leave items 0
        ' and 1.
        While Count - 1 > v_iIndex - 1
            Remove(Count - 1)
        End While
    End Sub

    'クリア
    Public Sub Clear()
        Dim l_oNode As CKeyNode
        For I As Integer = 0 To Count - 1
            l_oNode = CType(m_col(I + 1), CKeyNode)
            If (Not IsNothing(l_oNode)) Then
                l_oNode.Data = Nothing
            End If
        Next
        m_col.Clear()
    End Sub

    'キー存在チェック
    Public Function Contains(ByVal v_sKey As String) As Boolean
        ' Looks the key up in the Collection, ignoring case; items added without a key are never
        ' found here.
        Return m_col.Contains(v_sKey)
    End Function
    Public Function ContainsByObj(ByVal v_oObj As Object) As Boolean
        For index As Integer = 0 To Count - 1
            If Object.Equals(Item(index), v_oObj) Then
                Return True
            End If
        Next
        Return False
    End Function
    '複製
    Public Function Clone() As CList
        ' New nodes get the same keys, keyless items stay keyless, and the data objects are
        ' shared.
        Dim l_rtn As New CList()

        For I As Integer = 0 To Count - 1
            Dim l_oItem As Object = Me(I)
            l_rtn.Add(l_oItem, Key(I))
        Next

        Return l_rtn
    End Function

    '標準の配列表現へ
    Public Function MakeAry() As Object()
        ' An empty list gives an empty array, since the upper bound is -1.
        Dim l_rtn(m_col.Count - 1) As Object

        For I As Integer = 0 To Count - 1
            l_rtn(I) = Me(I)
        Next

        Return l_rtn
    End Function

    'チェック2 Strに変換してチェック
    Public Function ChkEqualAsStr(ByVal v_lstTarget As CList) As Boolean

        ' Data is compared position by position with late-bound <> (Option Strict is not on in
        ' this file); keys are ignored, and differing counts fail at once.
        With v_lstTarget
            'カウントが異なればNG
            If .Count <> Count Then
                Return False
            End If

            For I As Integer = 0 To .Count - 1
                If Item(I) <> .Item(I) Then
                    Return False
                End If
            Next
        End With

        Return True

    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    '***************************************
    '        Index取得
    '***************************************

    '******************************************************
    '     Index取得処理
    '******************************************************
    Public Function GetIdx(ByVal v_sKey As String) As Integer
        With m_col
            ' A linear scan that matches ordinally and ignores case, like the Collection.
            ' Appending "" turns Nothing into "", so a keyless item matches a Nothing or empty
            ' search key. Returns the zero-based position or -1.
            For I As Integer = 1 To .Count
                Dim l_oNode As CKeyNode = CType(m_col(I), CKeyNode)
                If (String.Compare(l_oNode.Key & "", v_sKey & "", StringComparison.OrdinalIgnoreCase) = 0) Then
                    Return I - 1
                End If
            Next
        End With
        Return -1
    End Function

    '******************************************************
    '     Idx　オブジェクト指定
    '******************************************************
    Public Function GetIdxByObj(ByVal v_oData As Object) As Integer
        With m_col
            ' Equals is called on v_oData, so its own Equals decides; the first match wins, and -1
            ' means none.
            For I As Integer = 1 To .Count
                Dim l_oNode As CKeyNode = CType(m_col(I), CKeyNode)
                If (v_oData.Equals(l_oNode.Data)) Then
                    Return I - 1
                End If
            Next
        End With
        Return -1
    End Function
    '***************************************
    '   Enumerator(Foreachステートメントを使用可能にする)
    '***************************************

    ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Before the first MoveNext the cursor is -1, so Current is Nothing.
            Return Me(m_iCurIdx)
        End Get
    End Property

    Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        If (m_iCurIdx >= Count - 1) Then
            Return False
        End If

        m_iCurIdx += 1

        Return True
    End Function

    Sub Reset() Implements System.Collections.IEnumerator.Reset
        m_iCurIdx = -1
    End Sub

    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Returning Me means every For Each over this list uses the same cursor, so only one walk
        ' can run at a time: a nested loop over the same list resets it and leaves it at the end.
        m_iCurIdx = -1 '念のため初期化しておく
        Return Me
    End Function

End Class
