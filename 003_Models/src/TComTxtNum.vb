''' <summary>
''' A numeric text control. NumKind switches the inner box between accepting any number and integers
''' only, and ChkValid adds a rule that a positive-integer value must be at least 1. The constructor
''' starts in NUM_ANY mode with a 9-character limit and a fixed size.
''' </summary>
Public Class TComTxtNum
   Inherits TComTxtDef

   ' ロガー
   Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Txt.Multi")

   ' プロパティ：数値タイプ
   Public Enum ENumKind
      NUM_ANY           ' 任意
      POSITIVE_INT      ' 正の整数
   End Enum

   Private m_eNumKind As ENumKind = ENumKind.NUM_ANY
   Public Property NumKind() As ENumKind
      Set(ByVal value As ENumKind)
         m_eNumKind = value
         ' POSITIVE_INT limits typing to integers; any other kind accepts general numbers.
         If value = ENumKind.POSITIVE_INT Then
            Me.txtData.StrKind = Util.TTxtBase.EStrKind.KIND_NUM_INT
         Else
            Me.txtData.StrKind = Util.TTxtBase.EStrKind.KIND_NUM
         End If
      End Set
      Get
         Return m_eNumKind
      End Get
   End Property

   ''' <summary>
   ''' Validチェック
   ''' </summary>
   Public Overrides Function ChkValid() As Boolean
      ' The base checks run first, and a value that is not set then passes.
      If Not MyBase.ChkValid() Then
         Return False
      End If
      If Not Me.IsSet Then
         Return True
      End If
      Select Case m_eNumKind
         Case ENumKind.NUM_ANY
         Case ENumKind.POSITIVE_INT
            ' "0" fails this check and "5" passes; text that is not an integer makes Integer.Parse
            ' throw.
            If Integer.Parse(Me.txtData.Text) < 1 Then
               Return False
            End If
      End Select
      Return True
   End Function

   Public Sub New()
      ' この呼び出しは、デザイナで必要です。
      InitializeComponent()

      ' InitializeComponent() 呼び出しの後で初期化を追加します。
      With Me.txtData
         .StrKind = Util.TTxtBase.EStrKind.KIND_NUM
         ' Nine digits reach at most 999,999,999, below Integer.MaxValue of 2,147,483,647, so
         ' digits alone cannot overflow the Parse in ChkValid.
         .MaxLength = 9
         .Width = 70
      End With
      Me.WidthResizable = False
      Me.HeightResizable = False
   End Sub
End Class
