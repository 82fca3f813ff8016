' A data-type picker that pairs a combo list of types with a free text box that holds the type
' name. Picking from the combo calls pSetDefType with events. A non-enum type writes its
' description into the text box, and BOOL also raises BoolSelected. Enm clears the text and raises
' EnumNmReq so the host can supply a name. DataTypeChanged follows in each case. Typing a
' different name and leaving the box clears the combo selection and raises DataTypeChanged.
' m_sBefTxt is the baseline text that these checks compare against.
Public Partial Class TComDataTypeSlct
    Inherits TComCtrlDef

#Region "定数定義"
#End Region

#Region "列挙定義"
#End Region

#Region "構造体定義"
#End Region

#Region "クラス定義"
#End Region

#Region "メンバー定数定義"
#End Region

#Region "メンバー変数定義"
#End Region

#Region "プロバティー定義"
    ''' <summary>
    ''' The last text set by code or accepted on Leave. A Leave raises an event only when the text
    ''' differs from it.
    ''' </summary>
    Private m_sBefTxt As String = ""

#End Region

#Region "公開イベント定義"
    Public Event EnumNmReq(ByVal v_oPnl As TComDataTypeSlct)
    Public Event BoolSelected(ByVal v_oPnl As TComDataTypeSlct, ByVal v_eDataType As CComEnumValue.DataType)
    Public Event DataTypeChanged(ByVal v_oPnl As TComDataTypeSlct)
#End Region

#Region "低レベルアクセス"
#End Region

#Region "公開メソッド定義"
    ''' <summary>
    ''' Setting this reloads the combo's item list. NoEnum reloads it too, so the one assigned last
    ''' decides the list. Java-like projects always get DATA_TYPE2, whatever the value.
    ''' </summary>
    Public WriteOnly Property NoBool As Boolean
        Set(ByVal v_bNoBool As Boolean)
            'ENUM++↓
            If CMainCtrl.CurPrj.IsJavaLike Then
                cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE2)
            Else
                If v_bNoBool Then
                    cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE_NO_BOOL)
                Else
                    cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE)
                End If
            End If
            'ENUM--↑
        End Set
    End Property
    Public WriteOnly Property NoEnum As Boolean
        Set(ByVal v_bNoEnum As Boolean)
            'ENUM++↓
            If CMainCtrl.CurPrj.IsJavaLike Then
                cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE2)
            Else
                If v_bNoEnum Then
                    cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE_NO_ENUM)
                Else
                    cmbDataType.SetSelectData(TComCmbEnum.EEnumKind.DATA_TYPE)
                End If
            End If
            'ENUM--↑
        End Set
    End Property
    Public Property DataType As String
        Get
            Return txtDataType.Text
        End Get
        Set(ByVal v_sDataType As String)
            txtDataType.Text = v_sDataType
            ' Moving the baseline with the text means a later Leave without edits raises nothing.
            m_sBefTxt = v_sDataType
        End Set
    End Property
    Public Property IsEnum As Boolean
        Get
            ' Compares the selected key with the string form of the Enm value.
            If cmbDataType.SelectedKey = CStr(CComEnumValue.DataType.Enm) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal v_bEnum As Boolean)
            If v_bEnum Then
                cmbDataType.SelectedKey = CStr(CComEnumValue.DataType.Enm)
            Else
                If cmbDataType.SelectedKey = CStr(CComEnumValue.DataType.Enm) Then
                    ' False clears the selection only when Enm is selected, and any other type
                    ' stays selected.
                    cmbDataType.SelectedIndex = -1
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' For setup from code: this fills the text but raises no events.
    ''' </summary>
    Public Sub SetDefType(ByVal v_eType As CComEnumValue.DataType)
        pSetDefType(v_eType, False)
    End Sub
    Public Overrides Function DtChk() As Boolean
        ' Fails when the text box is empty, as decided by pNullChk, using the word resource for
        ' the data-type label.
        If pNullChk(txtDataType, Mdl.CWordRes.Inst.DATA_TYPE()) = False Then
            Return False
        End If

        Return True
    End Function
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
    End Sub
#End Region

#Region "メッセージ処理定義"

#End Region

#Region "非公開メソッド定義"
    Private Sub pSetDefType(ByVal v_eType As CComEnumValue.DataType, ByVal v_bWithEvent As Boolean)
        'ENUM++↓
        If CMainCtrl.CurPrj.IsJavaLike Then
            ' Java-like projects write the description first for every type. So with Enm and no
            ' events, the text shows the enum description. With events it is cleared below.
            txtDataType.Text = CMainCtrl.GetEnumDscn(CComEnumValue.EEnumKind.DATA_TYPE, v_eType)
            m_sBefTxt = txtDataType.Text
        End If
        'ENUM--↑

        If v_eType <> CComEnumValue.DataType.Enm Then
            txtDataType.Text = CMainCtrl.GetEnumDscn(CComEnumValue.EEnumKind.DATA_TYPE, v_eType)
            m_sBefTxt = txtDataType.Text
            If v_bWithEvent AndAlso v_eType = CComEnumValue.DataType.BOOL Then
                RaiseEvent BoolSelected(Me, v_eType)
            End If
        Else
            If v_bWithEvent Then
                ' The text is cleared before EnumNmReq, so the handler can fill in the enum name.
                txtDataType.Text = ""
                RaiseEvent EnumNmReq(Me)
            End If
        End If
        If v_bWithEvent Then
            ' Raised on every call with events, after BoolSelected or EnumNmReq.
            RaiseEvent DataTypeChanged(Me)
        End If
    End Sub
    Private Sub cmbDataType_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbDataType.Selected
        ' The combo item's data is the DataType value itself.
        pSetDefType(CType(v_oData, CComEnumValue.DataType), True)

    End Sub
    Private Sub txtDataType_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDataType.Leave
        If txtDataType.Text <> m_sBefTxt Then
            ' Hand-edited text drops the combo selection. The new text becomes the baseline, so
            ' leaving again with the same text stays silent.
            cmbDataType.SelectedIndex = -1
            m_sBefTxt = txtDataType.Text
            RaiseEvent DataTypeChanged(Me)
        End If
    End Sub

#End Region

#Region "実装処理"
#End Region

#Region "拡張処理"
#End Region

#Region "独自処理"
#End Region

#Region "デバッグコード"
#End Region

#Region "イベント処理"
#End Region

#Region "初期化"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナには必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pLoadRes()
    End Sub

#End Region

End Class
