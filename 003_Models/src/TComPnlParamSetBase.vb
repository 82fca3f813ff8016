' Base panel for editing one parameter, with a title label, an input control supplied by
' subclasses through ValCtl, and a note label laid out left to right. InitByParam must be called
' first: it stores the parameter, lets the subclass build its input, sizes the layout, applies
' read-only and loads the default value. Subclasses call pValChanged when the user changes the
' value, which raises ValueChanged with the stored parameter.
Option Strict On
Option Explicit On

Imports Util
Imports Models.Mdl


Partial Public Class TComPnlParamSetBase
    Inherits TComCtrlDef

    '=========================================================================================
    ' 部品　コンストラクタ
    '=========================================================================================
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    '=========================================================================================
    ' 公開インタフェース
    '=========================================================================================
    'イベント：値が変更された時通知
    Public Event ValueChanged(ByVal v_oParamCtrl As TComPnlParamSetBase, ByVal v_recParam As CSubParamInf)

    'パラメータコントロールの入力方式
    Public Function InputMode() As CComEnumValue.InputMode
        ' Stays TXT until InitByParam copies the parameter's own mode.
        Return m_eInputMode
    End Function


    Public ReadOnly Property IsChangedPanel() As Boolean
        Get
            ' True only while ValueChanged handlers are running, so a handler can tell that this
            ' panel raised the change.
            Return m_bIsChangedPanel
        End Get
    End Property

    'パラメータ項目情報を元にパネルを初期化
    Public Sub InitByParam(ByVal v_mdlParam As CSubParamInf)
        m_mdlParam = v_mdlParam
        m_eInputMode = v_mdlParam.InputMode

        With v_mdlParam
            '共通ラベル
            lblTitle.Text = .Title
            lblNote.Text = .Note

            'パラメータ構造に依存する設定
            pInitByParam(v_mdlParam)

            pAjastSize()

            pSetReadonly(.IsReadonly)

            ' The default is set last, after the subclass has loaded its choices, so a list-based
            ' control already holds the entry to select.
            Val = .DefVal
        End With
    End Sub


    Public ReadOnly Property ParamItem() As CSubParamInf
        Get
            Return m_mdlParam
        End Get
    End Property

    '値の入力をおこなうコントロール
    Protected Overridable ReadOnly Property ValCtl() As TComCtrlDef
        Get
            ' Nothing means the base panel holds no value: Val reads as "", and value writes and
            ' layout are skipped.
            Return Nothing
        End Get
    End Property

    'パネル内の入力値
    Public Shadows Property Val() As String
        Get
            If IsNothing(ValCtl) = True Then
                Return ""
            End If
            Return ValCtl.Val
        End Get
        Set(ByVal value As String)
            If IsNothing(ValCtl) = True Then Exit Property
            ValCtl.Val = value
        End Set
    End Property


    '現在の選択状態でパラメータ名を更新
    Public Sub UpdateTitle()
        ' Needs InitByParam first, since the stored parameter is Nothing until then.
        lblTitle.Text = m_mdlParam.Title
    End Sub

    '====================================================================================================
    ' 部品内部処理
    '====================================================================================================
    'パラメータの種類による初期化
    Protected Overridable Sub pInitByParam(ByVal v_mdlRegItem As CSubParamInf)

    End Sub

    Protected Overridable Sub pSetReadonly(ByVal v_bReadonly As Boolean)
    End Sub

    '値が変わった時の処理実行
    Protected Sub pValChanged()
        m_bIsChangedPanel = True
        RaiseEvent ValueChanged(Me, Me.ParamItem)
        m_bIsChangedPanel = False
    End Sub

    Private m_mdlParam As CSubParamInf
    Private m_eInputMode As CComEnumValue.InputMode = CComEnumValue.InputMode.TXT


    Private m_bIsChangedPanel As Boolean = False
    '====================================================================================================
    ' コントロール内部処理
    '====================================================================================================
    'コントロールのサイズをパネルサイズ・値表示要素を考慮して適切に変更する。
    Private Sub pAjastSize()
        If IsNothing(ValCtl) = True Then Return

        ' Whatever width the input control does not use is shared between the two labels.
        Dim iRemainSize As Int32 = Me.ClientSize.Width - ValCtl.Width

        ' Each label gets half the leftover width less 2 px. A 600 px panel with a 200 px control
        ' leaves 400, so each label is 198. With 401 the half is 198.5, which CType rounds to
        ' even, giving 198.
        lblTitle.Width = CType(iRemainSize / 2 - 2, Int32)
        lblNote.Width = CType(iRemainSize / 2 - 2, Int32)

        ' The control and the note are each placed 1 px after the element before them.
        ValCtl.Left = lblTitle.Right + 1
        lblNote.Left = ValCtl.Right + 1

    End Sub

    Private Sub TPfPnlConfParamBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The layout is redone whenever the panel is resized.
        pAjastSize()
    End Sub

    Private m_iLblWidth As Int32 = 200
    Private m_iCtlWidth As Int32 = 200

End Class
