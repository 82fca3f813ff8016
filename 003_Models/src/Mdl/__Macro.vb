' Keeps a named list of macro definitions and expands them inside code text. CSubMacroAcs looks
' macros up by name and substitutes their effective values. Each CSubMacroInf stores a raw value,
' an InnerMacro flag, and a derived ModVal that MacroVal prefers over the raw value.
' GetInnerReplacedList fills ModVal by expanding the InnerMacro-flagged macros inside the others,
' so it should run before ReplaceMacro or GetMacroVal when those expansions are wanted. ModVal is
' not saved, compared or copied, so a freshly loaded macro has an empty ModVal until
' GetInnerReplacedList runs again.
Imports Util

Namespace Mdl
    Public Class CSubMacroAcs
        Inherits CSubElmList

        Public Function MacroExists(v_sMacro As String) As Boolean

            Return ElmExistsByNm(v_sMacro)
        End Function
        ''' <summary>
        ''' Returns the MacroVal of the first macro whose name matches exactly. A missing macro and
        ''' a macro whose effective value is empty both give "".
        ''' </summary>
        Public Function GetMacroVal(v_sMacro As String) As String
            Dim recSubMacroInf As CSubMacroInf
            For iIdx As Integer = 0 To Count - 1
                recSubMacroInf = GetElm(iIdx)
                If recSubMacroInf.Nm = v_sMacro Then
                    Return recSubMacroInf.MacroVal
                End If
            Next
            Return ""
        End Function
        Public Function ReplaceMacro(v_sCode As String) As String
            Dim recSubMacroInf As CSubMacroInf, sRtnVal As String = v_sCode
            ' Macros are applied one after another to the running result. List order therefore
            ' decides whether a macro name that appears inside a value substituted by an earlier
            ' macro gets expanded too.
            For iIdx As Integer = 0 To Count - 1
                recSubMacroInf = GetElm(iIdx)
                If sRtnVal.IndexOf(recSubMacroInf.Nm) >= 0 Then
                    sRtnVal = Util.CSrchRep.ReplaceWord(sRtnVal, recSubMacroInf.Nm, recSubMacroInf.MacroVal)
                End If
            Next
            Return sRtnVal
        End Function
        Public Function GetInnerReplacedList() As CSubMacroAcs
            Dim acsOuterMacroList As New CSubMacroAcs
            Dim acsInnerMacroList As New CSubMacroAcs
            Dim i As Integer, recSubMacroInf As CSubMacroInf
            For i = 0 To Count - 1
                recSubMacroInf = GetElm(i)
                ' Macros flagged InnerMacro become the replacement sources. All the others have
                ' ModVal reset and become the targets that are returned.
                If recSubMacroInf.InnerMacro Then
                    acsOuterMacroList.AddRec(recSubMacroInf)
                Else
                    recSubMacroInf.ModVal = ""
                    acsInnerMacroList.AddRec(recSubMacroInf)
                End If
            Next
            With acsInnerMacroList
                For iChkIdx As Integer = 0 To .Count - 1
                    Dim recChkMacro As CSubMacroInf = .GetElm(iChkIdx)
                    ' Expansion starts from the target's raw Val, and each source contributes its
                    ' raw Val rather than its MacroVal. String.Replace matches substrings, so a
                    ' source named "A" with Val "10" turns a target Val "A*2" into "10*2", and it
                    ' would also alter any longer name that contains "A".
                    Dim sVal As String = recChkMacro.Val
                    With acsOuterMacroList
                        For iRepIdx As Integer = 0 To .Count - 1
                            Dim recReplaceMacro As CSubMacroInf = .GetElm(iRepIdx)
                            If sVal.IndexOf(recReplaceMacro.Nm) >= 0 Then
                                sVal = sVal.Replace(recReplaceMacro.Nm, recReplaceMacro.Val)
                            End If
                        Next
                    End With
                    recChkMacro.ModVal = sVal
                Next
            End With
            ' Only the source list is emptied; the returned list holds the unflagged macros with
            ' their newly computed ModVal.
            acsOuterMacroList.ClearRec()
            Return acsInnerMacroList
        End Function

        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CSubMacroInf.GetNewRec()
        End Function

        Public Sub New()
            Me.m_sNmPrefix = "MCR"
        End Sub
    End Class

    Public Class CSubMacroInf
        Inherits CSubElm

        'マクロ値
        Public Property Val() As String
            Get
                Return m_sValue
            End Get
            Set(ByVal v_sValue As String)
                m_sValue = v_sValue
            End Set
        End Property
        Private m_sValue As String = ""
        '内部マクロ(マクロ定義を変数で行う用)
        Public Property InnerMacro() As Boolean
            Get
                Return m_bInnerMacro
            End Get
            Set(ByVal v_bInnerMacro As Boolean)
                m_bInnerMacro = v_bInnerMacro
            End Set
        End Property
        Private m_bInnerMacro As Boolean = False
        Public Property ModVal() As String
            Get
                Return m_sModVal
            End Get
            Set(ByVal v_sModVal As String)
                m_sModVal = v_sModVal
            End Set
        End Property
        Private m_sModVal As String = ""

        ''' <summary>
        ''' A non-empty ModVal wins, so a value expanded by GetInnerReplacedList overrides Val until
        ''' ModVal is cleared.
        ''' </summary>
        Public ReadOnly Property MacroVal() As String      '処理上のマクロ値
            Get
                If ModVal.Length > 0 Then Return ModVal
                Return Val
            End Get
        End Property

        Public Overrides Function MakeSearchInfoList(v_sSearch As String, v_lstInfoList As CComMdlViewInfoList, v_mdlViewData As CBaseElm) As Integer
            Dim i As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
            i += pSearchStrAndAddToList(m_sValue, v_sSearch, v_lstInfoList, v_mdlViewData)
            Return i
        End Function
        Public Overrides Function ReplaceMdlInfo(v_sSearch As String, v_sReplace As String) As Integer
            Dim iReplaceCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

            ' m_sValue is passed both as the text to search and as the place the replaced text is
            ' written.
            iReplaceCnt += pSearchStrRep(m_sValue, v_sSearch, v_sReplace, m_sValue)

            Return iReplaceCnt
        End Function

        Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            CType(v_ndGroup, CXml.NodeTree).AddData("VAL", m_sValue)
            CType(v_ndGroup, CXml.NodeTree).AddData("INNER_MACRO", m_bInnerMacro)
        End Sub
        Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                m_sValue = .GetChildVal("VAL")
                ' A node without INNER_MACRO leaves the flag at its current value, which is False
                ' on a new instance.
                If .ChildExists("INNER_MACRO") Then m_bInnerMacro = CBool(.GetChildVal("INNER_MACRO"))
            End With
        End Sub

        Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            With CType(v_mdlData, CSubMacroInf)
                If .m_sValue <> m_sValue Then Return True
                If .m_bInnerMacro <> m_bInnerMacro Then Return True
            End With
            Return False
        End Function

        Public Overrides Sub Copy(v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With CType(v_mdlData, CSubMacroInf)
                .m_sValue = m_sValue
                .m_bInnerMacro = m_bInnerMacro
            End With
        End Sub

        Public Overrides Sub SetMdlLink()
        End Sub

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function
        ''' <summary>
        ''' The constructor is private, so outside this class instances come from here, through the
        ''' list's pGetNewRec and through pCreateClone.
        ''' </summary>
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CSubMacroInf
        End Function
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function
        Private Sub New()
            m_sMdlDscn = CComWordRes.Inst.MACRO()
        End Sub
    End Class
End Namespace
