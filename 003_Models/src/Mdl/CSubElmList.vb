' Holds sub elements keyed by their number and hands out rising numbers from m_iMaxIdSeq. It keeps
' each element's parent links pointing at this list and its owner. AddRec numbers elements that
' have no number and raises the counter for numbered ones, so later numbers never collide with
' loaded ones. Copy carries the counter across and re-points parents, and ResetKey restarts the
' counter.
Imports Util.CLogMgr
Imports Util
Imports CodeStruct
Namespace Mdl
    ''' <summary>
    ''' 内部構造アクセサ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CSubElmList
        Inherits CBaseList

        Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Com.InnerRec.Acs")

        ''' <summary>親オブジェクト</summary>
        Private m_recParent As CBaseElm

        ''' <summary>
        ''' This is the highest number handed out or seen through AddRec; pGetNewKey increments it
        ''' first, so the first key is 1.
        ''' </summary>
        Protected m_iMaxIdSeq As Integer = 0

        ''' <summary>
        ''' GetNewRec joins this prefix and the counter with "_" to build default names.
        ''' </summary>
        Protected m_sNmPrefix As String = ""

        Public Property ParentRec() As CBaseElm
            Get
                Return m_recParent
            End Get
            Set(ByVal recParent As CBaseElm)
                m_recParent = recParent
            End Set
        End Property

        ''' <summary>
        ''' This sets the list's own parent and also the parent record and parent list of every
        ''' element it holds.
        ''' </summary>
        Public Sub SetParent(v_recParent As CBaseElm)
            m_recParent = v_recParent
            For iIdx As Integer = 0 To Count - 1
                Dim recElm As CSubElm = CType(GetElm(iIdx), CSubElm)
                recElm.ParentRec = v_recParent
                recElm.ParentList = Me
            Next
        End Sub

        ''' <summary>
        ''' Only the list link is refreshed here; Copy calls this so that copied elements point at
        ''' the target list.
        ''' </summary>
        Public Sub UpdateParentList()
            For iIdx As Integer = 0 To Count - 1
                CType(GetElm(iIdx), CSubElm).ParentList = Me
            Next
        End Sub

        Public Function GetNewRec() As CBaseElm
            Dim oSubElm As CSubElm = CType(pGetNewRec(), CSubElm)
            ' The name uses the counter before it is raised. For example, with prefix "Port" and a
            ' counter of 2, the name is "Port_2", while AddRec later assigns No 3. The element has
            ' no parent links yet; GetNewRec2 adds them.
            oSubElm.Nm = m_sNmPrefix & "_" & CStr(m_iMaxIdSeq)
            oSubElm.Dscn = oSubElm.Nm
            Return oSubElm
        End Function

        Public Function GetNewRec2() As CSubElm
            Dim oSubElm As CSubElm = CType(GetNewRec(), CSubElm)
            oSubElm.ParentRec = Me.ParentRec
            oSubElm.ParentList = Me
            Return oSubElm
        End Function

        Public Function GetNewRecAndInit() As CBaseElm
            Dim oElmRec As CBaseElm = Me.GetNewRec()
            oElmRec.InitOprt()
            Return oElmRec
        End Function

        Public Overrides Sub AddRec(v_mdlData As CBaseElm)
            Dim oBaseData As CSubElm = CType(v_mdlData, CSubElm)
            ' Example: adding elements with No 5 and then No 2 keeps both numbers and leaves the
            ' counter at 5; an element with No -1 then gets 6. The list key is the number as text.
            If (oBaseData.No < 0) Then
                oBaseData.No = CInt(pGetNewKey())
            Else
                m_iMaxIdSeq = Math.Max(oBaseData.No, m_iMaxIdSeq)
            End If
            ' An element that already has a parent list keeps it.
            If IsNothing(oBaseData.ParentList) Then
                oBaseData.ParentList = Me
            End If
            m_lstMdlList.Add(oBaseData, CStr(oBaseData.No))
        End Sub

        Public Sub AddRecordWithoutKey(v_mdlData As CBaseElm)
            ' This leaves the element's Key and the counter unchanged, and the element is stored
            ' without a usable list key.
            m_lstMdlList.Add(v_mdlData, CStr(Nothing))
        End Sub

        Public Sub MoveListWithKeyReset(v_acsMdlList As CBaseList)
            With v_acsMdlList
                For idx As Integer = 0 To .Count - 1
                    Dim baseData As CSubElm = CType(.GetElm(idx), CSubElm)
                    ' Clearing Key makes No read -1, so AddRec renumbers each element after this
                    ' list's current maximum. The source is cleared afterwards, so the elements
                    ' belong only here.
                    baseData.Key = ""
                    baseData.ParentList = Me
                    AddRec(baseData)
                Next
            End With
            v_acsMdlList.ClearRec()
        End Sub

        Public Overrides Sub Copy(v_mdlAcs As CBaseList, v_bReverse As Boolean)
            Dim tartgetList As CSubElmList = CType(v_mdlAcs, CSubElmList)
            ' The counter is copied before the base copy so that the target continues the same
            ' numbering. UpdateParentList then points every element of the target at the target
            ' list.
            tartgetList.m_iMaxIdSeq = m_iMaxIdSeq
            MyBase.Copy(v_mdlAcs, v_bReverse)
            tartgetList.UpdateParentList()
        End Sub

        Public Overrides Sub CopyWithoutKey(v_mdlAcs As CBaseList)
            Dim targetList As CSubElmList = CType(v_mdlAcs, CSubElmList)
            ' The target is emptied first. The clones keep their Key but are added without a list
            ' key, and the target's counter is not updated.
            targetList.ClearRec()
            For iCnt As Integer = 0 To Me.Count() - 1
                Dim recRoot As CBaseElm = Me.GetElm(iCnt)
                Dim recBaseData As CBaseElm = recRoot.CloneForEdit()
                recBaseData.Key = recRoot.Key
                targetList.AddRecordWithoutKey(recBaseData)
            Next
        End Sub

        Public Overrides Function ChkDiff(v_mdlAcs As CBaseList) As Boolean
            Me.m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
            ' In multi-language mode the result is whether the diff count against the parent is
            ' non-zero. Otherwise the count is compared first and then elements by position, so
            ' the same elements in a different order count as a difference.
            If CMainCtrl.MultiLangDiffChk Then
                Return ChkModelDiffForMultiLang(v_mdlAcs, CMainCtrl.DiffInfoList, ParentRec) <> 0
            End If

            If m_lstMdlList.Count <> v_mdlAcs.Count Then
                Return True
            End If

            With m_lstMdlList
                For iCnt As Integer = 0 To .Count - 1
                    Dim newRecNode As CBaseElm = CType(.Item(iCnt), CBaseElm)
                    Dim refRecNode As CBaseElm = v_mdlAcs.GetElm(iCnt)
                    If newRecNode.HasDiff(refRecNode) Then
                        Return True
                    End If
                Next
            End With

            Return False
        End Function

        Public Sub SetDataLink(v_oMdlCtrl As CCtlr)
            For nodeIdx As Integer = 0 To Me.Count() - 1
                CType(GetElm(nodeIdx), CSubElm).SetDataLinkByCtrl(v_oMdlCtrl)
            Next
        End Sub

        Friend Overrides Sub ResetKey()
            ' The counter is zeroed before the base reset, so any key handed out through
            ' pGetNewKey afterwards starts again at 1.
            m_iMaxIdSeq = 0
            MyBase.ResetKey()
        End Sub

        Protected Overrides Function pGetNewKey() As String

            ' The counter is incremented before it is returned, for example 0 becomes "1", and the
            ' new value is kept as the maximum.
            m_iMaxIdSeq = m_iMaxIdSeq + 1
            Return CStr(m_iMaxIdSeq)

        End Function

    End Class
End Namespace
