' Gathers the data entities a position area uses into a set of overlapping lists. These are split
' by direction (in or out), by kind (data or event), and by group and store membership. ClassifyDt
' walks the area's input and output direction lines, resolves each line to a flow and its entity,
' and files that entity into every list it qualifies for. SetLocalDt and AddLocalDt add entities
' that do not come from those lines, and SetStd and AddStd load a separate list of standard
' elements. SearchElmByStr then resolves a name against these lists in a fixed order. The lists
' only grow through these calls, so Clear must run before a rebuild, and listeners hear of changes
' only when a caller invokes NotifyDtChanged.
Imports Models.Mdl
Imports Models.Mdl.Worker

Namespace Mdl.Sb
    Public Class CUsedDt
        '対象とするデータ
        Private m_acsFullDataWithoutStdElm As New Worker.Dt.CDtBaseList    '次処理データ(全て)
        ''' <summary>
        ''' InList and OutList hold every entity by direction, DtList and EvList split the same
        ''' entities by kind, and the DtIn, DtOut, EvIn and EvOut lists cross both splits.
        ''' </summary>
        Private m_acsInList As New Worker.Dt.CDtBaseList
        Private m_acsOutList As New Worker.Dt.CDtBaseList
        Private m_acsDtList As New Worker.Dt.CDtBaseList
        Private m_acsEvList As New Worker.Dt.CDtBaseList
        Private m_acsDtInList As New Worker.Dt.CDtBaseList
        Private m_acsDtOutList As New Worker.Dt.CDtBaseList
        Private m_acsEvInList As New Worker.Dt.CDtBaseList
        Private m_acsEvOutList As New Worker.Dt.CDtBaseList
        ''' <summary>
        ''' Unlike the other lists this is a CDtList, which provides the SearchChildDtByNm call used
        ''' by SearchElmByStr.
        ''' </summary>
        Private m_acsGrpList As New Worker.Dt.CDtList
        Private m_acsStoreList As New Worker.Dt.CDtBaseList
        Private m_acsLocalDtList As New Worker.Dt.CDtBaseList
        ''' <summary>
        ''' Kept apart from FullDataWithoutStdElm and filled only by SetStd and AddStd.
        ''' </summary>
        Private m_acsStdElmList As New CBaseList      'ステートリスト

        ''' <summary>
        ''' Raised only from NotifyDtChanged; none of the methods that change the lists raise it
        ''' themselves.
        ''' </summary>
        Public Event DtChanged(v_oUsedDt As CUsedDt)
        Public Sub New()
        End Sub

        'アクセサ
        Public ReadOnly Property InList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsInList
            End Get
        End Property
        Public ReadOnly Property FullDataWithoutStdElm() As Worker.Dt.CDtBaseList
            Get
                Return m_acsFullDataWithoutStdElm
            End Get
        End Property
        Public ReadOnly Property OutList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsOutList
            End Get
        End Property
        Public ReadOnly Property DtList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsDtList
            End Get
        End Property
        Public ReadOnly Property EvList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsEvList
            End Get
        End Property
        Public ReadOnly Property DtInList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsDtInList
            End Get
        End Property
        Public ReadOnly Property DtOutList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsDtOutList
            End Get
        End Property
        Public ReadOnly Property EvInList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsEvInList
            End Get
        End Property
        Public ReadOnly Property EvOutList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsEvOutList
            End Get
        End Property
        Public ReadOnly Property GrpList() As Worker.Dt.CDtList
            Get
                Return m_acsGrpList
            End Get
        End Property
        Public ReadOnly Property StoreList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsStoreList
            End Get
        End Property
        Public ReadOnly Property LocalDtList() As Worker.Dt.CDtBaseList
            Get
                Return m_acsLocalDtList
            End Get
        End Property
        Public ReadOnly Property StdElmList() As CBaseList
            Get
                Return m_acsStdElmList
            End Get
        End Property

        '共通処理
        Public Sub NotifyDtChanged()
            RaiseEvent DtChanged(Me)
        End Sub

        '内容 : 入力転送用データを区分けする
        Public Sub ClassifyDt(v_recPosArea As Mdl.Pos.CRect)
            ' Input lines are classified before output lines, and both calls append to the same
            ' lists.
            ClassifyDt(v_recPosArea.PosDirInList, True)
            ClassifyDt(v_recPosArea.PosDirOutList, False)
        End Sub
        '内容 : 入力転送用データを区分けする
        Public Sub ClassifyDt(v_acsDirList As Pos.CLineList, v_bIsInput As Boolean)
            Dim recDirInOut As Pos.CLine
            Dim recDtFlw As Worker.Dt.CFlow
            Dim recDt As Worker.Dt.CDtBase
            With v_acsDirList
                '使用している全ての要素でチェック
                For iLoop As Integer = 0 To .Count - 1
                    recDirInOut = .GetElm(iLoop)
                    ' A line without its own link falls back to the area at its far end: an input
                    ' line uses the area it comes from, and an output line uses the area it goes
                    ' to. That fallback area must carry a flow, because DtEntity is read from it
                    ' next.
                    If Not IsNothing(recDirInOut.LinkData) Then
                        recDtFlw = recDirInOut.LinkData
                    ElseIf v_bIsInput Then
                        recDtFlw = recDirInOut.PosAreaFrom.LinkData
                    Else
                        recDtFlw = recDirInOut.PosAreaTo.LinkData
                    End If
                    recDt = recDtFlw.DtEntity

                    '次処理データの追加
                    m_acsFullDataWithoutStdElm.AddRecWithKeychk(recDt)

                    'データの場合はデータリスト、日付などのイベントはイベントリストに追加
                    If recDt.IsDtOrStore Then
                        ' One entity can land in several lists in a single pass. A data entity on
                        ' an input line goes into the full list, DtList, DtInList and InList, and
                        ' also into GrpList or StoreList when those tests hold.
                        m_acsDtList.AddRecWithKeychk(recDt)
                        If v_bIsInput Then
                            m_acsDtInList.AddRecWithKeychk(recDt)
                        Else
                            m_acsDtOutList.AddRecWithKeychk(recDt)
                        End If
                    Else
                        m_acsEvList.AddRecWithKeychk(recDt)
                        If v_bIsInput Then
                            m_acsEvInList.AddRecWithKeychk(recDt)
                        Else
                            m_acsEvOutList.AddRecWithKeychk(recDt)
                        End If
                    End If

                    'データの入出力に分割
                    If v_bIsInput Then
                        m_acsInList.AddRecWithKeychk(recDt)
                    Else
                        m_acsOutList.AddRecWithKeychk(recDt)
                    End If

                    'グループの場合はグループリストに追加
                    If recDt.IsGrp Then
                        m_acsGrpList.AddRecWithKeychk(recDt)
                    End If

                    '店舗の場合は店舗リストに追加
                    If recDt.ObjType = Worker.Dt.CDtBase.EObjType.STORE Then
                        m_acsStoreList.AddRecWithKeychk(recDt)
                    End If

                Next
            End With

        End Sub
        ''' <summary>
        ''' Passes the entity of every flow in the list through AddLocalDt.
        ''' </summary>
        Public Sub SetLocalDt(v_acsLocalDtList As Worker.Dt.CFlowList)
            With v_acsLocalDtList
                For i As Integer = 0 To .Count - 1
                    Dim recFlow As Worker.Dt.CFlow = .GetElm(i)
                    AddLocalDt(recFlow.DtEntity)
                Next
            End With
        End Sub
        Public Sub AddLocalDt(v_recDt As Worker.Dt.CDtBase)
            ' A local entity goes to GrpList when it is a group and to DtList otherwise, and
            ' always to LocalDtList and the full list. InList, OutList, EvList and the
            ' direction-split lists are left untouched.
            If v_recDt.IsGrp Then
                m_acsGrpList.AddRecWithKeychk(v_recDt)
            Else
                m_acsDtList.AddRecWithKeychk(v_recDt)
            End If
            m_acsLocalDtList.AddRecWithKeychk(v_recDt)
            m_acsFullDataWithoutStdElm.AddRecWithKeychk(v_recDt)
        End Sub
        ''' <summary>
        ''' Mirrors AddLocalDt list for list, so the two must be changed together to keep the lists
        ''' consistent.
        ''' </summary>
        Public Sub RemoveLocalDt(v_recDt As Worker.Dt.CDtBase)
            If v_recDt.IsGrp Then
                m_acsGrpList.RemoveRec(v_recDt)
            Else
                m_acsDtList.RemoveRec(v_recDt)
            End If
            m_acsLocalDtList.RemoveRec(v_recDt)
            m_acsFullDataWithoutStdElm.RemoveRec(v_recDt)
        End Sub

        ''' <summary>
        ''' Appends with AddRec, without the key check used for the data lists, and clears nothing
        ''' first.
        ''' </summary>
        Public Sub SetStd(v_acsStdList As CBaseList)
            With v_acsStdList
                For i As Integer = 0 To .Count - 1
                    m_acsStdElmList.AddRec(.GetElm(i))
                Next
            End With
        End Sub
        Public Sub AddStd(v_recStd As Models.Logics.Exp.CLogicState)
            m_acsStdElmList.AddRec(v_recStd)
        End Sub

        Public Function GetStdElmByStdElmNm(v_sStdElmNm As String) As Models.Logics.Exp.CLogicState.CStateGrp
            ' Only the part before the first "." is looked up, so "Timer.Value" becomes "Timer". A
            ' dot at index 0 leaves the name unchanged, and a name without a dot is used whole.
            Dim sStdElmNm As String = v_sStdElmNm, iIdx As Integer = sStdElmNm.IndexOf(".")
            If iIdx > 0 Then
                sStdElmNm = sStdElmNm.Substring(0, iIdx)
            End If
            With StdElmList
                ' Each entry must be a CLogicState for the cast to succeed. Entries are asked in
                ' list order, and the first non-Nothing group is returned; the result is Nothing
                ' when none matches.
                For i As Integer = 0 To .Count - 1
                    Dim recStateGrp As Models.Logics.Exp.CLogicState.CStateGrp = CType(.GetElm(i), Models.Logics.Exp.CLogicState).GetStdElmByStdElmNm(sStdElmNm)
                    If recStateGrp IsNot Nothing Then
                        Return recStateGrp
                    End If
                Next
            End With
            Return Nothing
        End Function

        ''' <summary>
        ''' Names are resolved in a fixed order: first a direct match in FullDataWithoutStdElm, then
        ''' a child of any group in GrpList, then a standard element. r_bIsStdElm becomes True only
        ''' in the third case. When nothing matches, the result is Nothing and the flag stays False.
        ''' </summary>
        Public Function SearchElmByStr(v_sStr As String, ByRef r_bIsStdElm As Boolean) As CBaseElm
            Dim recBaseElm As CBaseElm = Nothing
            r_bIsStdElm = False
            'コマンド要素から探す
            If FullDataWithoutStdElm.ElmExistsByNm(v_sStr) Then
                recBaseElm = FullDataWithoutStdElm.GetElmByNm(v_sStr)
            Else

                '親要素を探す
                Dim recDtBase As Worker.Dt.CDtBase = GrpList.SearchChildDtByNm(v_sStr)
                If recDtBase IsNot Nothing Then
                    recBaseElm = recDtBase
                Else
                    '標準DT
                    Dim recStateGrp As Models.Logics.Exp.CLogicState.CStateGrp = GetStdElmByStdElmNm(v_sStr)
                    If recStateGrp IsNot Nothing Then
                        recBaseElm = recStateGrp
                        r_bIsStdElm = True
                    End If
                End If
            End If
            Return recBaseElm
        End Function

        ''' <summary>
        ''' Empties all thirteen lists, including the standard elements, so SetStd or AddStd must
        ''' run again after a rebuild.
        ''' </summary>
        Public Sub Clear()
            m_acsFullDataWithoutStdElm.ClearRec()
            m_acsInList.ClearRec()
            m_acsOutList.ClearRec()
            m_acsDtList.ClearRec()
            m_acsEvList.ClearRec()
            m_acsDtInList.ClearRec()
            m_acsDtOutList.ClearRec()
            m_acsEvInList.ClearRec()
            m_acsEvOutList.ClearRec()
            m_acsGrpList.ClearRec()
            m_acsStoreList.ClearRec()
            m_acsLocalDtList.ClearRec()
            m_acsStdElmList.ClearRec()
        End Sub
    End Class
End Namespace
