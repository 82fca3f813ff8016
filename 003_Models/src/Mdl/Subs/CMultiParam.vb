' Models one parameter whose value stands for a combination of several register parameters: each
' CMultiParam holds a list of ParamInfo entries (register base plus parameter), a pattern table
' and a default value. GetConfVal reads each linked parameter's current setting and looks for a
' pattern row whose columns from 1 onward match those settings in order, returning that row's
' column 0 or else the default. CMultiParamList passes checks and updates on to each element,
' UpdateParam drops entries whose parameter is gone while keeping the table columns aligned, and
' the XML and copy methods carry the default, the entries and the table together.
Imports Util

Namespace Mdl.Subs

    ''' <remarks>
    ''' 1つのパラメータから複数の信号線や端子の値を指定するときに
    ''' 使用されます。
    ''' </remarks>
    Public Class CMultiParamList
        Inherits CSubElmList

#Region "データクラス実装"
        ''' <summary>
        ''' レジスタベースへのリンクあり？
        ''' </summary>
        ''' <param name="v_recRegBase">レジスタベース?</param>
        ''' <returns>判定結果</returns>
        Public Function HasRegBaseLink(ByVal v_recRegBase As CNode) As Boolean
            Dim iParamListIdx As Integer

            ' True as soon as any element's ParamList refers to v_recRegBase; an empty list gives
            ' False.
            For iParamListIdx = 0 To Count - 1
                If CType(GetElm(iParamListIdx), CMultiParam).ParamList _
                    .HasRegBaseLink(v_recRegBase) = True Then

                    Return True
                End If
            Next iParamListIdx

            Return False
        End Function
        ''' <summary>
        ''' 指定されたレジスタパラメータにリンクを持つ？
        ''' </summary>
        ''' <returns>判定結果</returns>
        Public Function HasRegBaseLink(ByVal v_recRegParam As CSubParamInf) As Boolean
            Dim iParamListIdx As Integer

            ' Same scan as the CNode overload, but it matches the parameter object itself instead
            ' of its register base.
            For iParamListIdx = 0 To Count - 1
                If CType(GetElm(iParamListIdx), CMultiParam).ParamList _
                    .HasRegBaseLink(v_recRegParam) = True Then

                    Return True
                End If
            Next iParamListIdx
            Return False
        End Function
        ''' <summary>
        ''' パラメータリンクを更新します。
        ''' </summary>
        ''' <param name="v_recDt">更新パラメータベース</param>
        ''' <returns>更新成否</returns>
        Public Function UpdateParam(ByVal v_recDt As CNode) As Boolean
            UpdateParam = False
            ' Every element is updated even after one reports success, so the loop never stops
            ' early; the result is True when at least one element was linked to v_recDt.
            For iMltIdx As Integer = 0 To Count - 1
                If CType(GetElm(iMltIdx), CMultiParam).UpdateParam(v_recDt) = True Then
                    UpdateParam = True
                End If
            Next iMltIdx
        End Function
        ''' <summary>
        ''' レジスタベースリンクを設定する
        ''' </summary>
        ''' <param name="v_recRegBase">レジスタベース</param>
        Public Sub SetDataLink(ByVal v_recRegBase As CNode)
            For iMltIdx As Integer = 0 To Count - 1
                ' Each element forwards the register base to its ParamInfo entries.
                CType(GetElm(iMltIdx), CMultiParam).SetDataLinkByPfMain(v_recRegBase)
            Next iMltIdx
        End Sub
#End Region

#Region "XMLデータ操作実装"
        ''' <summary>
        ''' 要素生成処理
        ''' </summary>
        ''' <returns>生成された要素</returns>
        Protected Overrides Function pGetNewRec() As CBaseElm
            ' Lets the base list create CMultiParam elements through the Friend factory, since the
            ' CMultiParam constructor is Private.
            Return CMultiParam.GetNewRec()
        End Function
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            MyBase.New()
            'レジスタのセット用パラメータ作成ナンバリングプリフィックス
            m_sNmPrefix = "REG"
        End Sub
#End Region

    End Class
    ''' <summary>
    ''' 複数の信号線や色を一つのパラメータで指定するためのクラス一要素
    ''' </summary>
    Public Class CMultiParam
        Inherits CSubElm

#Region "データクラス実装"

        ''' <summary>ロガー</summary>
        Private m_oLogger As CLogMgr.Logger

#Region "メンバ変数"

        ''' <summary>パラメータデフォルト値</summary>
        Private m_sDefVal As String
        ''' <summary>指定値一覧</summary>
        Private m_acsParamList As ParamInfoAcs
        ''' <summary>複数指定パタンテーブル</summary>
        Private m_tblPttrn As CStrTbl
#End Region

#Region "プロパティ"
        ''' <summary>
        ''' パラメータデフォルト値
        ''' </summary>
        Public Property DefVal() As String
            Get
                Return m_sDefVal
            End Get
            Set(ByVal value As String)
                m_sDefVal = value
            End Set
        End Property
        ''' <summary>
        ''' 指定値一覧
        ''' </summary>
        Public ReadOnly Property ParamList() As ParamInfoAcs
            Get
                Return m_acsParamList
            End Get
        End Property
        ''' <summary>
        ''' 複数指定パタンテーブル
        ''' </summary>
        Public ReadOnly Property PttrnTbl() As CStrTbl
            Get
                Return m_tblPttrn
            End Get
        End Property
        ''' <summary>
        ''' 指定パターン数
        ''' </summary>
        Public ReadOnly Property RegPttrnCnt() As Integer
            Get
                ' Number of pattern rows, each of which lists one combined value in column 0.
                Return m_tblPttrn.RowCnt
            End Get
        End Property
#End Region

#Region "機能"
        ''' <summary>
        ''' 指定パタン取得
        ''' </summary>
        ''' <returns>指定パタン(文字列配列)</returns>
        Public Function MakeValPtrn() As String()

            ' Column 0 of the pattern table holds each row's combined value, so this returns the
            ' selectable values in row order.
            Return m_tblPttrn.MakeClmStrAry(0)
        End Function
        ''' <summary>
        ''' 実際の設定値を取得する
        ''' </summary>
        ''' <returns>設定値文字列</returns>
        ''' <remarks>
        ''' <para>本クラスの要素に複数の設定値を合わせており,これ一つで複数
        ''' の信号線の値を設定する。</para>
        ''' </remarks>
        Public Function GetConfVal() As String

            Dim recParamLst As ParamInfoAcs
            recParamLst = Me.m_acsParamList
            ' One slot per ParamInfo entry; with no entries the upper bound is -1 and the array is
            ' empty.
            Dim sValAry(recParamLst.Count - 1) As String
            Dim iParamIdx As Integer
            For iParamIdx = 0 To recParamLst.Count - 1
                Dim recRegBase As CNode = recParamLst.GetParamInfo(iParamIdx).RegBase
                ' Each entry's value is its register base's setting of that parameter.
                sValAry(iParamIdx) = recRegBase.Effector(recParamLst.GetParam(iParamIdx))
            Next

            'パターンテーブルを調べる
            Dim iPttrnIdx As Integer
            With m_tblPttrn
                For iPttrnIdx = 0 To .RowCnt - 1
                    Dim bEqueled As Boolean = True
                    Dim iClmIdx As Integer
                    ' Column 0 is the row's own value and columns from 1 onward line up with
                    ' entries from 0 onward, hence iClmIdx - 1; e.g. entries reading "1" and "0"
                    ' match a row ("A","1","0") and return "A", and the first matching row wins.
                    For iClmIdx = 1 To .ClmCnt - 1
                        If .Val(iPttrnIdx, iClmIdx) <> sValAry(iClmIdx - 1) Then
                            bEqueled = False
                            Exit For
                        End If
                    Next
                    ' A row counts only when every compared column matched; if no row matches,
                    ' including when the table has no rows, the method falls through to DefVal.
                    If bEqueled = True Then
                        GetConfVal = .Val(iPttrnIdx, 0)
                        Exit Function
                    End If
                Next
            End With
            'デフォルト値を返す
            Return m_sDefVal
        End Function
        ''' <summary>
        ''' パラメータを参照更新します。
        ''' </summary>
        ''' <param name="v_recDt">更新レジスタベース</param>
        ''' <returns>True:更新成功 False:更新失敗</returns>
        Public Function UpdateParam(ByVal v_recDt As CNode) As Boolean

            Dim recUpdtDt As CNode = v_recDt
            Dim recParamInfo As CMultiParam.ParamInfo
            Dim bDtIsLink As Boolean = False
            Dim iRcdIdx As Integer
            With Me.m_acsParamList
                'パラメータがレジスタを指していなければ抜ける
                For iRcdIdx = 0 To .Count - 1
                    ' The first pass only decides whether any entry's register base equals
                    ' v_recDt; if none does, nothing changes and False is returned.
                    recParamInfo = .GetElm(iRcdIdx)
                    If recUpdtDt.Equals(recParamInfo.RegBase) = True Then
                        bDtIsLink = True
                    End If
                Next iRcdIdx
                If bDtIsLink = False Then Return False

                'データ要素が削除されていればリンクを消す
                iRcdIdx = 0
                ' An entry whose Param is Nothing is removed together with pattern column iRcdIdx
                ' + 1, which keeps the column-to-entry offset GetConfVal relies on; the index
                ' advances only when nothing was removed.
                Do While iRcdIdx < .Count
                    recParamInfo = .GetElm(iRcdIdx)
                    If IsNothing(recParamInfo.Param) = True Then
                        .RemoveRec(CType(recParamInfo, CBaseElm))
                        Me.PttrnTbl.RemoveClm(iRcdIdx + 1)
                    Else
                        iRcdIdx += 1
                    End If
                Loop
            End With
            If bDtIsLink = True Then
                'データリンクなら自分自身を更新
                Dim recCloneLink As CBaseElm = Me.CloneLink
                ' If the clone link is open in an edit form, the user is warned, the form is
                ' closed through CloseWithoutChk and reopened with the same SubInfo, so it shows
                ' the pruned entries.
                If IsNothing(recCloneLink) = False AndAlso _
                    recCloneLink.IsEditing = True Then

                    CMsgMgr.ViewWarn(CComMsgRes.RE_DISPLAY, "", "", "")
                    Dim oSubInfo As Object = recCloneLink.EditingForm.SubInfo
                    recCloneLink.EditingForm.CloseWithoutChk()
                    recCloneLink.ViewEditForm(oSubInfo)
                End If
            End If
            ' True means this element was linked to v_recDt, whether or not any entry was removed.
            Return True
        End Function
        ''' <summary>
        ''' 指定文につけられている名前を取得
        ''' </summary>
        ''' <param name="v_sSearch">検索文字列</param>
        ''' <param name="v_lstInfoList">結果情報一覧リスト</param>
        ''' <param name="v_mdlViewData">表示するデータ(PF-Mainと過程)</param>
        ''' <returns>ヒット数</returns>
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String _
                                                     , ByVal v_lstInfoList As CComMdlViewInfoList _
                                                     , ByVal v_mdlViewData As CBaseElm) As Integer

            MakeSearchInfoList = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            Dim recParamLinkList As CMultiParam.ParamInfoAcs = Me.m_acsParamList
            Dim iLinkInfoIdx As Integer
            With recParamLinkList
                For iLinkInfoIdx = 0 To .Count - 1
                    Dim recLinkInfo As CMultiParam.ParamInfo = .GetElm(iLinkInfoIdx)
                    ' Adds to the base hit count the hits from searching each entry's register
                    ' base, so a register base shared by several entries is searched once per
                    ' entry.
                    MakeSearchInfoList += recLinkInfo.RegBase.MakeSearchInfoList _
                                            (v_sSearch, v_lstInfoList, v_mdlViewData)
                Next iLinkInfoIdx
            End With
        End Function
#End Region

#End Region

#Region "モデルインタフェース実装"
        ''' <summary>
        ''' 編集フォーム生成
        ''' </summary>
        ''' <returns>生成された編集フォーム</returns>
        Public Overrides Function CreateEditForm() As FBaseEdit

            Return Nothing
        End Function
#End Region

#Region "XMLデータ操作実装"
        ''' <summary>
        ''' Xmlデータより属性生成
        ''' </summary>
        ''' <param name="v_ndGroup">Xmlノード</param>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.SetInfoToNode(v_ndGroup)
            ' Writes the default value, the entry list under PARAM_LIST, and each pattern row as
            ' one string joined with CSubParamInf.DELIMITER under PARAM_SET_PTTRN; GetInfoByNode
            ' reads the same names back, so both must change together.
            With v_ndGroup
                'デフォルト値
                CType(v_ndGroup, CXml.NodeTree).AddData("DEF_VAL", Me.m_sDefVal)
                'パラメータリスト
                .AddChild(Me.m_acsParamList.MakeXmlNode("PARAM_LIST"))
                'パターンテーブル
                Dim asTmp() As String = m_tblPttrn.MakeStrAry(CSubParamInf.DELIMITER)
                CType(v_ndGroup, CXml.NodeTree).AddStrAryAsNodeAry(asTmp, "PARAM_SET_PTTRN")
            End With
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        ''' <summary>
        ''' Xmlデータより属性取得
        ''' </summary>
        ''' <param name="v_ndGroup">Xmlノード</param>
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)

            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)
            MyBase.GetInfoByNode(v_ndGroup)
            ' Reads back what SetInfoToNode wrote: the entry list is filled into the existing
            ' m_acsParamList, and the table is rebuilt from the delimited rows with the same
            ' delimiter.
            With v_ndGroup
                'デフォルト値
                Me.m_sDefVal = .GetChildVal("DEF_VAL")
                'パラメータリスト
                Me.m_acsParamList.GetInfoByNode(CType(.GetChild("PARAM_LIST"), CXml.NodeTree))
                'パターンテーブル
                Dim vTmp As String() = .GetStrAryFromNodeAry("PARAM_SET_PTTRN")
                Me.m_tblPttrn.SetFromStrAry(vTmp, CSubParamInf.DELIMITER)
            End With
            m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)
        End Sub
        ''' <summary>
        ''' 所属モデルの設定
        ''' </summary>
        Public Overrides Sub SetMdlLink()

            'Do Nothing
        End Sub
        ''' <summary>
        ''' 依存モデルの設定
        ''' </summary>
        ''' <param name="v_recPfMain">PF-MAIN</param>
        Public Sub SetDataLinkByPfMain(ByVal v_recPfMain As CNode)
            ' Only forwards to the entry list, where each ParamInfo handles its own link.
            Me.m_acsParamList.SetDataLink(v_recPfMain)
        End Sub
#End Region

#Region "属性操作実装"
        ''' <summary>
        ''' コピー
        ''' </summary>
        ''' <param name="v_mdlData">コピー先オブジェクト</param>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)

            MyBase.Copy(v_mdlData)
            ' The default is assigned straight into the target, while the entry list and pattern
            ' table each copy themselves into the target's; the entry list copy also takes
            ' ReverseCopyFlg.
            With CType(v_mdlData, CMultiParam)
                .m_sDefVal = Me.m_sDefVal
                'パラメータリスト
                Me.m_acsParamList.Copy(CType(.m_acsParamList, CBaseList), Me.ReverseCopyFlg)
                'パターンテーブル
                Me.m_tblPttrn.Copy(.m_tblPttrn)
            End With
        End Sub
        ''' <summary>
        ''' 属性値が等しいか
        ''' </summary>
        ''' <param name="v_mdlData">比較対象オブジェクト</param>
        ''' <returns>判定結果</returns>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean

            ' Base differences are checked first; after that a change in the default value, the
            ' entries or the pattern table reports a difference, stopping at the first one found.
            HasDiff = MyBase.HasDiff(v_mdlData)
            If HasDiff = True Then
                Exit Function
            End If
            With CType(v_mdlData, CMultiParam)
                'DEF_VAL
                If .m_sDefVal <> Me.m_sDefVal Then
                    Return True
                End If
                'パラメータリスト
                If .m_acsParamList.ChkDiff(Me.m_acsParamList) = True Then
                    Return True
                End If
                'パターンテーブル
                If .m_tblPttrn.ChkEqual(Me.m_tblPttrn) = False Then
                    Return True
                End If
            End With
            Return False
        End Function
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' 新規モデル要素の生成処理
        ''' </summary>
        ''' <returns>生成された要素</returns>
        Friend Shared Shadows Function GetNewRec() As CBaseElm

            ' Friend factory used by the list's pGetNewRec and by pCreateClone, since the
            ' constructor is Private.
            Return New CMultiParam()
        End Function
        ''' <summary>
        ''' クローン生成処理
        ''' </summary>
        ''' <returns>生成されたオブジェクト</returns>
        Protected Overrides Function pCreateClone() As CBaseElm

            Return GetNewRec()
        End Function
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Private Sub New()

            MyBase.New()
            'ロガー
            m_oLogger = CMainCtrl.GetLogger("MdlAcs.Pf.Register.Inf")
            ' A new element starts with default "0", no entries and an empty pattern table, so
            ' GetConfVal returns "0" until rows are added.
            m_sDefVal = "0"
            m_acsParamList = New ParamInfoAcs()
            m_tblPttrn = New CStrTbl()
            'コンボボックス表示項目
            m_sMdlDscn = CComFrmWordRes.Inst.COMPLEX_PARAM
        End Sub
#End Region

#Region "内部クラス"
        ''' <summary>
        ''' 指定レジスタベース情報一覧(ParamInfoクラス)リスト
        ''' </summary>
        Public Class ParamInfoAcs
            Inherits CSubElmList

#Region "データクラス実装"

            ''' <summary>
            ''' 要素追加処理
            ''' </summary>
            ''' <param name="v_recParam">追加データ</param>
            Public Overloads Sub AddParam(ByVal v_recParam As CSubParamInf)

                ' The entry's register base is taken from the parameter's ParentRec, so the
                ' parameter should already be attached to its register base when added.
                Dim recInfo As ParamInfo = CType(ParamInfo.GetNewRec(), ParamInfo)
                recInfo.Param = v_recParam
                recInfo.RegBase = v_recParam.ParentRec
                AddRec(CType(recInfo, CBaseElm))
            End Sub
            ''' <summary>
            ''' 指定インデックスのパラメータデータを取得する
            ''' </summary>
            ''' <param name="v_iIdx">取得データインデックス</param>
            ''' <returns>取得されたパラメータ</returns>
            Public Overloads Function GetParam(ByVal v_iIdx As Integer) As CSubParamInf

                Return (CType(GetElm(v_iIdx), ParamInfo)).Param
            End Function
            ''' <summary>
            ''' 指定のインデックスのパラメータ情報を取得する。
            ''' </summary>
            ''' <param name="v_iIdx">取得したいパラメータ情報のインデックス</param>
            ''' <returns>取得したパラメータ情報</returns>
            Public Function GetParamInfo(ByVal v_iIdx As Integer) As CMultiParam.ParamInfo

                GetParamInfo = CType(GetElm(v_iIdx), ParamInfo)
            End Function
            ''' <summary>
            ''' レジスタベースへのリンク有り?
            ''' </summary>
            ''' <param name="v_recRegBase">レジスタベース</param>
            ''' <returns>判定結果</returns>
            Public Overloads Function HasRegBaseLink(ByVal v_recRegBase As CNode) As Boolean

                ' True at the first entry whose RegBase equals v_recRegBase; Equals is called on
                ' each entry's RegBase, so every entry is expected to have one set.
                For iIdx As Integer = 0 To Me.Count - 1
                    If (CType(GetElm(iIdx), ParamInfo)).RegBase.Equals(v_recRegBase) = True Then
                        Return True
                    End If
                Next
                Return False
            End Function
            ''' <summary>
            ''' 指定されたレジスタパラメータにリンクを持つ?
            ''' </summary>
            ''' <param name="v_recRegParam">レジスタパラメータ</param>
            ''' <returns>判定結果</returns>
            Public Overloads Function HasRegBaseLink(ByVal v_recRegParam As CSubParamInf) As Boolean

                ' True at the first entry whose Param equals v_recRegParam; as with RegBase, each
                ' entry is expected to have its Param set.
                For iIdx As Integer = 0 To Me.Count - 1
                    If (CType(GetElm(iIdx), ParamInfo)).Param.Equals(v_recRegParam) = True Then
                        Return True
                    End If
                Next
                Return False
            End Function
            ''' <summary>
            ''' データリンクセット
            ''' </summary>
            ''' <param name="v_recPfMain">PF-Main</param>
            Public Sub SetDataLink(ByVal v_recPfMain As CNode)

                ' Forwards the PF-Main to every entry in list order.
                For iPrmCnt As Integer = 0 To Me.Count - 1
                    CType(GetElm(iPrmCnt), ParamInfo).SetDataLink(v_recPfMain)
                Next iPrmCnt
            End Sub
#End Region

#Region "XMLデータ操作実装"
            ''' <summary>
            ''' XMLデータより属性生成
            ''' </summary>
            ''' <returns>生成された要素</returns>
            Protected Overrides Function pGetNewRec() As CBaseElm

                ' Makes the base list create ParamInfo entries through the Friend factory.
                pGetNewRec = ParamInfo.GetNewRec()
            End Function
#End Region

        End Class
        ''' <summary>
        ''' 指定文字列情報クラス
        ''' </summary>
        Public Class ParamInfo
            Inherits CSubElm

#Region "データクラス実装"

#Region "列挙体"
            ''' <summary>
            ''' 指定レグ区分
            ''' </summary>
            Private Enum ERegType
                ''' <summary>メイン</summary>
                MAIN
                ''' <summary>ポート</summary>
                PORT
                ''' <summary>タイマー</summary>
                TMR
                ''' <summary>割り込み</summary>
                INT
                ''' <summary>機能</summary>
                FUNC
            End Enum
#End Region

#Region "メンバ変数"

            ''' <summary>レジスタベース</summary>
            Private m_recRegBase As CNode
            ''' <summary>レジスタパラメータ</summary>
            Private m_recParam As CSubParamInf
            ''' <summary>指定レグ区分</summary>
            Private m_eRegType As ParamInfo.ERegType

#End Region

#Region "プロパティ"
            ''' <summary>
            ''' 名前
            ''' </summary>
            Public Overrides ReadOnly Property Title() As String
                Get
                    ' Joins the register base title and the parameter title with a dot, e.g.
                    ' titles "B" and "P" give "B.P"; both links must be set.
                    Return Me.m_recRegBase.Title & "." & Me.m_recParam.Title
                End Get
            End Property
            ''' <summary>レジスタベース</summary>
            Public Property RegBase() As CNode
                Get
                    Return Me.m_recRegBase
                End Get
                Set(ByVal value As CNode)
                    m_recRegBase = value
                End Set
            End Property
            ''' <summary>レジスタパラメータ</summary>
            Public Property Param() As CSubParamInf
                Get
                    Return Me.m_recParam
                End Get
                Set(ByVal value As CSubParamInf)
                    m_recParam = value
                End Set
            End Property
#End Region

#End Region

#Region "XMLデータ操作実装"
            ''' <summary>
            ''' XMLデータより属性生成
            ''' </summary>
            ''' <param name="v_ndGroup">XML-NODE</param>
            Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)

                MyBase.SetInfoToNode(v_ndGroup)
                'レジスタベース
                pSetInfoToXmlNodeAsKey(v_ndGroup, Me.m_recRegBase, "REG_BASE")
                'レジスタ区分
                With CType(v_ndGroup, CXml.NodeTree)
                    ' The register type is stored as its Integer value and cast back in
                    ' GetInfoByNode, so the order of the enum members fixes the stored numbers.
                    .AddData("REG_TYPE", CType(Me.m_eRegType, Integer))
                End With
                'レジスタパラメータ
                pSetInfoToXmlNodeAsKey(v_ndGroup, Me.m_recParam, "PARAM")
            End Sub
            ''' <summary>
            ''' XMLデータより属性取得
            ''' </summary>
            ''' <param name="v_ndGroup">XML-NODE</param>
            Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)

                ' For REG_BASE and PARAM only keys are read from XML; the RegBase and Param
                ' objects themselves are not assigned here.
                MyBase.GetInfoByNode(v_ndGroup)
                'レジスタベース
                pAddKeyFromXml(v_ndGroup, "REG_BASE")
                With v_ndGroup
                    'レジスタ区分
                    Me.m_eRegType = CType(.GetChildVal("REG_TYPE"), ParamInfo.ERegType)
                    'レジスタパラメータ
                    pAddKeyFromXml(v_ndGroup, "PARAM")
                End With
            End Sub
            ''' <summary>
            ''' 所属モデルの設定
            ''' </summary>
            Public Overrides Sub SetMdlLink()

                'Do Nothing
            End Sub
            ''' <summary>
            ''' 依存モデルのセット
            ''' </summary>
            ''' <param name="v_recPfMain">PF-Main</param>
            Public Sub SetDataLink(ByVal v_recPfMain As CNode)

                ' pGetLinkKey for the stored REG_BASE key is called only while no register base
                ' object is held.
                If IsNothing(m_recRegBase) Then
                    'データなし、データリンクセット操作
                    pGetLinkKey("REG_BASE")
                Else
                    Dim sRegBaseNo As String = m_recRegBase.Key
                End If
            End Sub
#End Region

#Region "属性操作実装"
            ''' <summary>
            ''' コピー
            ''' </summary>
            ''' <param name="v_mdlData">コピー先オブジェクト</param>
            Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)

                MyBase.Copy(v_mdlData)
                With CType(v_mdlData, ParamInfo)
                    'レジスタベース情報
                    .m_recRegBase = Me.m_recRegBase
                    'レジスタパラメータ
                    .m_recParam = Me.m_recParam
                    'レジスタ区分
                    .m_eRegType = Me.m_eRegType
                End With
            End Sub
            ''' <summary>
            ''' 編集フォーム生成
            ''' </summary>
            ''' <returns>生成された編集フォーム</returns>
            Public Overrides Function CreateEditForm() As FBaseEdit

                Return Nothing
            End Function
#End Region

#Region "コンストラクタ"
            ''' <summary>
            ''' 新規モデル要素の生成処理
            ''' </summary>
            ''' <returns>生成された要素</returns>
            Friend Shared Shadows Function GetNewRec() As CBaseElm

                ' Factory used by ParamInfoAcs.pGetNewRec and by pCreateClone, since the
                ' constructor is Private.
                Return New ParamInfo()
            End Function
            ''' <summary>
            ''' クローン生成処理
            ''' </summary>
            ''' <returns>生成されたオブジェクト</returns>
            Protected Overrides Function pCreateClone() As CBaseElm

                Return GetNewRec()
            End Function
            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            Private Sub New()

                MyBase.New()
            End Sub
#End Region

        End Class
#End Region

    End Class

End Namespace
