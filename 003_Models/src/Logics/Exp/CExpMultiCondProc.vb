' Specializes the multi-condition table as an if / else-if chain. MakeCode pairs each condition
' row with the same row's setting code and process, using pMakeOprtCode, so branch order follows
' pattern order. The constructor sets the condition table type, and ExchangeExpInf additionally
' adopts a case or multi-condition source's condition table after the base class has taken its
' settings and processes.
Option Explicit On

Namespace Logics.Exp

  Public Class CExpMultiCondProc : Inherits CActionMultiCondProcBase
    '==定数・変数
    '==変数アクセス
    '==自クラス使用の要素アクセス
#Region "    --- 汎用属性関連"
    Public Overrides ReadOnly Property ExpSymbol() As String
      Get
        Return "If"
      End Get
    End Property
#End Region

    '==画面からのデータ設定
    ''' <summary>初期値を設定する</summary>
    Public Overrides Sub SetDefaultInfo()
      MyBase.SetDefaultInfo()
    End Sub
    '==モデル操作
    Public Overrides Function CreateEditCtrl() As TActionBase
      Return New TActionMultiCondProcExt
    End Function
    '==コード処理
#Region "    --- コード変換関連"
    Public Overrides Function MakeCode() As String
      '条件表作成
      Dim lstCode As Util.CList = CondTblBase.MakeCode()
      '設定作成
      Dim lstSettingCodeList As Util.CList = SettingTbl.MakeCode()

      '-リストに基づき、コードを作成する
      Dim oIfModule As New CodeGen.CCom.MakeBlock.IfModule
      With lstCode
        For iRow As Integer = 0 To .Count - 1
          'Ifコードを作成
          Dim sIf As String = CStr(lstCode.Item(iRow))
          'パターンコードを作成
          Dim sOprt As String = pMakeOprtCode(iRow, lstSettingCodeList)

          ' Row iRow's condition becomes one branch of the chain, with that pattern's setting and
          ' process code as its body.
          oIfModule.AddIfElse(sIf, sOprt)
        Next
      End With

      Return oIfModule.GetCode
    End Function
#End Region
    '==イベント処理
    '==外部の同じ内部情報を持つ項目を取り込む
    Public Overrides Sub ExchangeExpInf(ByVal v_eTypeFr As CActionBase.EElmType, ByVal v_recExpFr As CActionBase)
      MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)

      Select Case v_eTypeFr
        Case EElmType.G_CASE
          Dim recLogic As CExpCaseProc = v_recExpFr
          ' Shares the source's condition table object instead of copying it.
          m_recCondTblBase = recLogic.CondTblBase
        Case EElmType.G_MULTI_COND
          Dim recLogic As CExpMultiCondProc = v_recExpFr
          m_recCondTblBase = recLogic.m_recCondTblBase
        Case EElmType.TRUTH
          Dim recLogic As CLogicTruth = v_recExpFr
      End Select
    End Sub
    '==再帰クローン処理 Cloneメソッドから呼び出される関数
    ''' <summary>クローンを作成する</summary>
    ''' <returns>作成したクローン</returns>
    Protected Overrides Function pCreateClone() As Mdl.CBaseElm
      Return GetNewRec()
    End Function
    '==新規レコードの処理
    Friend Shared Shadows Function GetNewRec() As Mdl.CBaseElm
      ' Shadows the base factory so pCreateClone builds this subclass.
      Return New CExpMultiCondProc
    End Function
    '==画面部品
#Region "    --- 表示用処理"
    '背景色
    Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
      Return CApConf.ELogicExpColor.MULTI_COND_UNIT
    End Function
#End Region
    '==コンストラクタ
    Public Sub New()
      m_eElmType = EElmType.G_MULTI_COND
      m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_MULTI_COND
      ' The condition table must exist before SetDefaultInfo or AddPtrn, since both use it right
      ' away.
      m_recCondTblBase = CCodeTblCond.GetNewRec
    End Sub
  End Class
End Namespace
