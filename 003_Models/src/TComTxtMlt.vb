''' <summary>
''' A text control whose TextKind selects one of six presets. Setting TextKind stores the kind, and
''' pChangeAttr reconfigures txtData for line mode, resizability, maximum length, size, scroll bar,
''' tab and selection handling, and the accepted character kind. The constructor sets the font from
''' the application configuration and starts multi-line, resizable and accepting any text. The
''' CODE_M preset held in m_eTextKind is not applied until TextKind is assigned.
''' </summary>
Public Class TComTxtMlt
   Inherits TComRchTxtDef

   ' ロガー
   Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Txt.Multi")

   Public Enum ETextKind
      CODE_S   ' 小（区分判定など）
      CODE_M   ' 中（コード出力）
      CODE_L   ' 大（Ｓｔｒ文）
      DSCN1    ' 説明（横）
      DSCN2    ' 説明（小）
      DETAIL   ' 詳細（中）
   End Enum

   Private m_eTextKind As ETextKind = ETextKind.CODE_M
   Private Const LINE_HEIGHT As Integer = 20

   Public Property TextKind() As ETextKind
      Set(ByVal value As ETextKind)
         m_eTextKind = value

         ' The kind is stored before the attributes are applied; pChangeAttr works only from its
         ' argument.
         pChangeAttr(value)
      End Set
      Get
         Return m_eTextKind
      End Get
   End Property

   Private Sub pChangeAttr(ByVal v_eTextKind As ETextKind)
      With Me.txtData
         Select Case v_eTextKind
            Case ETextKind.DSCN1
               ' DSCN1 is the only single-line kind.
               .MultiLine = False
            Case Else
               .MultiLine = True
         End Select

         ' リサイズ有無設定
         Select Case v_eTextKind
            Case ETextKind.CODE_M, ETextKind.CODE_L, ETextKind.DETAIL
               ' 横リサイズ有り
               Me.WidthResizable = True
               ' 縦リサイズ有り
               Me.HeightResizable = True
            Case ETextKind.DSCN1
               ' 横リサイズ有り
               Me.WidthResizable = True
               ' 縦リサイズ無し
               Me.HeightResizable = False
            Case Else
               ' 横リサイズ無し
               Me.WidthResizable = False
               ' 縦リサイズ無し
               Me.HeightResizable = False
         End Select

         ' These defaults are set before the per-kind block, so settings from a previous kind do
         ' not carry over unless that block sets them again.
         .ScrlBarKind = Util.TRchTxtBase.EScrlBar.NONE
         .TabAccept = True
         .SelectKeep = True

         Select Case v_eTextKind
            ' CODE_S, CODE_L and DETAIL size the box to the control's current size, CODE_M and
            ' DSCN2 use fixed sizes, and DSCN1 matches only the width.
            Case ETextKind.CODE_S
               ' 最大長256
               .MaxLength = 256
               ' サイズ変更
               .Size = New Size(Me.Width, Me.Height)
               .ScrlBarKind = Util.TRchTxtBase.EScrlBar.NONE
            Case ETextKind.CODE_M
               ' 最大長無し
               .MaxLength = Integer.MaxValue
               ' サイズ変更
               .Size = New Size(486, 200)
               .ScrlBarKind = Util.TRchTxtBase.EScrlBar.VARTICAL
            Case ETextKind.CODE_L, ETextKind.DETAIL
               ' 最大長無し
               .MaxLength = Integer.MaxValue
               ' サイズ変更
               .Size = New Size(Me.Width, Me.Height)
               .ScrlBarKind = Util.TRchTxtBase.EScrlBar.VARTICAL
            Case ETextKind.DSCN1
               ' 最大長128
               .MaxLength = 128
               ' サイズ変更
               .Width = Me.Width
               ' The description kinds turn off tab acceptance and selection keeping, overriding
               ' the defaults set above.
               .TabAccept = False
               .SelectKeep = False
            Case ETextKind.DSCN2
               ' 最大長128
               .MaxLength = 128
               ' サイズ変更
               .Size = New Size(200, 40)
               .TabAccept = False
               .SelectKeep = False
         End Select

         Select Case v_eTextKind
            ' Code kinds restrict input to KIND_CODE. Descriptive kinds accept any text (KIND_ANY_J).
            Case ETextKind.CODE_S, ETextKind.CODE_M, ETextKind.CODE_L
               .StrKind = Util.TRchTxtBase.EStrKind.KIND_CODE
            Case ETextKind.DSCN1, ETextKind.DSCN2, ETextKind.DETAIL
               .StrKind = Util.TRchTxtBase.EStrKind.KIND_ANY_J
         End Select
      End With
   End Sub

   Public Sub New()
      ' この呼び出しは、デザイナで必要です。
      InitializeComponent()

      ' InitializeComponent() 呼び出しの後で初期化を追加します。
      Me.txtData.SetTextBaseFont _
          (CMainCtrl.AppConfInfo.Font(CApConf.EFontTarget.TXT_FREE))

      ' Free-text input until TextKind is set, at which point pChangeAttr may switch it to
      ' code-only.
      Me.txtData.StrKind = Util.TRchTxtBase.EStrKind.KIND_ANY_J

      Me.txtData.MultiLine = True
      Me.WidthResizable = True
      Me.HeightResizable = True
   End Sub
End Class
