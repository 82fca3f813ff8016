' Keeps an ordered, keyed collection of CNode records for one model table, giving each new record
' an Id made of the Id prefix and a four-digit sequence. It tracks the highest sequence issued or
' read back, so later generated Ids start above any loaded or imported one. Records are read from
' and written to an XML file named by XmlFileNm, or taken from a child node of a larger tree
' chosen by TblNm or by a partial name. Add, remove and move operations go through the base list
' and then inform the owning controller, the shared project and the affected records, so MyCtrl
' must be assigned before any of them runs. Commit marks the list updated and raises DtUpdate, and
' NotifyListUpdate raises ListUpdate before committing. A successful save or ClearUpdateFlg clears
' the flags again.
Imports Models.Com
Imports Models.CodeGen
Imports Models.Mdl.Ext
Imports Util

Namespace Mdl
'レコードモデルの基本クラス
Public Class CNodeList
    Inherits CBaseList
    Implements IRecAcsCom
    'ログ出力用
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Com.Record.Acs")

    Private m_eMdlCategory As CCtlr.EMdlCategory
    Protected m_sXmlFileNm As String = ""     '設計書XMLファイル名
    ''' <summary>
    ''' Highest sequence either issued by pGetNewKey or read back from a numeric Id in pInitId;
    ''' DeleteRec and ResetKey set it to 0 so numbering restarts at 0001.
    ''' </summary>
    Protected m_iMaxIdSeq As Integer = 0      'IDシーケンス最大値
    ''' <summary>
    ''' Prefix of generated Ids; IconImageKey also returns it.
    ''' </summary>
    Protected m_sIdPrefix As String = ""         '要素Idプレフィックス
    Protected m_sNmPrefix As String = ""         '要素名称プレフィックス
    '2011/4/22 途中追加始
    Protected m_sTblNm As String = "" '子ノード名
    '2011/4/22 途中追加終

    '2012/01/19 Add Start 
    Private m_imgIconImage As Icon      'アイコン画像
    ''' <summary>
    ''' Owning controller; Commit, the notification methods, removals and moves all dereference it
    ''' and its MyPrj, so it must be set before they are called.
    ''' </summary>
    Private m_oMyCtrl As CCtlr            '所属する制御クラス
    ''' <summary>
    ''' Set by Commit and cleared by a successful StoreXmlAs or by ClearUpdateFlg.
    ''' </summary>
    Private m_bUpdated As Boolean = False 'レコード群がコミット後更新されたか否かのフラグ

    ''' <summary>
    ''' Handler type for DtUpdate, which Commit raises unless the controller's DoNotNotify is set.
    ''' </summary>
    Delegate Sub DtUpdateEventHandler(ByVal v_acsRec As CNodeList)
    '要素コミット後イベント
    Public Event DtUpdate As DtUpdateEventHandler
    ''' <summary>
    ''' Handler type for ListUpdate, raised only by NotifyListUpdate.
    ''' </summary>
    Delegate Sub ListUpdateEventHandler(ByVal v_acsRec As CNodeList)
    'レコード群コミット後イベント
    Public Event ListUpdate As ListUpdateEventHandler
    '2012/01/19 Add End
    Public ReadOnly Property NmPrefix() As String
        Get
            Return m_sNmPrefix
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False; a subclass returning True makes LoadXmlFrom hand the whole root node to
    ''' the element at index 0 instead of reading it as a list of records.
    ''' </summary>
    Public Overridable ReadOnly Property HasOnlyOneElm() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Relies on an element already sitting at index 0 when LoadXmlFrom uses it.
    ''' </summary>
    Public ReadOnly Property OnlyOneElm() As CNode
        Get
            Return GetElm(0)
        End Get
    End Property

    '2011/4/22 データ名称と対応付けるフィールドを追加
    Public Property TblNm() As String
        Get
            Return m_sTblNm
        End Get
        Set(value As String)
            m_sTblNm = value
        End Set
    End Property

    Public ReadOnly Property MaxSeq() As Integer
        Get
            Return m_iMaxIdSeq
        End Get
    End Property
    '設計書XMLファイル名
    '2012/05/08 Upd Start 
    Public Property XmlFileNm() As String
        Get
            Return m_sXmlFileNm
        End Get
        Set(value As String)
            m_sXmlFileNm = value
        End Set
    End Property
    '2012/05/08 Upd End
    Public ReadOnly Property IsElm() As Boolean Implements IRecAcsCom.IsElm
        Get
            Return False
        End Get
    End Property

    '2012/01/19 Add Start 
    Public Property IconImage() As Icon
        Get
            Return m_imgIconImage
        End Get
        Set(ByVal value As Icon)
            m_imgIconImage = value
        End Set
    End Property
    Public ReadOnly Property IconImageKey() As String
        Get
            Return m_sIdPrefix
        End Get
    End Property
    Public Property MyCtrl() As CCtlr Implements IRecAcsCom.MyCtrl
        Get
            Return m_oMyCtrl
        End Get
        Set(ByVal value As CCtlr)
            m_oMyCtrl = value
        End Set
    End Property

    Public Overridable Property Updated() As Boolean
        Get
            Return m_bUpdated
        End Get
        Set(ByVal value As Boolean)
            m_bUpdated = value
        End Set
    End Property
    ''' <summary>
    ''' Built from the name prefix and the current maximum sequence, so with prefix Tbl and a
    ''' maximum of 3 the record is named Tbl_3; the description starts as a copy of the name.
    ''' </summary>
    Public Sub InitNm(ByVal v_recData As CNode)
        v_recData.Nm = m_sNmPrefix & "_" & m_iMaxIdSeq
        v_recData.Dscn = v_recData.Nm
    End Sub

    Public Overridable Function CanCreateNewRec() As Boolean
        Return True
    End Function

    '要素追加
    Public Overrides Sub AddRec(ByVal v_mdlData As CBaseElm)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
        Dim recData As CNode = v_mdlData
        'Id採番
        pInitId(recData)
        '要素うぃページ内リストに追加
        If recData.Id.Length > 0 Then
            ' pInitId has just filled any empty Id, so the Id normally becomes the record's key in
            ' the base list; the unkeyed base add is only used if the Id is still empty.
            AddRec(recData, recData.Id)
        Else
            MyBase.AddRec(recData)
        End If
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub
    Public Overrides Sub AddRecTo(ByVal v_mdlData As CBaseElm, ByVal v_iIdx As Integer)
        ' Same Id assignment and keying as AddRec, but the record is inserted at v_iIdx.
        Dim recData As CNode = v_mdlData
        'Id採番
        pInitId(recData)
        '要素うぃページ内リストに追加
        If recData.Id.Length > 0 Then
            AddRecTo(recData, recData.Id, v_iIdx)
        Else
            AddRecTo(recData, v_iIdx)
        End If
    End Sub
    Public Overrides Function RemoveRec(ByVal v_mdlData As CBaseElm) As CBaseElm
        ' Returns the argument rather than the base result, after pRemoveRecOprt has notified the
        ' shared project and the record and then committed.
        MyBase.RemoveRec(v_mdlData)
        pRemoveRecOprt(v_mdlData)
        Return v_mdlData
    End Function
    Public Overrides Function RemoveRec(ByVal v_iIdx As Integer) As CBaseElm
        ' Takes the removed record from the base list, then runs the same notification and Commit
        ' as the other overloads.
        Dim recData As CNode = MyBase.RemoveRec(v_iIdx)
        '要素削除共通処理
        pRemoveRecOprt(recData)
        Return recData
    End Function

    Public Overrides Function RemoveRec(ByVal v_sKey As String) As CBaseElm
        Dim recData As CNode = MyBase.RemoveRec(v_sKey)
        pRemoveRecOprt(recData)
        Return recData
    End Function

    'レコードコレクションを追加する(要素の取り込みで使用)
    Public Function AddImportedList(ByVal v_acsMdlList As CBaseList) As Boolean
        ' Becomes True only once a record has been added, so an empty source list returns False
        ' and never commits.
        Dim bCommit As Boolean = False
        With v_acsMdlList
            For idx As Integer = 0 To .Count - 1
                '要素取得
                Dim recData As CNode = .GetElm(idx)
                ' Clears the key the record had in its source list before it is added here.
                recData.Key = ""
                ' When ChkNmDup reports False for the name, SetCopyNm renames the record before it
                ' is added.
                If Not ChkNmDup(recData.Nm) Then
                    SetCopyNm(recData)
                End If
                '要素を追加する
                AddRec(recData)
                recData.CorrectImportInfo()
                bCommit = True
            Next
        End With
        If bCommit Then
            ' A single Commit covers the whole batch rather than one per record.
            Commit()
            Return True
        End If
        Return False
    End Function
    Public Overrides Sub DeleteRec()
        MyBase.DeleteRec()
        ' Restarts numbering, so the next generated Id ends in 0001.
        m_iMaxIdSeq = 0
    End Sub
    '更新日時をセット
    Public Sub SetUpdateTime(ByVal v_sUpdateTime As String)
        For idx As Integer = 0 To Count - 1
            CType(GetElm(idx), CNode).UpdateTime = v_sUpdateTime
        Next
    End Sub
    '2011/4/25 CheckedOutかつ占有者が自分の場合のみ更新

    Public Sub SetUpdateTimeToCheckedOutData(ByVal v_sUpdateTime As String)
        For idx As Integer = 0 To Count - 1
            Dim oRec As CNode = GetElm(idx)
            ' Only records flagged by CheckOutMyAp get the new time; the others keep theirs.
            If oRec.CheckOutMyAp Then
                oRec.UpdateTime = v_sUpdateTime
            End If
        Next
    End Sub
    'Check_Out状態のデータがあるかチェック
    Public Function HasCheckedOutData() As Boolean
        ' Stops at the first record flagged by CheckOutMyAp; an empty list returns False.
        For idx As Integer = 0 To Count - 1
            Dim oRec As CNode = GetElm(idx)
            If oRec.CheckOutMyAp Then
                Return True
            End If
        Next
        Return False
    End Function

    '同名矩形を置換する
    '戻り値矩形に置き換わった個所の数
    Public Function ReplaceAndGetMdl(ByVal v_sSearch As String, ByVal v_sReplace As String, ByVal v_acsReplacedList As CNodeList) As Integer
        Dim iReplaceCount As Integer = 0
        For i As Integer = 0 To Count - 1
            Dim oRec As CNode = GetElm(i)
            ' ReplaceMdlInfo returns the number of places changed in one record. Records with any
            ' change go into v_acsReplacedList through its key check, and the counts are summed.
            ' For example, two records with 2 and 1 changes return 3 and add two records.
            Dim iReplace As Integer = oRec.ReplaceMdlInfo(v_sSearch, v_sReplace)
            If iReplace > 0 Then
                v_acsReplacedList.AddRecWithKeychk(oRec)
                iReplaceCount += iReplace
            End If
        Next
        Return iReplaceCount
    End Function

    'データをXMLファイルから生成する(起動時の呼び出し)
    Public Sub LoadXmlFromDir(ByVal v_sXmlDir As String)
        ' The directory and XmlFileNm are joined with a forward slash.
        LoadXmlFrom(v_sXmlDir & "/" & m_sXmlFileNm)
    End Sub

    '指定ディレクトリからXMLを読み込む
    Public Sub LoadXmlFrom(ByVal v_sXmlPath As String)
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
        Dim oXml As New Util.CXml
        Dim oRoot As CXml.NodeTree = oXml.LoadData(v_sXmlPath)
        '2010/11/19 CXmlライブラリの仕様変更によりrootノードは常に返される用になった。
        If oRoot.ChildNodes.Count > 0 Then
            ' A root without children leaves the list as it was. Otherwise, a single-element list
            ' loads the root into its first element, and any other list reads its records from the
            ' root.
            If HasOnlyOneElm Then
                OnlyOneElm.GetInfoByNode(oRoot)
            Else
                GetInfoByNode(oRoot)
            End If
        End If
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    'データをXMLファイルから生成し、データに追加する(input モデル)
    Public Sub AddFromXml(ByVal v_sXmlPath As String)
        Dim oXml As New Util.CXml
        Dim oRoot As CXml.NodeTree = oXml.LoadData(v_sXmlPath)
        ' Unlike LoadXmlFrom, the root goes straight to AddInfoByNode without checking it for
        ' children, and existing records are not cleared.
        AddInfoByNode(oRoot)
    End Sub

    'データをXMLファイル出力する
    Public Function StoreXmlToDir(ByVal v_sXmlDir As String) As Boolean
        Return StoreXmlAs(v_sXmlDir & "/" & m_sXmlFileNm)
    End Function

    Public Function StoreXmlAs(ByVal v_sXmlPath As String) As Boolean
        'XMLオブジェクトを生成する
        Dim oXml As New Util.CXml
        ' MakeNodeTree is overridable, so a subclass decides which tree is written.
        oXml.RootNode = MakeNodeTree
        '出力に失敗した場合は
        'ファイル書き込みに失敗しました。ファイル名
        If oXml.StoreDataAs(v_sXmlPath) = False Then
            ' On a write failure the error is shown and False is returned, leaving the updated
            ' flag as it was.
            Util.CMsgMgr.ViewErr(CComMsgRes.FAILED_TO_WRITE, CWordRes.Inst.MODEL_DATA, v_sXmlPath, "")
            Return False
        End If
        'データ変更フラグを初期化
        m_bUpdated = False
        Return True
    End Function

    'Xmlデータを作成する
    Public Overridable Function MakeNodeTree() As CXml.NodeTree
        ' TblNm names the produced tree, the same name that LoadFromChildTree and pChkXmlValid
        ' look up.
        Return MakeXmlNode(TblNm)
    End Function

    Public Overrides Function MakeXmlNode(v_TblNm As String) As CXml.NodeTree Implements IRecAcsCom.MakeXmlNode
        Return MyBase.MakeXmlNode(v_TblNm)
    End Function

    Public Sub LoadFromChildTree(ByVal v_ndRootNode As CXml.NodeTree)
        ' Existing records are cleared first, so the list then holds only what the child named
        ' TblNm contains.
        ClearRec()
        GetInfoByNode(v_ndRootNode.GetChild(Me.TblNm))
    End Sub

    Public Sub LoadFromChildTreeTmp(ByVal v_ndRootNode As CXml.NodeTree, ByVal v_sPartialKey As String)
        ClearRec()
        ''2012/1/16 Update 共有対象テーブルならprj.xmlから読み込み start
        Dim rootNodeChild As CXml.NodeTree = v_ndRootNode.GetChildByPartialNm(v_sPartialKey)
        GetInfoByNode(rootNodeChild)
        ''2012/1/16 Update 共有対象テーブルならprj.xmlから読み込み end
    End Sub
    '直後のレコードと入れ替える
    Public Overrides Sub MoveRecNext(ByVal v_mdlData As CBaseElm)
        Dim recData As CNode = v_mdlData
        ' The neighbour is captured before the base swap, because afterwards GetRecNext would
        ' return a different record. Both swapped records are notified, and the neighbour is
        ' skipped when the record was already last.
        Dim recNext As CNode = GetRecNext(v_mdlData)
        MyBase.MoveRecNext(v_mdlData)
        recData.NotifyOrderChanged()
        If Not IsNothing(recNext) Then
            recNext.NotifyOrderChanged()
        End If
    End Sub

    '直前のレコードと入れ替える
    Public Overrides Sub MoveRecPrev(ByVal v_mdlData As CBaseElm)
        Dim recData As CNode = v_mdlData
        ' Same order as MoveRecNext: the previous record is captured before the swap and skipped
        ' when the record was already first.
        Dim recPrev As CNode = GetRecPrev(v_mdlData)
        MyBase.MoveRecPrev(v_mdlData)
        recData.NotifyOrderChanged()
        If Not IsNothing(recPrev) Then
            recPrev.NotifyOrderChanged()
        End If
    End Sub

    '同じ親を持つ要素からなるコレクション内の要素を
    '一括して（紐付きを維持したまま）上下に移動させる
    'v_bNext=1:下へ, あるいは、0:上へ 移動, v_acsMoveRecs=移動するレコードの集合
    Public Overrides Function MoveRecs(ByVal v_bNext As Boolean, ByVal v_acsMoveRecs As CBaseList) As Boolean
        '共有モード時はバッファ時間内の処理を一括処理とする。
        Dim prj As CPrjInfo = MyCtrl.MyPrj
        ' In a shared project, the base move is bracketed by BeginUpdateOprt and EndUpdateOprt so
        ' its updates are handled as one batch.
        If prj.IsSharedPrj Then prj.BeginUpdateOprt()
        Dim ret As Boolean = MyBase.MoveRecs(v_bNext, v_acsMoveRecs)
        If prj.IsSharedPrj Then prj.EndUpdateOprt()
        Return ret
    End Function

    '一番下(v_bNext = True)または、一番上(False)に一括移動する
    Public Overrides Function MoveRecsToEnd(ByVal v_bNext As Boolean, ByVal v_acsMoveRecs As CBaseList) As Boolean
        ' Works out, before the move, the index range whose records get NotifyOrderChanged. Moving
        ' down, it runs from the record after the last moved one to the end; moving up, from index
        ' 0 to the record before it. With 6 records and the last moved one at index 3, moving down
        ' gives 4 to 5.
        Dim idxStart As Integer = 0             '並び変え開始位置
        Dim idxEnd As Integer = Count - 1       '並び変え終了位置

        '移動先の最後要素を求める
        If v_bNext Then
            Dim nextElm As CNode = GetRecNext(v_acsMoveRecs.GetLastElm)
            ' With no neighbour in that direction, False is returned without calling the base
            ' move.
            If IsNothing(nextElm) Then Return False
            idxStart = GetIdx(nextElm)
        Else
            Dim prevElm As CNode = GetRecPrev(v_acsMoveRecs.GetLastElm)
            If IsNothing(prevElm) Then Return False
            idxEnd = GetIdx(prevElm)
        End If

        '移動処理実施
        Dim ret As Boolean = MyBase.MoveRecsToEnd(v_bNext, v_acsMoveRecs)

        '共有シートを編集中の場合、影響を受けた全要素に更新時刻をつける
        '2012/3/29 更新時刻の変更もコミットされるケースがあるため
        Dim prj As CPrjInfo = MyCtrl.MyPrj
        ' Order notifications are sent only in a shared project, inside one
        ' BeginUpdateOprt/EndUpdateOprt bracket, using the indices computed before the move.
        If prj.IsSharedPrj Then
            prj.BeginUpdateOprt()
            For idx As Integer = idxStart To idxEnd
                CType(GetElm(idx), CNode).NotifyOrderChanged()
            Next
            prj.EndUpdateOprt()
        End If
        Return ret
    End Function

    '2012/02/09 Add Start
    'Gen用チェック
    Public Function ChkForGen(v_oChkCtrl As Models.CodeGen.CChk) As Boolean

        Dim bRet As Boolean = True
        ' Every record's ChkForGen runs even after one fails; the result is False if any fails and
        ' True for an empty list.
        For idx As Integer = 0 To Count - 1
            If CType(GetElm(idx), CNode).ChkForGen(v_oChkCtrl) = False Then
                bRet = False
            End If
        Next

        Return bRet
    End Function

    '2012/02/09 Add End

    '2012/1/27 Add 親ツリーノードを再読込する前にキーをクリア
    Friend Overrides Sub ResetKey()
        ' The sequence is reset before the base clears keys, so keys issued afterwards start again
        ' at 0001.
        m_iMaxIdSeq = 0
        MyBase.ResetKey()
    End Sub


    '2012/01/19 Add Start 
    '要素コミット時の更新通知
    Friend Sub ElmUpdated(ByVal v_recData As CNode)
        ' Nothing is forwarded to the controller while its DoNotNotify is set.
        If MyCtrl.DoNotNotify Then Return
        MyCtrl.ElmUpdated(v_recData)
    End Sub

    Protected Overrides Function pGetNewKey() As String
        ' Increments before formatting, so the first key after a reset ends in 0001.
        m_iMaxIdSeq += 1
        Return pFormatIdSeq(m_iMaxIdSeq)
    End Function
    Public Function ChkXmlValid(ByVal v_sXmlPath As String) As Boolean
        Dim oXmlDoc As New CXml
        Return pChkXmlValid(oXmlDoc.LoadData(v_sXmlPath))
    End Function

    Protected Overridable Function pChkXmlValid(ByVal v_ndRoot As CXml.NodeTree) As Boolean
        ' A file counts as valid only when its root has a child named TblNm.
        If IsNothing(v_ndRoot.GetChild(TblNm)) Then
            Return False
        End If
        Return True
    End Function

    '更新関数。適宜Override
    Public Overridable Sub Commit()
        ' While the controller is loading, Commit does nothing, leaving the updated flag
        ' unchanged.
        If MyCtrl.Loding Then Return
        '親制御クラスに更新通知
        MyCtrl.MdlAcsUpdated(Me)
        '更新完了フラグをたてる
        m_bUpdated = True

        ' The controller is told and the flag is set even when DoNotNotify is on; only the
        ' DtUpdate event is suppressed.
        If MyCtrl.DoNotNotify Then Return
        RaiseEvent DtUpdate(Me)
    End Sub

    '更新フラグリセット関数
    Public Sub ClearUpdateFlg()
        'レコード更新フラグをクリアする
        For idx = 0 To Count - 1
            Dim eData As CNode = GetElm(idx)
            ' Record flags are cleared first, then the list flag through the overridable Updated
            ' property.
            If eData.Updated Then
                eData.Updated = False
            End If
        Next
        '上記データ変更フラグ
        If Updated Then
            Updated = False
        End If
    End Sub

    Public Sub NotifyListUpdate()
        ' Returning here also skips Commit, so with DoNotNotify set neither the event nor the
        ' controller notification happens.
        If MyCtrl.DoNotNotify Then Return
        RaiseEvent ListUpdate(Me)
        'リストイベント発行ということは何らかのコミットが行われたので
        '同時に更新処理を呼ぶ。
        Commit()
    End Sub

    'ロールバック処理(未実装)
    Public Sub Rollback()

    End Sub

    '2012/01/19 Add End

    'アクセス制御コンポーネントをリユースするため抽象メソッドだったものを
    '全実装クラスで実装する


    '2012/05/11 リファクタリング  ===============================================
    Protected ReadOnly Property IdPrefix() As String
        Get
            Return m_sIdPrefix
        End Get
    End Property

    Protected Function pFormatIdSeq(ByVal v_iSeq As Integer) As String
        ' Right keeps the last four characters of the zero-padded number. For example, 7 gives the
        ' prefix plus 0007, 123 gives 0123, and 12345 gives 2345.
        Return IdPrefix & Right("0000" & v_iSeq, 4)
    End Function

    ''' <summary>
    ''' Overridable default that allows creation; subclasses may return False.
    ''' </summary>
    Protected Overridable Function pCanCreateNewRecByBE() As Boolean
        Return True
    End Function


    Public Sub AddRelInfo(v_oCtrl As Mdl.CCtlr) Implements IRecAcsCom.AddRelInfo
        For idx As Integer = 0 To Count - 1
            ' Forwards the controller to each record's own AddRelInfo.
            CType(GetElm(idx), CNode).AddRelInfo(v_oCtrl)
        Next

    End Sub
    '要素削除共通処理
    Private Sub pRemoveRecOprt(ByVal v_recData As CNode)
        Dim prj As CPrjInfo = MyCtrl.MyPrj
        ' The shared project hears of the removal even when DoNotNotify is set; only the record's
        ' own removal notice is suppressed, and Commit is called in every case.
        If prj.IsSharedPrj Then prj.ElmUpdated(v_recData)
        If Not MyCtrl.DoNotNotify Then
            v_recData.NotifyElmRemove(Me)
        End If
        Commit()
    End Sub
    'プライベート処理
    'Id採番処理
    Private Sub pInitId(ByVal v_recData As CNode)
        ' An empty Id gets the next generated key, which also advances the maximum sequence.
        If v_recData.Id.Length = 0 Then
            v_recData.Id = pGetNewKey()
        Else
            ' Reads the Id from its fourth character on, so a stored Id such as ABC0012 yields 12
            ' and lifts the maximum sequence to at least 12, keeping later generated Ids above it.
            ' A non-numeric remainder leaves the maximum unchanged.
            Dim sIdnum As String = Mid(v_recData.Id, 4)
            If CCommon.IsNum(sIdnum) Then
                Dim iIdNum As Integer = CInt(sIdnum)
                m_iMaxIdSeq = Math.Max(m_iMaxIdSeq, iIdNum)
            Else
                'Id項目をロードした際に値が不正だった場合は何もしない
            End If
        End If
    End Sub
End Class
End Namespace
