''' <summary>
''' Wraps the lstData list box as a selector. Items are kept twice: as display titles in
''' lstData.Items and as ListItem records (data, title, position) in m_lstItemList. Both lists hold
''' each item at the same position, so a list box row number also indexes the record list. Callers
''' fill the list with AddBegin, then AddData for each item, then AddEnd, and the adding flag holds
''' back the Selected events in between. Selection can be read or set by index, by data object
''' (Equals) or by the data's ToString key, always resolved through the record list. A right-click
''' on a row raises RightClick, and resizing stretches the list box over the client area.
''' </summary>
Public Class TComLstDef
   Inherits TComCtrlDef
   Implements Util.IComSelector

#Region " Member Variables "
   ' ロガー
   Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Lst.Def")
#End Region

#Region " Events "
   Public Event RightClick(ByVal v_oSender As TComCtrlDef, ByVal v_iIdx As Integer, _
                           ByVal v_oData As Object, ByVal v_pntPos As Point)
#End Region

#Region " Properties "
   ''' <summary>
   ''' True between AddBegin and AddEnd; while it is set, the SelectedIndexChanged handler raises no
   ''' Selected or Selected2 event.
   ''' </summary>
   Private m_bIsAdding As Boolean = False 'データ追加中かどうか

   ''' <summary>
   ''' Parallel to lstData.Items: entry n holds the data for the title shown in row n, and each
   ''' entry's Idx equals its position; Remove renumbers the entries to keep this true.
   ''' </summary>
   Private m_lstItemList As New Util.CList ' LIST Itemコンテナ

   ''' OnChang イベントをイベントハンドラの処理を行わないようにする
   Private m_bNoEventByDataSet As Boolean = False
   Public Property NoEventByDataSet() As Boolean Implements Util.IComSelector.NoEventByDataSet
      Set(ByVal value As Boolean)
         m_bNoEventByDataSet = value
      End Set
      Get
         Return m_bNoEventByDataSet
      End Get
   End Property

#Region " Overrides Properties from TComCtrlDef "
   ''' <summary>
   ''' Val is routed through SelectedData: setting it selects the item whose data equals the string,
   ''' and getting it converts the selected data with CStr.
   ''' </summary>
   Public Overrides Property Val() As String
      Set(ByVal value As String)
         Me.SelectedData = value
      End Set
      Get
         Return CStr(Me.SelectedData)
      End Get
   End Property
#End Region
#End Region

#Region " Sub Classes for Properties "
   '****
   '各要素に対するクラス
   '****
   Public Class ListItem
      ' データ
      Public Data As Object = Nothing
      ' タイトル
      Public Title As String = ""
      ' インデックス
      Public Idx As Integer = -1
   End Class
#End Region

#Region " Methods implementing Interface IComSelector "
   Public Event Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements Util.IComSelector.Selected

#End Region

#Region " Methods Explicitly Defined in This Class "
   '****
   ' カウント取得
   '****
   Public ReadOnly Property Count() As Integer Implements Util.IComSelector.Count
      Get
         Return m_lstItemList.Count
      End Get
   End Property
   '****
   ' アイテム取得
   '****
   Default Public ReadOnly Property Item(ByVal v_iIdx As Integer) As Object
      Get
         ' Negative or past-the-end indexes return Nothing instead of throwing; with 3 items,
         ' Item(3) and Item(-1) both give Nothing.
         If v_iIdx < 0 Then
            Return Nothing
         ElseIf v_iIdx >= m_lstItemList.Count Then
            Return Nothing
         Else
            Return CType(m_lstItemList.Item(v_iIdx), ListItem).Data
         End If
      End Get
   End Property
   '****
   '要素追加開始
   '****
   Public Sub AddBegin() Implements Util.IComSelector.AddBegin
      m_bIsAdding = True
      ' Pairs with ResumeLayout in AddEnd; the flag set above is cleared there as well.
      lstData.SuspendLayout()
   End Sub
   '****
   '要素追加
   '****
   Public Sub AddData(ByVal v_oData As Object, ByVal v_sTitle As String) Implements Util.IComSelector.AddData
      Dim oItm As New ListItem

      ' データ設定
      oItm.Data = v_oData
      ' タイトル
      oItm.Title = v_sTitle
      ' インデックス
      oItm.Idx = m_lstItemList.Count

      m_lstItemList.Add(oItm, vbNullString)

      ' Only the title goes into the list box; the data stays in the record list at the same
      ' position.
      lstData.Items.Add(v_sTitle)
   End Sub
   '****
   '要素追加終了
   '****
   Public Sub AddEnd() Implements Util.IComSelector.AddEnd
      lstData.ResumeLayout()
      m_bIsAdding = False
   End Sub
   '****
   '削除
   '****
   Public Function Remove(ByVal v_iIdx As Integer) As Object
      ' Same range guard as Item: an invalid index returns Nothing and leaves both lists
      ' unchanged.
      If v_iIdx < 0 Then
         Return Nothing
      ElseIf v_iIdx >= m_lstItemList.Count Then
         Return Nothing
      Else
         Dim oItm As ListItem = CType(m_lstItemList.Item(v_iIdx), ListItem)

         ' Both lists drop the same position so they stay aligned.
         m_lstItemList.Remove(v_iIdx)
         lstData.Items.RemoveAt(v_iIdx)
         ' Records after the removed one shift down a place, so their Idx is reset to match;
         ' removing index 1 of 4 renumbers the old 2 and 3 to 1 and 2.
         For ii As Integer = v_iIdx To m_lstItemList.Count - 1
            CType(m_lstItemList.Item(ii), ListItem).Idx = ii
         Next

         Return oItm.Data
      End If
   End Function
   '****
   '要素存在チェック
   '****
   Public Function DataExists(ByVal v_oData As Object) As Boolean
      ' Linear scan that calls Equals on the argument against each record's data; the first match
      ' returns True.
      For ii As Integer = 0 To m_lstItemList.Count - 1
         Dim oItm As ListItem = CType(m_lstItemList.Item(ii), ListItem)
         If v_oData.Equals(oItm.Data) Then
            Return True
         End If
      Next
      Return False
   End Function
   Public Function DataExists(ByVal v_sTitle As String) As Boolean
      ' This overload checks the displayed titles, not the data, using the list box's own
      ' Contains.
      If lstData.Items.Contains(v_sTitle) Then
         Return True
      End If
      Return False
   End Function
   '***
   ' クリア
   '***
   Public Sub Clear() Implements Util.IComSelector.Clear
      ' Clears both lists together so their positions stay aligned.
      lstData.Items.Clear()
      m_lstItemList.Clear()
   End Sub
   '****
   ' 選択：アイテムセット
   '     （※データ設定の時にデータに一致するものが存在しない時
   '       先頭を選択するのは呼び出し側で実施してください）
   '****
   Public Property SelectedData() As Object Implements Util.IComSelector.SelectedData
      Set(ByVal value As Object)

         ' Nothing clears the selection.
         If IsNothing(value) Then
            lstData.SelectedIndex = -1
            Exit Property

         End If

         Dim oItem As ListItem = Nothing
         With Me.m_lstItemList
            ' Takes the first record whose data Equals the value; if none matches, the current
            ' selection is left as it was.
            For ii As Integer = 0 To .Count - 1
               Dim oCheck As ListItem = CType(.Item(ii), ListItem)

               If Not IsNothing(oCheck.Data) Then
                  If Not oCheck.Data.Equals(value) Then
                     Continue For
                  Else
                     oItem = oCheck
                     Exit For
                  End If
               Else
                  If IsNothing(value) Then
                     oItem = oCheck
                  End If
               End If
            Next
         End With
         If Not IsNothing(oItem) Then
            ' A record's Idx equals its position, so it is also its row in the list box.
            lstData.SelectedIndex = oItem.Idx
         End If
      End Set
      Get
         If lstData.SelectedIndex < 0 Then
            Return Nothing
         Else
            ' The list box index selects the record directly because both lists share positions.
            Return CType(Me.m_lstItemList.Item(lstData.SelectedIndex), ListItem).Data
         End If
      End Get
   End Property

   '****
   ' 選択キーセット(インデックスを指定する)
   '****
   Public Property SelectedIndex() As Integer Implements Util.IComSelector.SelectedIndex
      Set(ByVal value As Integer)
         ' Passed straight to the list box, so the list box's own range rules apply.
         Me.lstData.SelectedIndex = value
      End Set
      Get
         Return Me.lstData.SelectedIndex
      End Get
   End Property

   '****
   ' 選択データキーセット
   '****
   Public Property SelectedKey() As String Implements Util.IComSelector.SelectedKey
      Set(ByVal value As String)
         ' Matches the key against each record's data ToString and takes the first hit; with no
         ' match the selection is cleared, unlike SelectedData, which leaves it alone.
         Dim oItem As ListItem = Nothing
         With Me.m_lstItemList
            For ii As Integer = 0 To .Count - 1
               Dim oCheck As ListItem = CType(.Item(ii), ListItem)
               If oCheck.Data.ToString.Equals(value) Then
                  oItem = oCheck
                  Exit For
               End If
            Next
         End With
         If Not IsNothing(oItem) Then
            Me.lstData.SelectedIndex = oItem.Idx
         Else
            Me.lstData.SelectedIndex = -1
         End If
      End Set
      Get
         If Me.lstData.SelectedIndex < 0 Then
            ' With no selection this returns an empty string rather than Nothing.
            Return ""
         Else
            Return CType(Me.m_lstItemList.Item(Me.lstData.SelectedIndex), ListItem).Data.ToString
         End If
      End Get
   End Property
#End Region

   '****
   ' List Control マウスダウンイベントハンドラ
   '****
   Private Sub lstData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstData.MouseDown
      Dim idx As Integer = lstData.IndexFromPoint(e.Location)
      ' IndexFromPoint gives -1 where no row is under the pointer, so such clicks are ignored.
      If idx >= 0 Then
         Dim oItem As ListItem = CType(m_lstItemList.Item(idx), ListItem)
         ' Only the right button raises RightClick, with the row, its data and the click point in
         ' list box coordinates.
         If e.Button = System.Windows.Forms.MouseButtons.Right Then
            RaiseEvent RightClick(Me, idx, oItem.Data, e.Location)
         End If
      End If
   End Sub

   Private Sub lstData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstData.SelectedIndexChanged
      ' Fires nothing for an empty list, a cleared selection (index -1) or while an
      ' AddBegin/AddEnd bracket is open; both events carry the same index and data, and Selected2
      ' also passes the control itself.
      If Me.lstData.Items.Count <> 0 AndAlso lstData.SelectedIndex >= 0 AndAlso Not m_bIsAdding Then
         RaiseEvent Selected(Me.SelectedIndex, Me.SelectedData)
         ' 汎用イベント追加 
         RaiseEvent Selected2(Me, Me.SelectedIndex, Me.SelectedData)
      End If
   End Sub

   Private Sub TComLstDef_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      ' Keeps the list box filling the whole client area.
      Me.lstData.Width = Me.ClientSize.Width
      Me.lstData.Height = Me.ClientSize.Height
   End Sub

#Region " Implementation of Interface IComSelector "
   Public Event Selected2(ByVal v_oSender As Util.TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements Util.IComSelector.Selected2
#End Region

End Class
