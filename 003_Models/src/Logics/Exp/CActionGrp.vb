' Holds one action group: the element logic it is built from, the Exp list derived from that
' logic, and a reference to an external behavior. ResetExpList rebuilds the list from
' ElementLogic, while AddAction and RemoveAction edit the list directly.
Namespace Logics.Exp
    ''' <summary> アクション機能群 </summary>
    Public Class CActionGrp
        ''' <summary> 要素ロジック情報 </summary>
        Private m_recElementLogic As New CLogicElement
        Public Property ElementLogic() As CLogicElement
            Get
                Return m_recElementLogic
            End Get
            Set(value As CLogicElement)
                m_recElementLogic = value
            End Set
        End Property
        ''' <summary> 要素ロジック情報から変換したExpリスト </summary>
        Private m_acsElementLogicList As New Models.Mdl.CSubElmList


        ''' <summary> Expリスト </summary>
        Public ReadOnly Property ExpList As Models.Mdl.CSubElmList
            Get
                Return m_acsElementLogicList
            End Get
        End Property
        ''' <summary> Expリストを要素ロジックから再構成 </summary>
        Public Sub ResetExpList()
            ' The list is emptied first, and any exception from the rebuild is dropped, so the
            ' list stays as the rebuild left it, possibly empty.
            m_acsElementLogicList.ClearRec()
            Try
                Me.ElementLogic.GetExpElmList(m_acsElementLogicList)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary> アクションの要素ロジックに含まれるブロック情報の紐づけを行う </summary>
        Public Sub SetRefToChild()
            ' Passes this group to the logic so that the blocks inside it are linked to it.
            Me.ElementLogic.SetParentBehaviorInfoWithChild(Me)
        End Sub
        ''' <summary> 動作情報(外部参照) </summary>
        Private m_oBehavior As Models.Mdl.Behavior.CBehavior
        ''' <summary> 動作情報(外部参照) </summary>
        Public Property Behavior As Models.Mdl.Behavior.CBehavior
            Get
                Return m_oBehavior
            End Get
            Set(value As Models.Mdl.Behavior.CBehavior)
                m_oBehavior = value
            End Set
        End Property

        ''' <summary> アクションを追加 </summary>
        Public Sub AddAction(ByVal v_recAction As CActionBase)

            With v_recAction

                ' The name is ExpId, an underscore and the current entry count; for example, ExpId
                ' ACT with three entries gives ACT_3. When ChkNmDup returns False for that name,
                ' SetCopyNm is applied to the action, and the description is then set to the
                ' resulting name.
                .Nm = .ExpId & "_" & m_acsElementLogicList.Count()
                If m_acsElementLogicList.ChkNmDup(.Nm) = False Then
                    m_acsElementLogicList.SetCopyNm(v_recAction)
                End If

                .Dscn = .Nm
            End With

            v_recAction.Key = ""
            m_acsElementLogicList.AddRec(v_recAction)
        End Sub
        ''' <summary> アクションを削除 </summary>
        Public Sub RemoveAction(ByVal v_recExp As CActionBase)
            m_acsElementLogicList.RemoveRec(v_recExp)
        End Sub
        ''' <summary> Exp名が有効な値か </summary>
        Public Function ChkExpNmValid(ByVal v_sNm As String) As Boolean
            ' Returns ChkNmDup's result unchanged, which is the same test AddAction uses to decide
            ' whether to apply SetCopyNm.
            If m_acsElementLogicList.ChkNmDup(v_sNm) = False Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary> 遅延起動時間文字列作成 </summary>
        Public Overridable Function MakeDlyCntDscn(ByVal v_sCnt As String) As String
            ' Overridable; the default text comes from the shared word resource.
            Return Models.Mdl.CWordRes.Inst.DLY_DSCN(v_sCnt)
        End Function
    End Class
End Namespace
