' Shows a group box of radio buttons built at run time from (data, title) pairs and reports the
' user's choice through the Selected and Selected2 events. Each AddData call creates a button,
' places it after the previously added one and records a ListItem whose Idx equals its position in
' m_lstItemList. All selection lookups rely on that position and Idx being equal. Code can select
' an item by index, key or data object through pSelectedUpdate, which may stay silent if
' NoEventByDataSet is set. A user click goes through rdoDef_Click. Batches of adds are meant to be
' wrapped in AddBegin and AddEnd.
Imports Util

Public Class TComRdoSelect
    Inherits TComCtrlDef
    Implements IComSelector
    ''' <summary>
    ''' ロガー
    ''' </summary>
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Base.Cmb")
    ''' <summary>
    ''' データ格納クラス
    ''' </summary>
    Private Class ListItem
        ''' <summary>格納データ</summary>
        Public Data As Object = Nothing
        ''' <summary>表示する文字列</summary>
        Public Title As String = ""
        ''' <summary>ListIndex</summary>
        Public Idx As Integer = -1
        ''' <summary>制御コントロール</summary>
        Public Ctl As Object = Nothing
    End Class
    ''' <summary>当コントロールに登録されたデータリストで、登録順にエントリしています</summary>
    Private m_lstItemList As New CList
    ''' <summary>選択中のm_lstItemListインデックス</summary>
    Private m_iSelectedIndex As Integer = -1
    ''' <summary>最新に追加したRdoコントロール</summary>
    Private m_rdoLastAddDt As TComRdoDef = Nothing
    ''' <summary>DataSet時にイベントを発生させないか</summary>
    Private m_bNoEventByDataSet As Boolean = False
    ''' <summary>ツールチップ</summary>
    Private m_oToolTip As ToolTip
    ''' <summary>ラジオボタンレイアウト</summary>
    Public Enum ELayout
        ''' <summary>横並び</summary>
        Horizontal
        ''' <summary>縦並び</summary>
        Vertical
    End Enum
    ''' <summary>レイアウト</summary>
    Private m_eLayout As ELayout = ELayout.Horizontal
    ''' <summary>値(選択中のキー)</summary>
    Public Shadows Property Val() As String
        Get
            ' Delegates to SelectedKey, so Val is the selected item's data as text, or "" when
            ' nothing is selected.
            Return SelectedKey
        End Get
        Set(ByVal value As String)
            SelectedKey = value
        End Set
    End Property
    ''' <summary>タイトル</summary>
    Public Property Title() As String
        Get
            ' The title is the group box caption that frames the buttons.
            Return grpRdo.Text
        End Get
        Set(ByVal value As String)
            grpRdo.Text = value
        End Set
    End Property
    ''' <summary>ラジオボタンレイアウト</summary>
    Public Property LayoutMode() As ELayout
        Set(ByVal value As ELayout)
            ' Only buttons added after this point use the new layout; buttons already placed keep
            ' their positions.
            m_eLayout = value
        End Set
        Get
            Return m_eLayout
        End Get
    End Property
    ''' <summary>ラジオボタン表示状態</summary>
    Public Enum EViewMode
        ''' <summary>通常ラジオボタン</summary>
        RDO
        ''' <summary>ボタン表示</summary>
        BTN
    End Enum
    ''' <summary>表示状態</summary>
    Private m_eViewMode As EViewMode = EViewMode.RDO
    ''' <summary>ラジオボタン表示状態</summary>
    Public Property ViewMode() As EViewMode
        Set(ByVal value As EViewMode)
            ' Stores the mode first, because pApplyViewMode reads m_eViewMode, and then restyles
            ' every button already added.
            m_eViewMode = value
            With m_lstItemList
                Dim dt As ListItem
                Dim i As Integer
                For i = 0 To .Count - 1 Step 1
                    dt = DirectCast(.Item(i), ListItem)
                    pApplyViewMode(DirectCast(dt.Ctl, TComRdoDef))
                Next i
            End With
        End Set
        Get
            Return m_eViewMode
        End Get
    End Property
    '---------------------- implements ComSelector ----------------------
    Public Event Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements IComSelector.Selected
    ''' <summary>
    ''' Raised in the same places as Selected, with this control passed as the sender.
    ''' </summary>
    Public Event Selected2(ByVal sender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Implements IComSelector.Selected2
    ''' <summary>対象データがNothingの場合、イベントを発生させない(DataSet時にイベントを発生させたくない場合Trueを設定)
    ''' </summary>
    Public Property NoEventByDataSet() As Boolean Implements IComSelector.NoEventByDataSet
        Get
            Return m_bNoEventByDataSet
        End Get
        Set(ByVal value As Boolean)
            m_bNoEventByDataSet = value
        End Set
    End Property
    Public ReadOnly Property Count() As Integer Implements IComSelector.Count
        Get
            ' Counts the registered items, which is also the number of buttons while the list and
            ' the group box are kept in step.
            Return m_lstItemList.Count
        End Get
    End Property
    Public Property SelectedIndex() As Integer Implements IComSelector.SelectedIndex
        Get
            Return m_iSelectedIndex
        End Get
        Set(ByVal v_iIdx As Integer)
            ' Looks the item up by its Idx. An index with no match, including -1, leaves the
            ' current selection unchanged and raises no event.
            Dim dt As ListItem = Nothing
            With m_lstItemList
                Dim i As Integer
                For i = 0 To .Count - 1 Step 1
                    Dim dw As ListItem = DirectCast(.Item(i), ListItem)
                    If dw.Idx = v_iIdx Then
                        dt = dw
                        Exit For
                    End If
                Next i
            End With
            If IsNothing(dt) = False Then
                pSelectedUpdate(dt)
            End If
        End Set
    End Property
    Public Property SelectedKey() As String Implements IComSelector.SelectedKey
        Get
            ' When m_iSelectedIndex is zero or more, it is used directly as a list position, which
            ' works because each item's Idx is its position in m_lstItemList.
            If (m_iSelectedIndex < 0) Then
                Return ""
            End If
            Dim oData As Object = DirectCast(m_lstItemList.Item(m_iSelectedIndex), ListItem).Data
            If IsNothing(oData) Then
                Return ""
            End If
            Return oData.ToString
        End Get
        Set(ByVal v_sKey As String)
            ' Matches the first item whose data, turned into text, equals the key exactly and
            ' case-sensitively. Items whose data is Nothing never match, and an unknown key
            ' changes nothing.
            Dim dt As ListItem = Nothing
            With m_lstItemList
                Dim i As Integer
                For i = 0 To .Count - 1 Step 1
                    Dim dw As ListItem = DirectCast(.Item(i), ListItem)
                    If IsNothing(dw.Data) = False AndAlso dw.Data.ToString.Equals(v_sKey) Then
                        dt = dw
                        Exit For
                    End If
                Next i
            End With
            If IsNothing(dt) = False Then
                pSelectedUpdate(dt)
            End If
        End Set
    End Property
    Public ReadOnly Property SelectedTitle() As String
        Get
            If (m_iSelectedIndex < 0) Then
                Return ""
            End If
            ' Returns the title stored when the item was added, even if the button text has since
            ' been changed.
            Return DirectCast(m_lstItemList.Item(m_iSelectedIndex), ListItem).Title
        End Get
    End Property
    Public Property SelectedData() As Object Implements IComSelector.SelectedData
        Get
            If (m_iSelectedIndex < 0) Then
                Return Nothing
            End If
            Return DirectCast(m_lstItemList.Item(m_iSelectedIndex), ListItem).Data
        End Get
        Set(ByVal v_oData As Object)
            Dim dt As ListItem = Nothing
            With m_lstItemList
                Dim i As Integer
                For i = 0 To .Count - 1 Step 1
                    Dim dw As ListItem = DirectCast(.Item(i), ListItem)
                    ' Passing Nothing selects the first item that was added with Nothing as its
                    ' data. Any other value is compared with Equals on each item's data in order,
                    ' and the first match wins.
                    If IsNothing(v_oData) = True Then
                        If IsNothing(dw.Data) = False Then Continue For
                        dt = dw
                        Exit For
                    Else
                        If IsNothing(dw.Data) = False AndAlso dw.Data.Equals(v_oData) = True Then
                            dt = dw
                            Exit For
                        End If
                    End If
                Next i
            End With
            If IsNothing(dt) = False Then
                pSelectedUpdate(dt)
            End If
        End Set
    End Property
    Public Sub AddBegin() Implements IComSelector.AddBegin
        ' Pauses layout until AddEnd, so a batch of buttons is laid out once. The two calls should
        ' be made in pairs.
        MyBase.SuspendLayout()
    End Sub
    Public Sub AddData(ByVal v_oData As Object, ByVal v_sTitle As String) Implements IComSelector.AddData
        ' The title is passed again as the tooltip text, so each button's tooltip repeats its
        ' caption when a tooltip was supplied.
        AddDataWithToolTip(v_oData, v_sTitle, Nothing, v_sTitle)
    End Sub
    Public Sub AddDataWithToolTip(ByVal v_oData As Object, ByVal v_sTitle As String, ByVal v_sMsg As String)
        Me.AddDataWithToolTip(v_oData, v_sTitle, Nothing, v_sMsg)
    End Sub
    Public Sub AddDataWithToolTip( _
                ByVal v_oData As Object _
            ,   ByVal v_sTitle As String _
            ,   ByVal v_oImage As Image _
            ,   ByVal v_sMsg As String _
            )
        ' Each item gets its own button, and its Click is routed to rdoDef_Click, which turns the
        ' click into a selection.
        Dim rdo As New TComRdoDef
        AddHandler rdo.Click, AddressOf rdoDef_Click
        With rdo
            '------------------------Ctrlプロパティ---------------------------
            .Name = "rdo" & m_lstItemList.Count
            '------------------------TComRdoDefプロパティ---------------------
            .Text = v_sTitle

            '------------------------RadioButtonプロパティ---------------------
            .Visible = True
            ' The size is computed from the text instead of being set by hand.
            .AutoSize = True
            ' The first button starts at the left edge. It sits 8 pixels down when the control's
            ' Text is empty and 10 pixels down otherwise.
            If IsNothing(m_rdoLastAddDt) Then
                If Me.Text.Length = 0 Then
                    .Location = New Point(5, 8)
                Else
                    .Location = New Point(5, 10)
                End If
            Else
                With m_rdoLastAddDt
                    If m_eLayout = ELayout.Horizontal Then
                        ' A horizontal layout continues 10 pixels to the right of the last button
                        ' at the same top. For example, a last button with Right 80 and Top 10
                        ' places the new one at (90, 10).
                        rdo.Location = New Point(.Right + 10, .Top)
                    Else
                        rdo.Location = New Point(5, .Bottom + 5)
                    End If
                End With
            End If
            ' The tab order follows the order in which buttons were added.
            .TabIndex = m_lstItemList.Count
        End With
        ' The view mode is applied before the size is measured, so the preferred size reflects the
        ' normal or button appearance.
        pApplyViewMode(rdo)
        ' Mono's layout only grows an AutoSize radio button from its designer size (TRdoBase,
        ' 188x34), so the text's size is set here for the placement and wrap check below.
        rdo.Size = rdo.PreferredSize
        ' Every button shares grpRdo as its container, which is what Clear later removes them
        ' from.
        grpRdo.Controls.Add(rdo)
        If IsNothing(v_oImage) = False Then
            ' Any image is scaled to a fixed 31 by 16 bitmap before it is assigned.
            rdo.Image = New Bitmap(v_oImage, 31, 16)
        End If
        ' A tooltip appears only if InitToolTipMsg was called before this add and the message is
        ' not empty.
        If IsNothing(m_oToolTip) = False AndAlso String.IsNullOrEmpty(v_sMsg) = False Then
            m_oToolTip.SetToolTip(rdo, v_sMsg)
        End If
        If m_eLayout = ELayout.Horizontal Then
            ' If a horizontally placed button would end beyond grpRdo's right edge, it moves to a
            ' new row 5 pixels below the last button at x = 10. The very first button is never
            ' moved.
            If rdo.Right > grpRdo.Right AndAlso IsNothing(m_rdoLastAddDt) = False Then
                rdo.Location = New Point(10, m_rdoLastAddDt.Bottom + 5)
            End If
        End If
        Dim dt As New ListItem
        dt.Data = v_oData
        dt.Title = v_sTitle
        ' Idx is taken from the count before the add, so it equals the item's list position.
        ' Selection lookups depend on this.
        dt.Idx = m_lstItemList.Count
        dt.Ctl = rdo
        m_lstItemList.Add(dt, Nothing)

        ' Remembering this button lets the next add place itself relative to it.
        m_rdoLastAddDt = rdo
    End Sub
    Public Sub AddEnd() Implements IComSelector.AddEnd
        ' Resumes the layout paused by AddBegin.
        MyBase.ResumeLayout()
    End Sub
    Public Sub Clear() Implements IComSelector.Clear
        With m_lstItemList
            Dim dt As ListItem
            Dim i As Integer
            For i = 0 To .Count - 1 Step 1
                dt = DirectCast(.Item(i), ListItem)
                ' Each button is detached from the group box before it is disposed, and the
                ' reference is cleared so no ListItem points at a disposed control.
                grpRdo.Controls.Remove(DirectCast(dt.Ctl, TComRdoDef))
                DirectCast(dt.Ctl, TComRdoDef).Dispose()
                dt.Ctl = Nothing
            Next i
        End With
        ' Resetting the last added button makes the next AddData start again at the top-left
        ' position. Clearing raises no Selected event.
        m_rdoLastAddDt = Nothing
        m_iSelectedIndex = -1
        m_lstItemList.Clear()
    End Sub
    Public Overrides Sub InitToolTipMsg(v_oToolTip As ToolTip)
        ' The tooltip is stored but not applied to existing buttons, so it must be supplied before
        ' items are added.
        m_oToolTip = v_oToolTip
    End Sub
    Public Sub SetReadonly(v_bReadonly As Boolean)
        ' Disabling the group box disables all its buttons at once, so the choice cannot be
        ' changed while read-only.
        grpRdo.Enabled = Not v_bReadonly
    End Sub
    ''' <summary>
    ''' 指定Itemを選択状態にします
    ''' </summary>
    '''<param name="v_oItem">対象Item</param>
    '''<remarks></remarks>
    Private Sub pSelectedUpdate(ByVal v_oItem As ListItem)
        ' The index is updated before Checked is set, so handlers reading the selection see the
        ' new item. The events fire even if this item was already selected.
        m_iSelectedIndex = v_oItem.Idx
        Dim rdo As TComRdoDef = DirectCast(v_oItem.Ctl, TComRdoDef)
        rdo.Checked = True
        ' With NoEventByDataSet True, selections made from code stay silent. User clicks handled
        ' in rdoDef_Click are not affected by this flag.
        If m_bNoEventByDataSet = False Then
            RaiseEvent Selected(v_oItem.Idx, v_oItem.Data)
            RaiseEvent Selected2(Me, v_oItem.Idx, v_oItem.Data)
        End If
    End Sub
    ''' <summary>
    ''' Radioボタンクリック時の選択処理
    ''' </summary>
    '''<param name="sender">イベント発生元</param>
    '''<param name="e">EventArgs</param>
    '''<remarks></remarks>
    Private Sub rdoDef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoDef.Click
        Dim rdo As TComRdoDef = DirectCast(sender, TComRdoDef)
        Dim dt As ListItem = Nothing
        With m_lstItemList
            Dim i As Integer
            For i = 0 To .Count - 1 Step 1
                Dim dw As ListItem = DirectCast(.Item(i), ListItem)
                ' Finds the item that owns the clicked button by comparing stored controls.
                If dw.Ctl.Equals(rdo) Then
                    dt = dw
                    Exit For
                End If
            Next i
        End With
        If IsNothing(dt) = False Then
            ' Events fire only when the click moves the selection to a different item, so clicking
            ' the current choice again is ignored.
            If Me.m_iSelectedIndex <> dt.Idx Then
                m_iSelectedIndex = dt.Idx
                RaiseEvent Selected(dt.Idx, dt.Data)
                RaiseEvent Selected2(Me, dt.Idx, dt.Data)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 表示状態に応じて適用処理を切り替える
    ''' </summary>
    '''<param name="v_rdo">対象コントロール</param>
    '''<remarks></remarks>
    Private Sub pApplyViewMode(ByVal v_rdo As TComRdoDef)
        With v_rdo
            ' Normal mode draws a standard radio button with left-aligned text. Button mode draws
            ' a push button with centred text.
            If m_eViewMode = EViewMode.RDO Then
                .Appearance = Appearance.Normal
                .TextAlign = ContentAlignment.MiddleLeft
            Else
                .Appearance = Appearance.Button
                .TextAlign = ContentAlignment.MiddleCenter
            End If
        End With
    End Sub

    ''' <summary>
    ''' サイズ変更時にgrpRdoのサイズに合わせる
    ''' </summary>
    Private Sub CtlComRdoSelect_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Keeps grpRdo filling the client area, so the wrap check in AddDataWithToolTip follows
        ' the control's current width.
        grpRdo.Size = Me.ClientSize
    End Sub

End Class
