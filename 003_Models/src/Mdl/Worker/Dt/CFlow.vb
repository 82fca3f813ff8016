' Places a data element on the processing sheet. The DtEntity setter writes the element's Flow
' back-reference so the flow and element point at each other, and ReleaseEntity breaks that link
' on both sides. Name, description and note are forwarded to the element while one is attached.
' CFlowList holds these flows, searches their elements one level into groups, and prunes flows
' left without an element before saving. Saving writes the element's type ahead of its data so
' loading can create the right record type.
Option Strict On
Option Explicit On

Imports Util

Namespace Mdl.Worker.Dt
    '''<summary>
    'Entityを配置するための処理票上のデータ。
    'EntityのABCDタブの情報は持たないが、それ以外の処理票上の情報を持つ。
    '</summary>
    Public Class CFlow : Inherits CNode
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Flow.Rec")

        Private m_recDtEntity As CDtBase
        ''' <summary>
        ''' The setter always dereferences the new value to set its Flow, so detaching must go
        ''' through ReleaseEntity, not through assigning Nothing.
        ''' </summary>
        Public Property DtEntity() As CDtBase
            Get
                Return m_recDtEntity
            End Get
            Set(ByVal value As CDtBase)
                m_recDtEntity = value
                m_recDtEntity.Flow = Me
            End Set
        End Property
        ''' <summary>
        ''' Both accessors need an attached element.
        ''' </summary>
        Public Property ObjType() As CDtBase.EObjType
            Get
                Return DtEntity.ObjType
            End Get
            Set(ByVal value As CDtBase.EObjType)
                DtEntity.ObjType = value
            End Set
        End Property
        Public Overrides Property Nm() As String
            Get
                ' Falls back to the flow's own name only when no element is attached.
                If Not IsNothing(m_recDtEntity) Then
                    Return m_recDtEntity.Nm
                Else
                    Return MyBase.Nm
                End If
            End Get
            Set(ByVal Value As String)
                If Not IsNothing(m_recDtEntity) Then
                    Me.m_recDtEntity.Nm = Value
                End If
                ' The setter also stores the name on the flow itself, so the name survives after
                ' the element is released.
                MyBase.Nm = Value
            End Set
        End Property
        Public Overrides Property Dscn() As String
            Get
                If Not IsNothing(m_recDtEntity) Then
                    Return m_recDtEntity.Dscn
                Else
                    Return MyBase.Dscn
                End If
            End Get
            Set(ByVal Value As String)
                If Not IsNothing(m_recDtEntity) Then
                    Me.m_recDtEntity.Dscn = Value
                End If
                MyBase.Dscn = Value
            End Set
        End Property
        Public Overrides Property Note() As String
            Get
                ' Unlike Nm and Dscn, Note has no fallback and needs an element.
                Return m_recDtEntity.Note
            End Get
            Set(ByVal Value As String)
                m_recDtEntity.Note = Value
                MyBase.Note = Value
            End Set
        End Property
        ''' <summary>
        ''' Swaps the attached element for the group built from it by ChangeToGrp, notifies the
        ''' controller, and returns the original element to the caller.
        ''' </summary>
        Public Function ChangeEntityToGrp() As CDtBase
            Dim recOrg As CDtBase = DtEntity
            Dim recGrp As CDtBase = recOrg.ChangeToGrp

            DtEntity = recGrp

            MyCtrl.NotifyDtGrouping(Me)
            Return recOrg
        End Function

        ''' <summary>
        ''' Called by CDt.AddChild when the element joins a group. This flow then counts as invalid
        ''' and is removed by CFlowList.DelInvalidFlow or MakeXmlNode.
        ''' </summary>
        Public Sub ReleaseEntity()
            m_recDtEntity.Flow = Nothing
            m_recDtEntity = Nothing
        End Sub

        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                ' OBJ_TYPE is written next to the "DT" group so GetInfoByNode can create the
                ' matching record type before filling it.
                .AddData("OBJ_TYPE", CStr(DtEntity.ObjType))
                DtEntity.SetInfoToNode(.AddGroup("DT"))
            End With
        End Sub
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                ' Without a "DT" group no element is attached, and the list's MakeXmlNode drops
                ' this flow on the next save.
                If .ChildExists("DT") Then
                    Dim eType As CDtBase.EObjType = CType(CInt(.GetChildVal("OBJ_TYPE")), CDtBase.EObjType)
                    DtEntity = CDtBase.CreateRecByType(eType, MyCtrl)
                    DtEntity.GetInfoByNode(CType(v_ndGroup.GetChild("DT"), Util.CXml.NodeTree))
                End If
            End With
        End Sub
        Public Overrides Sub SetMdlLink()
        End Sub
        Public Overrides Function HasDiff(ByVal v_mdlData As Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True

            Dim recTarget As CFlow = CType(v_mdlData, CFlow)
            Return False
        End Function

        Public Overrides Sub Copy(ByVal v_mdlData As Mdl.CBaseElm)
            MyBase.Copy(v_mdlData)
            Dim decData As CFlow = CType(v_mdlData, CFlow)
        End Sub
        Public Overrides Function MakeCopyDataAndAdd() As CNode
            Dim recNew As CFlow = CType(MyBase.MakeCopyDataAndAdd, CFlow)
            ' The element is deep-copied along with the flow. Setting Flow again repeats what the
            ' DtEntity setter already did.
            recNew.DtEntity = CType(DtEntity.MakeCopyDataAndAdd, CDtBase)
            recNew.DtEntity.Flow = recNew
            Return recNew
        End Function
        Public Function MakeCopyDtFromExtDt() As Dt.CFlow
            Dim recNew As CFlow = CType(MyBase.MakeCopyDataAndAdd, CFlow)
            ' Same as MakeCopyDataAndAdd, but the element is copied through its
            ' MakeCopyDtFromExtDt.
            recNew.DtEntity = CType(DtEntity.MakeCopyDtFromExtDt, CDtBase)
            recNew.DtEntity.Flow = recNew
            Return recNew
        End Function
        Public Overrides Function CanDelete() As Boolean
            If Not MyBase.CanDelete() Then Return False
            Throw New Exception("未対応")
        End Function
        ''' <summary>
        ''' Deletes only the attached element, through DeleteOprtSub. After ReleaseEntity there is
        ''' nothing to delete, which lets CDt.AddToGrp discard a flow without losing the element it
        ''' moved.
        ''' </summary>
        Public Overrides Sub DeleteOprt()
            If Not IsNothing(m_recDtEntity) Then
                m_recDtEntity.DeleteOprtSub()
            End If
        End Sub
        Public Overrides Sub Refactoring(ByVal v_mdlBefData As Mdl.CBaseElm)
            Throw New Exception("System Error")
        End Sub
        Public Overrides Function CreateEditForm() As FBaseEdit
            Return m_recDtEntity.CreateEditForm
        End Function
        Public Overrides Function ViewEditForm(ByVal v_oTag As Object) As FBaseEdit
            Return m_recDtEntity.ViewEditForm(v_oTag)
        End Function
        Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
            Return DtEntity.ReplaceTitleOnCode(v_sCode)
        End Function

        Friend Shared Function GetNewRec() As CBaseElm
            Return New CFlow
        End Function
        Protected Overloads Overrides Function pCreateClone() As CBaseElm
            Return CFlow.GetNewRec
        End Function
        ''' <summary>
        ''' Commits the flow and then its element, if one is attached.
        ''' </summary>
        Public Overrides Sub Commit()
            MyBase.Commit()
            If Not IsNothing(m_recDtEntity) Then
                m_recDtEntity.Commit()
            End If
        End Sub
        ''' <summary>
        ''' Commits only the flow's own state, leaving the element untouched.
        ''' </summary>
        Public Sub CommitFromDt()
            MyBase.Commit()
        End Sub

        Public Overrides Function DbgGetDumpData() As String
            Dim sDump As String = ""
            sDump &= "(DtName) = [" & Nm & "]" & vbCrLf

            sDump &= vbCrLf
            Return sDump
        End Function

        ''' <summary>
        ''' Private, so GetNewRec and pCreateClone are the only ways this code creates a flow.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class

    Public Class CFlowList : Inherits CNodeList
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.Acs")

        Public Shadows Sub AddRec(ByVal v_mdlData As CFlow)
            MyBase.AddRec(v_mdlData)
        End Sub
        '''<summary>
        'レコードリストに指定されたエンティティが含まれるか調べます。
        '</summary>
        Public Function DtExists(ByVal v_recDt As CDtBase) As Boolean
            ' Compares by Equals on the given element, so a flow without an element never matches.
            For Each recFlow As CFlow In Me
                If v_recDt.Equals(recFlow.DtEntity) Then
                    Return True
                End If
            Next
            Return False
        End Function
        '''<summary>
        'レコードリストに含まれるエンティティから、名称または標題で検索します。
        '</summary>
        Public Function SearchEntityByNmDscn(ByVal v_sNm As String, ByVal v_bIsDscn As Boolean) As CBaseElm
            If v_bIsDscn Then
                Return Me.SearchEntityByDscn(v_sNm)
            Else
                Return Me.SearchEntityByNm(v_sNm)
            End If
        End Function
        '''<summary>
        'レコードリストに含まれるエンティティから、名称で検索します。
        '</summary>
        Public Function SearchEntityByNm(ByVal v_sNm As String) As CDtBase
            ' The first flow in list order wins. Each top-level element is checked by name before
            ' its group's direct children, and groups nested deeper are not searched. Flows
            ' without an element are skipped.
            For imcA As Integer = 0 To Me.Count - 1
                Dim recA As CFlow = CType(Me.GetElm(imcA), CFlow)

                If Not IsNothing(recA.DtEntity) Then
                    Dim recDtA As CDtBase = recA.DtEntity
                    If recDtA.Nm.Equals(v_sNm) Then
                        Return recA.DtEntity
                    End If

                    If recDtA.IsGrp Then
                        Dim recDtB As CDtBase = CType(recDtA.AsGrp.DtList.GetElmByNm(v_sNm), CDtBase)
                        If Not IsNothing(recDtB) Then
                            Return recDtB
                        End If
                    End If
                End If
            Next

            Return Nothing
        End Function
        '''<summary>
        'レコードリストに含まれるエンティティから、標題で検索します。
        '</summary>
        Public Function SearchEntityByDscn(ByVal v_sNm As String) As CDtBase
            For imcA As Integer = 0 To Me.Count - 1
                Dim recA As CFlow = CType(Me.GetElm(imcA), CFlow)

                If Not IsNothing(recA.DtEntity) Then
                    Dim recDtA As CDtBase = recA.DtEntity
                    If recDtA.Dscn.Equals(v_sNm) Then
                        Return recA.DtEntity
                    End If

                    If recDtA.IsGrp Then
                        Dim recDtB As CDtBase = CType(recDtA.AsGrp.DtList.GetElmByDscn(v_sNm), CDtBase)
                        If Not IsNothing(recDtB) Then
                            Return recDtB
                        End If
                    End If
                End If
            Next

            Return Nothing
        End Function
        '''<summary>
        'CDtBaseListを作成します。
        '</summary>
        Public Function MakeIoBaseList() As CDtBaseList
            ' Each flow must have an element, since its Key is read directly. Running
            ' DelInvalidFlow first removes flows that lack one.
            Dim acsDtBase As New CDtBaseList
            For imcA As Integer = 0 To Me.Count - 1
                Dim recA As CFlow = CType(Me.GetElm(imcA), CFlow)

                acsDtBase.AddRec(recA.DtEntity, recA.DtEntity.Key)
            Next

            Return acsDtBase
        End Function
        '''<summary>
        'グループからIOが削除されて、参照先が不整合になった場合の
        'フロー要素を削除します。
        '</summary>
        Public Sub DelInvalidFlow()
            ' The index advances only when nothing is removed, because a removal shifts the next
            ' flow into the current slot.
            Dim imcA As Integer = 0
            While imcA < Me.Count
                Dim recA As CFlow = CType(Me.GetElm(imcA), CFlow)
                If IsNothing(recA.DtEntity) Then
                    Me.RemoveRec(recA)
                Else
                    imcA += 1
                End If
            End While
        End Sub

        ''' <summary>
        ''' Applies the same pruning as DelInvalidFlow before the base class writes the list, so no
        ''' flow without an element is saved.
        ''' </summary>
        Public Overrides Function MakeXmlNode(ByVal v_TblNm As String) As Util.CXml.NodeTree
            Dim imcA As Integer = 0
            While imcA < Me.Count
                Dim recA As CFlow = CType(Me.GetElm(imcA), CFlow)
                If IsNothing(recA.DtEntity) Then
                    Me.RemoveRec(recA)
                Else
                    imcA += 1
                End If
            End While

            Return MyBase.MakeXmlNode(v_TblNm)
        End Function
        Public Sub New()
            ' Sets the table name and the id and name prefixes the base list uses for new records.
            m_sTblNm = "IO_FLOW"
            m_sIdPrefix = "FLW"
            m_sNmPrefix = "FLW"
        End Sub

        Protected Overrides Function pGetNewRec() As CBaseElm
            Return CFlow.GetNewRec()
        End Function
        Protected Overrides Function pCanCreateNewRecByBE() As Boolean
            ' New records are refused once the list holds 15 flows. At 14 a 15th is still allowed,
            ' and at 15 a warning is shown and False returned.
            If Me.Count >= 15 Then
                CMsgMgr.ViewWarn(CMainEditionMsgRes.CNT_RESTRICTION_DT, "", "", "")
                Return False
            End If

            Return True
        End Function
    End Class
End Namespace
