''' <summary>
''' Combo box that keeps its own ListItem list beside cmbData.Items; a row's index in cmbData must
''' equal the item's position in m_lstItemList, as every lookup by SelectedIndex relies on this.
''' </summary>
Public Class TCmbBase

#Region "定数/変数"

    '****
    '各要素に対するクラス
    '****
    Public Class ListItem
        ' データ
        Public Data As Object = Nothing
        ' タイトル
        Public Title As String = ""
    End Class

    ' LIST Itemコンテナ
    Private m_lstItemList As New List(Of ListItem)
    ' 空白項目を持つか(項目は呼び出し側が追加する)
    Private m_bHasBlankItem As Boolean = False
    ' プロパティによる選択時にイベントを発生させない
    Private m_bNoEventByDataSet As Boolean = False
    ' プロパティによる選択中
    Private m_bDataSetting As Boolean = False

#End Region

#Region "イベント"

    ''' <summary>
    ''' Raised when the user changes the typed text (CanInput only); code that sets Text raises
    ''' nothing.
    ''' </summary>
    Public Event InputChanged(ByVal v_sInput As String)
    ''' <summary>
    ''' Raised when an item becomes selected, by the user or through SelectedIndex, SelectedKey or
    ''' SelectedData; the latter not while NoEventByDataSet is on. Clearing the selection raises
    ''' nothing.
    ''' </summary>
    Public Event Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object)

#End Region

    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "プロパティ"

    ''' <summary>
    ''' Makes the designer show and save Text, which is stored in the inner box.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return cmbData.Text
        End Get
        Set(ByVal Value As String)
            cmbData.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a flag: the lists built by the callers (TComCmbEnum, TComCmbRec) read it and add the
    ''' blank first item themselves.
    ''' </summary>
    Public Property HasBlankItem() As Boolean
        Get
            Return m_bHasBlankItem
        End Get
        Set(ByVal Value As Boolean)
            m_bHasBlankItem = Value
        End Set
    End Property

    ''' <summary>
    ''' True lets the user type text (DropDown); False allows only choosing an item (DropDownList).
    ''' </summary>
    Public Property CanInput() As Boolean
        Get
            Return cmbData.DropDownStyle = ComboBoxStyle.DropDown
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                cmbData.DropDownStyle = ComboBoxStyle.DropDown
            Else
                cmbData.DropDownStyle = ComboBoxStyle.DropDownList
            End If
        End Set
    End Property

    ''' <summary>
    ''' A read-only box cannot be changed by the user: the inner box is disabled.
    ''' </summary>
    Public Property IsReadonly() As Boolean
        Get
            Return Not cmbData.Enabled
        End Get
        Set(ByVal Value As Boolean)
            cmbData.Enabled = Not Value
        End Set
    End Property

    Public Property NoEventByDataSet() As Boolean
        Get
            Return m_bNoEventByDataSet
        End Get
        Set(ByVal Value As Boolean)
            m_bNoEventByDataSet = Value
        End Set
    End Property

    '****
    ' カウント取得
    '****
    Public ReadOnly Property Count() As Integer
        Get
            Return m_lstItemList.Count
        End Get
    End Property

    '****
    ' アイテム取得(範囲外はNothing)
    '****
    Public ReadOnly Property Item(ByVal v_iIdx As Integer) As ListItem
        Get
            If v_iIdx < 0 OrElse v_iIdx >= m_lstItemList.Count Then
                Return Nothing
            End If
            Return m_lstItemList(v_iIdx)
        End Get
    End Property

    '****
    ' 選択：インデックス(-1は選択なし)
    '****
    Public Property SelectedIndex() As Integer
        Get
            Return cmbData.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            pSetIndex(Value)
        End Set
    End Property

    '****
    ' 選択：データ
    '     (一致するデータがない時は選択を変えない。Nothingは選択解除)
    '****
    Public Property SelectedData() As Object
        Get
            If cmbData.SelectedIndex < 0 Then
                Return Nothing
            End If
            Return m_lstItemList(cmbData.SelectedIndex).Data
        End Get
        Set(ByVal Value As Object)
            If IsNothing(Value) Then
                pSetIndex(-1)
                Exit Property
            End If
            For ii As Integer = 0 To m_lstItemList.Count - 1
                Dim oData As Object = m_lstItemList(ii).Data
                If Not IsNothing(oData) AndAlso oData.Equals(Value) Then
                    pSetIndex(ii)
                    Exit Property
                End If
            Next
        End Set
    End Property

    '****
    ' 選択：キー(データの文字列表現。選択なしは""、一致しないキーは選択解除)
    '****
    Public Property SelectedKey() As String
        Get
            If cmbData.SelectedIndex < 0 Then
                Return ""
            End If
            Return pKeyOf(m_lstItemList(cmbData.SelectedIndex))
        End Get
        Set(ByVal Value As String)
            For ii As Integer = 0 To m_lstItemList.Count - 1
                If pKeyOf(m_lstItemList(ii)).Equals(Value) Then
                    pSetIndex(ii)
                    Exit Property
                End If
            Next
            pSetIndex(-1)
        End Set
    End Property

#End Region

#Region "外部向け関数"

    '****
    '要素追加開始
    '****
    Public Sub AddBegin()
        cmbData.BeginUpdate()
    End Sub

    '****
    '要素追加
    '****
    Public Sub AddData(ByVal v_oData As Object, ByVal v_sTitle As String)
        Dim oItm As New ListItem
        oItm.Data = v_oData
        oItm.Title = v_sTitle

        ' The item and its title are added in the same order, which keeps both lists on the same
        ' index.
        m_lstItemList.Add(oItm)
        cmbData.Items.Add(v_sTitle)
    End Sub

    '****
    '要素追加終了
    '****
    Public Sub AddEnd()
        cmbData.EndUpdate()
    End Sub

    '****
    ' クリア
    '****
    Public Sub Clear()
        ' Both lists are cleared together so their indexes stay aligned.
        cmbData.Items.Clear()
        m_lstItemList.Clear()
    End Sub

    '****
    ' リストを開く
    '****
    Public Sub DropDown()
        cmbData.Focus()
        cmbData.DroppedDown = True
    End Sub

    Public Overrides Sub HighlightAndFocus()
        cmbData.Focus()
        cmbData.BackColor() = pHighBgClr
        cmbData.ForeColor() = pHighFrClr
        pHighlighted = True
    End Sub

    Public Overrides Sub ClearHighlight()
        If pHighlighted Then
            cmbData.BackColor() = pDefBgClr
            cmbData.ForeColor() = pDefFrClr
            pHighlighted = False
        End If
    End Sub

#End Region

    '----------------------------------------------------------------------
    ' 内部関数
    '----------------------------------------------------------------------

    ''' <summary>
    ''' Selects by index from a property; NoEventByDataSet keeps the resulting change silent.
    ''' </summary>
    Private Sub pSetIndex(ByVal v_iIdx As Integer)
        m_bDataSetting = m_bNoEventByDataSet
        Try
            cmbData.SelectedIndex = v_iIdx
        Finally
            m_bDataSetting = False
        End Try
    End Sub

    ' キー(データの文字列表現、Nothingは"")
    Private Function pKeyOf(ByVal v_oItm As ListItem) As String
        If IsNothing(v_oItm.Data) Then
            Return ""
        End If
        Return v_oItm.Data.ToString
    End Function

    Private Sub TCmbBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        cmbData.Width = Width
    End Sub

    Private Sub cmbData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbData.SelectedIndexChanged
        ' A new choice clears the highlight of a failed check, as typing does in TTxtBase.
        Call ClearHighlight()
        If cmbData.SelectedIndex < 0 OrElse m_bDataSetting Then
            Exit Sub
        End If
        RaiseEvent Selected(cmbData.SelectedIndex, m_lstItemList(cmbData.SelectedIndex).Data)
    End Sub

    Private Sub cmbData_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbData.TextUpdate
        RaiseEvent InputChanged(cmbData.Text)
    End Sub

    Private Sub cmbData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbData.KeyDown
        ' Keys typed in the inner box are passed on to this control's KeyDown handlers.
        Me.OnKeyDown(e)
    End Sub

End Class
