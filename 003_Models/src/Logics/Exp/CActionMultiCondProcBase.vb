' Models a multi-pattern conditional action as a table: a condition table, a setting table and a
' list of process elements. Each pattern has one row in each table and one process in the list,
' and adding, removing or swapping a pattern changes all three together. TblSize holds the layout
' with a header row and a leading column, so pattern i is display row i+1 and condition column j
' is display column j+1, followed by the setting columns and a final process column. AddPtrn
' registers each pattern process with ParentBehaviorInfo and RemovePtrn unregisters it. Search,
' replace, serialization, diff and registration calls go to both tables first and then to each
' process in order.
Option Explicit On

Namespace Logics.Exp
  '''<summary>
  '''アクション複数条件処理の基本クラス
  '''</summary>
  Public Class CActionMultiCondProcBase : Inherits CActionGeneralProc
    '==定数・変数
    '>>データ
    '条件リスト
    Protected m_recCondTblBase As CCodeTblBase
    '設定値リスト
    Private m_recSettingTbl As New CCodeTblSetting
    '処理リスト
    Private m_lstProcList As New Util.CList
    '==変数アクセス
    Public ReadOnly Property ProcList() As Util.CList
      Get
        Return m_lstProcList
      End Get
    End Property
    Public ReadOnly Property CondTblBase() As CCodeTblBase
      Get
        Return m_recCondTblBase
      End Get
    End Property
    Public ReadOnly Property SettingTbl() As CCodeTblSetting
      Get
        Return m_recSettingTbl
      End Get
    End Property
    Public ReadOnly Property PtrnCnt() As Integer
      Get
        ' Counts patterns by processes, so it relies on the tables having the same number of rows
        ' as the list.
        Return m_lstProcList.Count
      End Get
    End Property
    Public ReadOnly Property ClmCnt() As Integer
      Get
        ' The table width excluding the leading column is the condition columns, plus the setting
        ' columns, plus one process column. For example, 2 conditions and 1 setting give 4, and
        ' the process column is display column 4.
        Return m_recCondTblBase.TargetCnt + _
          m_recSettingTbl.TargetCnt + 1
      End Get
    End Property
    '==自クラス使用の要素アクセス
    ''' <summary>テーブル形式の部品か取得する</summary>
    Public Overrides ReadOnly Property IsTblItem() As Boolean
      Get
        Return True
      End Get
    End Property
    '==画面からのデータ設定
    ''' <summary>初期値を設定する</summary>
    Public Overrides Sub SetDefaultInfo()
      MyBase.SetDefaultInfo()

      'データを初期化
      m_recCondTblBase.ResetTbl(1, 0)
      ' Clears the setting table and the process list before the three default patterns are added,
      ' so repeated calls do not accumulate rows.
      m_recSettingTbl.ResetTbl(0, 0)
      m_lstProcList.Clear()

      '処理を作成
      AddPtrn()
      AddPtrn()
      ' Adds the three default patterns one at a time so each gets its table rows, its process and
      ' its registration with ParentBehaviorInfo.
      AddPtrn()

      '表示構造を初期化
      pTblSizeInit()
    End Sub
    ''' <summary>クリアする</summary>
    Public Sub Clear()
      '表示構造
      m_recCondTblBase.ResetTbl(0, 0)
      m_recSettingTbl.ResetTbl(0, 0)
      m_lstProcList.Clear()

      ' Rebuilds the layout from the now empty process list: only the header row and the fixed
      ' three column widths.
      Call pTblSizeInit()
    End Sub
    ''' <summary>パターンを追加する(前提条件)</summary>
    ''' <param name="v_sCond">条件</param>
    ''' <param name="v_sCode">コード</param>
    Public Sub AddPtrnWithCond(ByVal v_sCond As String, ByVal v_sCode As String)
      '変数追加
      '-コード表示欄
      If m_recCondTblBase.TargetCnt = 0 Then
        ' Guarantees a condition column exists before the condition text is written into column 0
        ' below.
        AddCond()
      End If
      AddPtrn()

      '値設定
      '-コードの欄
      With m_recCondTblBase
        ' PtrnCnt - 1 is the row AddPtrn just appended, so the condition lands in the new
        ' pattern's first column.
        .ImportCode(v_sCond, .PtrnCnt - 1, 0)
      End With
      ' LastItem is the process AddPtrn just created, so the code goes to the same pattern as the
      ' condition.
      DirectCast(m_lstProcList.LastItem, CLogicElement).ImportCode(v_sCode)
    End Sub
    ''' <summary>パターンを追加する</summary>
    Public Overridable Sub AddPtrn()
      '=表示変数追加
      'テーブル
      Call m_recCondTblBase.AddRow()
      ' Both tables grow together with the process list, which keeps row i of each table paired
      ' with process i.
      Call m_recSettingTbl.AddRow()

      '処理
      Dim recProc As CLogicElement = CLogicElement.GetNewRec()
      ' The parent behavior is set before SetDefaultInfo, so the new process already knows its
      ' owner while its defaults are set.
      recProc.SetParentBehaviorInfoWithChild(ParentBehaviorInfo)
      recProc.SetDefaultInfo()
      Call m_lstProcList.Add(recProc)

      '=表示構造のセット
      '-表示数
      TblSize.ReSetRowCnt(PtrnCnt + 1)
      '-高さ
      TblSize.CellHeightAry(PtrnCnt) = 100

      'リスト追加
      Call ParentBehaviorInfo.AddAction(recProc)
    End Sub
    ''' <summary>パターンを削除する</summary>
    ''' <param name="v_iIdx">削除パターンインデックス</param>
    Public Sub RemovePtrn(ByVal v_iIdx As Integer)
      '=配列からの削除
      'セルデータ
      Call m_recCondTblBase.RemoveRow(v_iIdx)
      ' The same index is removed from both tables and from the process list so the patterns stay
      ' aligned.
      Call m_recSettingTbl.RemoveRow(v_iIdx)
      'テーブル設定
      Dim recProcBase As CLogicElement = m_lstProcList.Remove(v_iIdx)

      '=表示用構造の設定
      Call TblSize.RemoveRow(v_iIdx + 1)

      'リスト追加
      Call ParentBehaviorInfo.RemoveAction(recProcBase)
    End Sub
    ''' <summary>条件目を追加する</summary>
    Public Overridable Sub AddCond()
      '=表示変数追加
      'テーブル
      Call m_recCondTblBase.AddClm()

      '=表示構造のセット
      '-アイテム数
      TblSize.ReSetClmCnt(ClmCnt + 1)
      '-幅セット
      TblSize.CellWidthAry(m_recCondTblBase.TargetCnt) = 100
    End Sub
    ''' <summary>条件を削除する</summary>
    ''' <param name="v_iIdx">削除するインデックス</param>
    Public Sub RemoveCond(ByVal v_iIdx As Integer)
      '設定を削除する
      Call m_recCondTblBase.RemoveClm(v_iIdx)

      '表示用構造の設定
      Call TblSize.RemoveClm(v_iIdx + 1)
    End Sub
    ''' <summary>設定を追加する</summary>
    Public Sub AddSetting()
      With m_recSettingTbl
        '=表示変数追加
        'テーブル
        Call .AddClm()
        ' When this is the first setting column, the setting table gets one row per existing
        ' condition-table pattern.
        If .TargetCnt = 1 Then
          For ptrn As Integer = 0 To m_recCondTblBase.PtrnCnt - 1
            Call .AddRow()
          Next
        End If

        '=表示構造のセット
        '-アイテム数
        TblSize.ReSetClmCnt(ClmCnt + 1)
        '-幅セット
        TblSize.CellWidthAry(m_recCondTblBase.TargetCnt + .TargetCnt) = 100
      End With
    End Sub
    ''' <summary>設定を削除する</summary>
    ''' <param name="v_iIdx">変数インデックス</param>
    Public Sub RemoveSetting(ByVal v_iIdx As Integer)
      Call m_recSettingTbl.RemoveClm(v_iIdx)

      '表示用構造の設定
      Call TblSize.RemoveClm(m_recCondTblBase.TargetCnt + v_iIdx + 1)
    End Sub
    ''' <summary>パターンの入れ替え</summary>
    ''' <param name="v_iRow1">入れ替える行１</param>
    ''' <param name="v_iRow2">入れ替える行２</param>
    Public Sub SwapPtrn(ByVal v_iRow1 As Integer, ByVal v_iRow2 As Integer)
      'セル情報
      Call m_recCondTblBase.SwapRow(v_iRow1, v_iRow2)
      ' Swaps the rows of both tables and the process list at the same positions so each pattern
      ' keeps its condition, settings and process together.
      Call m_recSettingTbl.SwapRow(v_iRow1, v_iRow2)

      '処理の入れ替え
      Call m_lstProcList.SwapItem(v_iRow1, v_iRow2)
    End Sub
    ''' <summary>記号の描画</summary>
    ''' <param name="g">Graphicsオブジェクト</param>
    ''' <param name="v_rctArea">描画範囲</param>
    Public Overrides Sub DrawSymbol(ByVal g As System.Drawing.Graphics, ByVal v_rctArea As System.Drawing.Rectangle)
      MyBase.DrawSymbol(g, v_rctArea)

      'If記号を描画
      pDrawIfSymbol(g, v_rctArea)
    End Sub
    ''' <summary>部品に構造体を設定する</summary>
    Public Overrides Sub SetParentBehaviorInfoToChild()
      MyBase.SetParentBehaviorInfoToChild()

      '処理リストに設定する
      m_recCondTblBase.SetLogicRefWithChild(ParentBehaviorInfo)
      m_recSettingTbl.SetLogicRefWithChild(ParentBehaviorInfo)
      For Each recProc As CActionBase In m_lstProcList
        ' Each process and its descendants are pointed at the same parent behavior as this
        ' element.
        recProc.SetParentBehaviorInfoWithChild(ParentBehaviorInfo)
      Next
    End Sub
    ''' <summary>コードから再設定する</summary>
    ''' <param name="v_sCode">設定するコード</param>
    Public Overrides Sub ImportCode(ByVal v_sCode As String)
      Call SetDefaultInfo()
      ' SetDefaultInfo first rebuilds the three default patterns, and the whole imported code is
      ' placed in the first pattern's process.
      DirectCast(m_lstProcList.Item(0), CActionBase).ImportCode(v_sCode)
    End Sub
    ''' <summary>変数・定数のコードを関数に登録する</summary>
    ''' <param name="v_oFunc">変更する関数</param>
    Public Overrides Sub SetVarConstCodeForBehavior(v_oFunc As CodeStruct.SimpleCode.CFunc)
      m_recCondTblBase.MakeVarConstCodeAndRegist(v_oFunc)
      m_recSettingTbl.MakeVarConstCodeAndRegist(v_oFunc)
      For Each recProc As CActionBase In m_lstProcList
        ' Condition and setting variables are registered with the function before those of each
        ' process.
        recProc.SetVarConstCodeForBehavior(v_oFunc)
      Next
    End Sub
    ''' <summary>カウンタ情報を取得する</summary>
    ''' <param name="v_oMdlCtrl">コントローラー</param>
    ''' <param name="v_bIsJavaLike">Java系言語か</param>
    Public Overrides Sub MakeCounterInfo(ByVal v_oMdlCtrl As Mdl.CCtlr, ByVal v_bIsJavaLike As Boolean)
      For Each recProc As CActionBase In m_lstProcList
        recProc.MakeCounterInfo(v_oMdlCtrl, v_bIsJavaLike)
      Next
    End Sub
    ''' <summary>テーブル形式の部品を作成する</summary>
    ''' <returns>部品</returns>
    Public Overrides Function MakeTblItemIfTbl() As BoxView.CElmTableImg
      ' Builds the table from a clone of the stored layout, not from the layout object itself.
      Return pMakeItemTbl(TblSize.Clone)
    End Function
    ''' <summary>利用クラスリストを取得する</summary>
    ''' <param name="v_acsStdList">取得するリスト</param>
    ''' <remarks>利用クラスリストに追加する</remarks>
    Public Overrides Sub GetStdList(ByVal v_acsStdList As Mdl.CBaseList)
      '----処理リストから取得
      For Each recProc As CActionBase In m_lstProcList
        recProc.GetStdList(v_acsStdList)
      Next
    End Sub
    ''' <summary>処理で利用している大項目リストを取得する</summary>
    ''' <param name="v_acsElmList">取得する大項目リスト</param>
    Public Overrides Sub GetExpElmList(ByVal v_acsElmList As Mdl.CBaseList)
      '----処理を追加
      For Each recProc As CActionBase In m_lstProcList
        ' Each process is added to the list before its own nested elements, so parents come before
        ' their descendants.
        v_acsElmList.AddRec(recProc)
        recProc.GetExpElmList(v_acsElmList)
      Next
    End Sub
    ''' <summary>操作を削除する</summary>
    Public Overrides Sub DeleteOprt()
      'パターンを削除する
      Do While m_lstProcList.Count > 0
        ' Removes patterns from the front until none remain, so each removal also unregisters its
        ' process from the parent behavior before the base deletion runs.
        Call RemovePtrn(0)
      Loop
      MyBase.DeleteOprt()
    End Sub
    ''' <summary>検索情報リストを作成する</summary>
    ''' <param name="v_sSearch">検索文字列</param>
    ''' <param name="v_lstInfoList">追加するリスト</param>
    ''' <param name="v_mdlViewData">検索かけるデータ、最上点</param>
    ''' <returns>そのデータから追加した数</returns>
    Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As Mdl.CBaseElm) As Integer
      Dim iCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

      '前提条件
      iCnt += m_recCondTblBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

      '設定
      iCnt += m_recSettingTbl.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

      '処理
      For Each recProc As CActionBase In m_lstProcList
        ' The total is the base count plus the matches from the condition table, the setting table
        ' and every process.
        iCnt += recProc.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
      Next

      Return iCnt
    End Function
    ''' <summary>コード中の基礎項目を置き換える</summary>
    ''' <param name="v_sSearch">検索文字</param>
    ''' <param name="v_sReplace">置き換える文字</param>
    ''' <returns>置き換え数</returns>
    Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
      Dim iCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

      '前提条件リスト
      iCnt += m_recCondTblBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

      '設定リスト
      iCnt += m_recSettingTbl.ReplaceMdlInfo(v_sSearch, v_sReplace)

      '処理
      For Each recProc As CActionBase In m_lstProcList
        ' Replacement counts add up the same way as in the search: base, condition table, setting
        ' table, then each process.
        iCnt += recProc.ReplaceMdlInfo(v_sSearch, v_sReplace)
      Next

      Return iCnt
    End Function
    ''' <summary>コード中の名称を置き換える</summary>
    ''' <param name="v_sCode">置き換えるコード</param>
    ''' <returns>結果コード</returns>
    Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
      Dim sRet As String = v_sCode

      For Each recProc As CActionBase In m_lstProcList
        sRet = recProc.ReplaceTitleOnCode(sRet)
      Next

      ' Each process rewrites the output of the one before it, and the base class applies its
      ' rewrite last.
      Return MyBase.ReplaceTitleOnCode(sRet)
    End Function
    ''' <summary>外部の同じ内部情報を持つ項目を取り込む</summary>
    ''' <param name="v_eTypeFr">取り込み元の型</param>
    ''' <param name="v_recExpFr">取り込み元の機能</param>
    Public Overrides Sub ExchangeExpInf(v_eTypeFr As CActionBase.EElmType, v_recExpFr As CActionBase)
      Select Case v_eTypeFr
        Case EElmType.G_IF, EElmType.LOOP_WHILE
          Dim recLogic As CActionCondProc = v_recExpFr
          m_recCondTblBase.ImportCond(recLogic.Cond.Clone)
          ' Only the first pattern's process is replaced, through the list's default property. The
          ' other patterns keep their processes.
          ProcList(0) = recLogic.ProcExp.Clone

        Case EElmType.G_IF_ELSE
          Dim recLogic As CLogicExpCondProcWithElse = v_recExpFr
          m_recCondTblBase.ImportCond(recLogic.Cond.Clone)
          ProcList(0) = recLogic.ProcExp.Clone
          ' The true branch goes to the first pattern's process and the else branch to the second.
          ProcList(1) = recLogic.ElseProcExp.Clone

        Case EElmType.G_MULTI_COND, EElmType.G_CASE, EElmType.TRUTH
          Dim recSrcProcWithElseBase As CActionMultiCondProcBase = v_recExpFr
          ' Takes the source's setting table and process objects directly, without copying them,
          ' and then empties the source's list and drops its setting table.
          m_recSettingTbl = recSrcProcWithElseBase.m_recSettingTbl
          m_lstProcList.Clear()
          For Each recProcBase As CLogicElement In recSrcProcWithElseBase.m_lstProcList
            m_lstProcList.Add(recProcBase)
          Next
          recSrcProcWithElseBase.m_lstProcList.Clear()
          recSrcProcWithElseBase.m_recSettingTbl = Nothing
          recSrcProcWithElseBase.TblSize.Copy(TblSize)

        Case Else
          MyBase.ExchangeExpInf(v_eTypeFr, v_recExpFr)
      End Select
    End Sub
    '==自クラスの内部処理
    ''' <summary>操作のコードを作成する</summary>
    ''' <param name="v_iRow">作成する行</param>
    ''' <param name="v_lstSettingCodeList">設定値のコードリスト</param>
    ''' <returns>作成コード</returns>
    Protected Function pMakeOprtCode(ByVal v_iRow As Integer, ByVal v_lstSettingCodeList As Util.CList) As String
      Dim sRet As String = ""

      '設定値を追加
      Dim sSetting As String = ""
      ' A row without setting code gets an empty setting part, so patterns beyond the setting list
      ' still produce code.
      If v_iRow < v_lstSettingCodeList.Count Then
        sSetting = CStr(v_lstSettingCodeList.Item(v_iRow))
      End If

      '処理を追加
      Dim sPtrn As String = DirectCast(ProcList.Item(v_iRow), CActionBase).MakeCode()

      '合わせる
      If sSetting.Trim.Length > 0 And sPtrn.Trim.Length > 0 Then
        ' A line break is inserted only when both parts have text. For example, setting "x = 1"
        ' with an empty process gives just "x = 1".
        sRet = sSetting & vbCrLf & sPtrn
      Else
        sRet = sSetting & sPtrn
      End If

      Return sRet
    End Function
    ''' <summary>結果部品を作成する</summary>
    ''' <param name="v_oItemMgr">部品制御</param>
    Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr)
      '結果テーブルを作成
      Dim elmTbl As BoxView.CElmTableImg = pMakeItemTbl(TblSize.Clone)

      '結果に貼り付け
      Call v_oItemMgr.AddItem(elmTbl)
    End Sub
    ''' <summary>結果部品を作成する</summary>
    ''' <param name="v_oItemMgr">部品制御</param>
    ''' <param name="v_szSize">要求サイズ</param>
    Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As BoxView.CElmMgr, ByVal v_szSize As System.Drawing.Size)
      '縮小サイズの取得
      Dim recTblSize As Mdl.Sb.CTblSize = TblSize.ZoomedSize(v_szSize)

      '結果テーブルを作成
      Dim elmTbl As BoxView.CElmTableImg = pMakeItemTbl(recTblSize)

      '結果に貼り付け
      Call v_oItemMgr.AddItem(elmTbl)
    End Sub
    ''' <summary>結果テーブルを作成する</summary>
    ''' <param name="v_oModTblSize">サイズ情報</param>
    ''' <returns>結果テーブル</returns>
    Protected Function pMakeItemTbl(ByVal v_oModTblSize As Mdl.Sb.CTblSize) As BoxView.CElmTableImg
      ' Builds the display table. Row 0 is the header and rows 1..n are the patterns. Column 0 is
      ' left empty, then come the condition columns, then the setting columns, and the process is
      ' in column ClmCnt.
      Dim elmTbl As New BoxView.CElmTableImg
      '-高さ、幅のセット
      With v_oModTblSize
        elmTbl.InitCellSize(.CellWidthAry, .CellHeightAry)
      End With

      '----データ作成
      '-変数定義
      Dim iTargetCnt As Integer = m_recCondTblBase.TargetCnt
      Dim iSettingCnt As Integer = m_recSettingTbl.TargetCnt
      '-アイテムが存在する場合
      Dim aryMat(ProcList.Count, ClmCnt) As Object
      ' VB upper bounds are inclusive, so 3 patterns and ClmCnt 4 give rows 0..3 and columns 0..4.
      ' The matrix therefore covers the header row and the leading column.
      Dim aryColorId(ProcList.Count, ClmCnt) As Object
      '----条件行
      With m_recCondTblBase
        'パラメータ追加
        For iClm As Integer = 0 To .TargetCnt - 1
          Dim oVal As Object = .GetCodeOrImageOfTarget(iClm, v_oModTblSize.GetCellSize(0, iClm + 1))
          ' A condition cell can be text or an image. Only text is converted for display, colored
          ' and prefixed.
          If oVal.GetType.Equals(GetType(String)) Then
            oVal = MakeViewCode(CStr(oVal))
            If CStr(oVal).Trim.Length > 0 Then
              aryColorId(0, iClm + 1) = GetViewBgColorExt(CApConf.ELogicExpColor.HDR_COND)
            End If
            If iClm = 0 Then
              ' Only the first condition header gets the expression symbol in front, e.g. "If"
              ' followed by the header text.
              oVal = ExpSymbol & " " & oVal
            End If
          End If

          aryMat(0, iClm + 1) = oVal
        Next
      End With

      '----設定行
      With m_recSettingTbl
        'パラメータ追加
        For iClm As Integer = 0 To .TargetCnt - 1
          'iClm + 1 = 0列+クリア文字列カラムのため
          aryMat(0, iTargetCnt + iClm + 1) = MakeViewCode(.TargetAry(iClm))
          aryColorId(0, iTargetCnt + iClm + 1) = GetViewBgColorExt(CApConf.ELogicExpColor.HDR_SETTING)
        Next
      End With

      'パターンに対してループ
      With ProcList
        For ptrn As Integer = 0 To .Count - 1
          Dim idxRow As Integer = ptrn + 1 '行インデックス

          '----条件行
          With m_recCondTblBase
            'パラメータ追加
            For idxClm As Integer = 0 To .TargetCnt - 1
              ' Each condition cell is sized from the display cell in the same pattern row, offset
              ' one column for the leading column.
              Dim oVal As Object = .GetCodeOrImage(ptrn, idxClm, v_oModTblSize.GetCellSize(idxRow, idxClm + 1))
              If oVal.GetType.Equals(GetType(String)) Then
                oVal = MakeViewCode(CStr(oVal))
                If CStr(oVal).Trim.Length > 0 Then
                  aryColorId(idxRow, idxClm + 1) = GetViewBgColorExt(CApConf.ELogicExpColor.CODE_COND)
                End If
              End If
              'iClm + 1 = 0列+クリア文字列カラムのため
              aryMat(idxRow, idxClm + 1) = oVal
            Next
          End With

          '----設定行
          With m_recSettingTbl
            'パラメータ追加
            For iClm As Integer = 0 To .TargetCnt - 1
              'iClm + 1 = 0列+クリア文字列カラムのため
              aryMat(idxRow, iTargetCnt + iClm + 1) = MakeViewCode(.SettingVal(ptrn, iClm))
              ' Every setting cell is colored, even when its text is empty, unlike condition
              ' cells, which are colored only when they have text.
              aryColorId(idxRow, iTargetCnt + iClm + 1) = GetViewBgColorExt(CApConf.ELogicExpColor.CODE_SETTING)
            Next
          End With

          '----処理行
          With DirectCast(.Item(ptrn), CLogicElement)
            '-再計算
            aryMat(idxRow, ClmCnt) = .GetCodeOrImage(v_oModTblSize.GetCellSize(idxRow, ClmCnt))
            aryColorId(idxRow, ClmCnt) = GetViewBgColorExt(CApConf.ELogicExpColor.CODE_DEF)
          End With
        Next
      End With

      'tbl構造成型
      Call elmTbl.SetByTbl(aryMat)
      '色設定
      Call elmTbl.SetColorTbl(aryColorId)
      '縦位置設定
      For idxRow As Integer = 0 To ProcList.Count
        ' Alignment is set for every column except the last, so the process column keeps its
        ' default alignment.
        For iClm As Integer = 0 To iTargetCnt + iSettingCnt
          Call elmTbl.SetAlign(idxRow, iClm, BoxView.CElmTable.ETextAlign.MIDDLE_RIGHT)
        Next
      Next

      '結果リターン
      Return elmTbl
    End Function
    ''' <summary>ノードに情報を設定する</summary>
    ''' <param name="v_ndGroup">設定するノード</param>
    Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
      MyBase.SetInfoToNode(v_ndGroup)

      With v_ndGroup
        '条件テーブル
        m_recCondTblBase.SetInfoToNode(.AddGroup("COND_TBL"))
        '設定テーブル
        m_recSettingTbl.SetInfoToNode(.AddGroup("SETTINGS_TBL"))
        'テーブル
        Dim nsSrc As Util.CXml.NodeArray = .AddGrpArray("EXP_LIST")
        For Each recProc As CLogicElement In m_lstProcList
          ' Each process is written in list order as one group of the EXP_LIST array, which
          ' GetInfoByNode reads back in the same order.
          Call recProc.SetInfoToNode(nsSrc.AddGroup())
        Next
      End With
    End Sub
    ''' <summary>ノードから情報を取得する</summary>
    ''' <param name="v_ndGroup">情報を取り出すノード</param>
    Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
      MyBase.GetInfoByNode(v_ndGroup)

      With v_ndGroup
        '条件テーブル
        If .ChildExists("COND_TBL") = True Then
          ' The table groups are optional when reading, so data without them leaves the tables as
          ' they are.
          Call m_recCondTblBase.GetInfoByNode(.GetChild("COND_TBL"))
        End If

        '設定テーブル
        If .ChildExists("SETTINGS_TBL") = True Then
          Call m_recSettingTbl.GetInfoByNode(.GetChild("SETTINGS_TBL"))
        End If

        'テーブル
        Dim ndSrc As Util.CXml.NodeTree = .GetChild("EXP_LIST")
        For Each ndProcBase As Util.CXml.NodeGroup In ndSrc.ChildNodes
          Dim recProc As CLogicElement = CLogicElement.GetNewRec
          Call recProc.GetInfoByNode(ndProcBase)
          ' Loaded processes are added after whatever the list already holds.
          Call m_lstProcList.Add(recProc)
        Next
      End With
    End Sub
    ''' <summary>子孫要素にオブジェクトとの関連をセットする</summary>
    ''' <remarks>入力値部品をセットする</remarks>
    Public Overrides Sub SetMdlLink()
      MyBase.SetMdlLink()

      For Each recProc As CLogicElement In m_lstProcList
        recProc.SetMdlLink()
      Next
    End Sub
    ''' <summary>他の基礎項目との差分があるかを調べる</summary>
    ''' <param name="v_mdlData">比較対象</param>
    ''' <returns>比較結果(True:差分アリ、False:差分無し)</returns>
    Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
      If MyBase.HasDiff(v_mdlData) = True Then Return True

      ' The compared element is cast to this type, so both must be multi-condition elements.
      Dim recComp As CActionMultiCondProcBase = v_mdlData
      'コード差分の比較を行う場合
      If CMainCtrl.NoCodeDiffChk = False Then

        '前提条件の比較
        If recComp.m_recCondTblBase.HasDiff(m_recCondTblBase) Then Return True
        '設定の比較
        If recComp.m_recSettingTbl.HasDiff(m_recSettingTbl) Then Return True

        '個数相違
        If recComp.m_lstProcList.Count <> m_lstProcList.Count Then Return True
        '個数分
        With recComp.m_lstProcList
          ' Processes are compared by position, so the same processes in a different order count
          ' as a difference.
          For iCnt As Integer = 0 To .Count - 1
            Dim recProcMdl As CLogicElement = .Item(iCnt)
            Dim recProc As CLogicElement = m_lstProcList.Item(iCnt)
            If recProcMdl.HasDiff(recProc) Then Return True
          Next
        End With
      End If

      Return False
    End Function
    ''' <summary>コピーする</summary>
    ''' <param name="v_mdlData">コピーするデータ</param>
    Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
      MyBase.Copy(v_mdlData)

      With DirectCast(v_mdlData, CActionMultiCondProcBase)
        m_recCondTblBase.Copy(.m_recCondTblBase)
        m_recSettingTbl.Copy(.m_recSettingTbl)
        ' The passed element's process list is emptied and refilled with clones of this element's
        ' processes. If cloning throws, Nothing is added in that position.
        .m_lstProcList.Clear()
        For Each recProc As CLogicElement In m_lstProcList
          Dim recProcMdl As CLogicElement = Nothing
          Try
            recProcMdl = recProc.Clone
          Catch ex As Exception
          End Try
          Call .m_lstProcList.Add(recProcMdl)
        Next
      End With
    End Sub
    ''' <summary>自コード中の項目置き換え</summary>
    ''' <param name="v_sBefNm">置き換えられる項目</param>
    ''' <param name="v_sAftNm">置き換える項目</param>
    ''' <returns>項目が置き換わったらTrue</returns>
    Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
      Dim bRet As Boolean = False

      '前提条件テーブルの置き換え
      '-パターン処理の置き換え
      If m_recCondTblBase.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then bRet = True

      '設定テーブルの置き換え
      '-パターン処理の置き換え
      If m_recSettingTbl.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then bRet = True

      '置き換え処理
      For Each recCodeTbl As CLogicElement In m_lstProcList
        ' Every part is processed even after a match, so each table and every process gets its
        ' replacements.
        If recCodeTbl.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then bRet = True
      Next

      Return bRet
    End Function
    ''' <summary>自コード中の値グループについて、データタイプ型内で外部へコピーする</summary>
    ''' <param name="v_recDt">対象データタイプ型</param>
    ''' <param name="v_recValGrpBef">置き換え前の値グループ</param>
    ''' <param name="v_recValGrpAf">置き換え後の値グループ</param>
    ''' <returns>処理結果</returns>
    Protected Overrides Function pReplaceValGrpOnDt(ByVal v_recDt As Mdl.Worker.Dt.CDt, ByVal v_recValGrpBef As Mdl.Worker.Dt.CEnum, ByVal v_recValGrpAf As Mdl.Worker.Dt.CEnum) As Boolean
      Dim bRet As Boolean = False

      '前提条件テーブルの置き換え
      If m_recCondTblBase.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then bRet = True

      '設定テーブルの置き換え
      If m_recSettingTbl.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then bRet = True

      '置き換え処理
      For Each recCodeTbl As CLogicElement In m_lstProcList
        ' Like the name replacement, every part is processed, and the result is True if any of
        ' them changed.
        If recCodeTbl.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then bRet = True
      Next

      Return bRet
    End Function
    '==初期化関連
    Protected Sub pTblSizeInit()
      '高さ計算
      With ProcList
        'データ数、列数
        TblSize.SetRowClm(.Count + 1, 3)
        'ヘッダセル高さ
        TblSize.CellHeightAry(0) = 30
        '要素高さ
        For iLoop As Integer = 0 To .Count - 1
          ' Heights set here replace the 100 set by AddPtrn, so after SetDefaultInfo every pattern
          ' row is 70 high.
          TblSize.CellHeightAry(iLoop + 1) = 70
        Next
      End With

      '幅計算
      With TblSize
        '名称列幅
        .CellWidthAry(0) = 20
        '閾値分幅
        .CellWidthAry(1) = 150
        '処理幅
        .CellWidthAry(2) = 250
      End With
    End Sub
    '==再帰クローン処理 Cloneメソッドから呼び出される関数
    ''' <summary>クローンを作成する</summary>
    ''' <returns>作成したクローン</returns>
    Protected Overrides Function pCreateClone() As Mdl.CBaseElm
      Return GetNewRec()
    End Function
    '==新規レコードの処理
    Friend Shared Function GetNewRec() As Mdl.CBaseElm
      Return New CActionMultiCondProcBase
    End Function
  End Class
End Namespace
