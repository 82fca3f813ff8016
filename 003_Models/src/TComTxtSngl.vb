' A single-line text control whose TextKind sets the inner txtData's maximum length, width,
' alignment, read-only state, accepted character kind, and whether the control's width can be
' resized. The TextKind setter is the only caller of pChangeAttr. The constructor does not apply
' the CODE_NM default, so those attributes take effect only once TextKind is assigned. The other
' public methods pass text insertion and attribute calls straight to txtData.
Option Strict On
Option Explicit On

Imports Util
Imports Util.CLogMgr

Public Class TComTxtSngl

#Region "宣言"

    '	属性の宣言
    Public Enum ETextKind
        ID                  ' ID表記（編集禁止、幅小）
        NM                  ' 名前（大小文字可)
        NM_L
        NM_J                ' 名前（日本語）
        NOTE                ' 備考
        CODE_NM             ' コードの名前（半角大文字、アンダーバー）
        CODE_VAL            ' コードの値（半角文字, 右寄せ）
        FILE_NM             ' ファイル名
        FUNC                ' ファンクション名（半角大文字、アンダーバー）
        NUM_STR             ' 数字文字列（数字10文字）
        ANY_J               ' 任意文字列（任意の日本語）
        ANY_E               ' 任意文字列（半角のみ、大文字小文字可）
    End Enum

#End Region

#Region "メンバー変数"

    '   その他
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Txt.Single")

    '	プロパティ変数
    Private m_eTextKind As ETextKind = ETextKind.CODE_NM

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 文字種類
    ''' </summary>
    Public Property TextKind() As ETextKind
        Get
            Return m_eTextKind
        End Get
        Set(ByVal value As ETextKind)
            m_eTextKind = value
            Me.pChangeAttr(value)
        End Set
    End Property


#End Region

#Region "メソッド"

    ''' <summary>
    ''' These overloads only forward to the inner text box and add no checks of their own.
    ''' </summary>
    Public Overloads Sub SetTextAttr(ByVal v_txtText As TextBox)
        MyBase.txtData.SetTextAttr(v_txtText)
    End Sub

    Public Overloads Sub InsertText(ByVal v_sText As String)
        MyBase.txtData.InsertText(v_sText)
    End Sub

    Public Overloads Sub InsertText(ByVal v_sText As String, ByVal v_iStart As Integer, ByVal v_iLen As Integer)
        MyBase.txtData.InsertText(v_sText, v_iStart, v_iLen)
    End Sub

    ''' <summary>
    ''' Read-only and alignment are reset first, so that after switching kinds only ID stays
    ''' read-only and only CODE_VAL stays right-aligned. The three Select blocks below are
    ''' independent: size, character kind, then resizability.
    ''' </summary>
    Private Sub pChangeAttr(ByVal v_eTextKind As ETextKind)

        With MyBase.txtData
            .IsReadonly = False
            .TextAlign = TTxtBase.ETextAlign.A_LEFT

            Select Case v_eTextKind
                Case ETextKind.ID
                    ' ID allows 7 characters, is read-only and is 114 pixels wide.
                    .MaxLength = 7
                    .IsReadonly = True
                    .Width = 114
                Case ETextKind.NM, ETextKind.NM_L
                    .MaxLength = 128
                    .Width = 150
                Case ETextKind.NM_J
                    .MaxLength = 128
                    .Width = 248
                Case ETextKind.NOTE
                    .MaxLength = 128
                    ' Inside the With block, the unqualified Width is the control's own width. So
                    ' NOTE makes the text box as wide as the whole control, and it is made
                    ' resizable below.
                    .Width = Width
                Case ETextKind.CODE_NM
                    .MaxLength = 128
                    .Width = 171
                Case ETextKind.FUNC
                    .MaxLength = 256
                    .Width = 171
                Case ETextKind.CODE_VAL
                    .MaxLength = 256
                    .Width = 120
                    .TextAlign = TTxtBase.ETextAlign.A_RIGHT
                Case ETextKind.FILE_NM
                    .MaxLength = 256
                    .Width = 270
                Case ETextKind.NUM_STR
                    .MaxLength = 10
                    .Width = 97
                Case ETextKind.ANY_J, ETextKind.ANY_E
                    .MaxLength = 256
                    .Width = Width
                ' Every ETextKind member is handled above, so this branch is reached only by an
                ' integer outside the enum.
                Case Else
                    .MaxLength = 256
                    .Width = 258

            End Select

            ' Character kinds: NM_L gets KIND_CODE_NM_L; NM, CODE_NM and FUNC get KIND_CODE_NM;
            ' NUM_STR gets KIND_CODE; CODE_VAL, FILE_NM and ANY_E get KIND_ANY_E. ID, NM_J, NOTE
            ' and ANY_J fall to KIND_ANY_J.
            Select Case v_eTextKind
                Case ETextKind.NM_L
                    .StrKind = TTxtBase.EStrKind.KIND_CODE_NM_L
                Case ETextKind.NM
                    .StrKind = TTxtBase.EStrKind.KIND_CODE_NM
                Case ETextKind.CODE_NM, ETextKind.FUNC
                    .StrKind = TTxtBase.EStrKind.KIND_CODE_NM
                Case ETextKind.NUM_STR
                    .StrKind = TTxtBase.EStrKind.KIND_CODE
                Case ETextKind.CODE_VAL, ETextKind.FILE_NM, ETextKind.ANY_E
                    .StrKind = TTxtBase.EStrKind.KIND_ANY_E
                Case Else
                    .StrKind = TTxtBase.EStrKind.KIND_ANY_J
            End Select

            ' Only the three kinds whose text box takes the control's width may be resized, so the
            ' text box can follow the control.
            Select Case v_eTextKind
                Case ETextKind.NOTE, ETextKind.ANY_J, ETextKind.ANY_E
                    Me.WidthResizable = True       ' 幅の変更可
                Case Else
                    Me.WidthResizable = False
            End Select

        End With

    End Sub

#End Region

#Region "コンストラクタ・デストラクタ"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.WidthResizable = False       ' 幅の変更不可
        Me.HeightResizable = False      ' 高さの変更不可

    End Sub

#End Region


End Class
