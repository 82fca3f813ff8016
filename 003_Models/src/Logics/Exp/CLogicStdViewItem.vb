' Builds the box-view items for a state-transition diagram. The factory overrides hand out a state
' box, a transition arrow, a memo and a transition-code memo, and each state box gets this maker
' as its Creator. Every unlinked state box reads the maker's IsStartMaking flag to decide whether
' it accepts contained items, while a linked box decides from the kind of its linked state. A
' state box can show one expression item inside its client area. A transition-code memo draws its
' table image and is visible only when its transition has condition code.
Imports System.Drawing

Imports Models.Logics
Imports Models.Mdl
Imports Models.Mdl.Sb
Imports Models.Sb

Imports Util

Namespace Logics.Exp
    Public Class CLogicStdViewItem
        Inherits CComBoxviewMakeItem
        ''' <summary>状態遷移作成中？</summary>
        Private m_bIsStart As Boolean = False
        ''' <summary>状態遷移作成中？</summary>
        Public Property IsStartMaking() As Boolean
            Get
                Return m_bIsStart
            End Get
            Set(ByVal value As Boolean)
                m_bIsStart = value
            End Set
        End Property
        '■機能：本アイテムボックスを作成します。
        '　呼ばれるタイミングは、必ず、Lnk Set時と相成ります。
        Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
            ' Creator must be set here, because CanContain and CanContainAny dereference it
            ' whenever the box has no LinkObj.
            Return New CItemState With {.Creator = Me}
        End Function
        Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
            Return New CItemTrans
        End Function
        Protected Overrides Function pGetNewMemo() As CComBoxviewItemMemo
            Return New CItemMemo
        End Function
        Protected Overrides Function pGetNewRelMemo() As CComBoxviewItemRelMemo
            Return New CItemTransCode
        End Function
        ''' <summary>
        ''' Rejects an arrow unless both its start and end blocks are linked, and accepts every
        ''' other item kind. The arrow is cast directly to CItemTrans, the type pGetNewArrow
        ''' creates.
        ''' </summary>
        Public Overrides Function CanAddThisItem(ByVal v_oItem As BoxView.CElm) As Boolean
            If v_oItem.ItemKind = BoxView.CElm.EItemKind.ARROW Then
                Dim tmp As CItemTrans = DirectCast(v_oItem, CItemTrans)
                If IsNothing(tmp.LinkBlockStart) Or IsNothing(tmp.LinkBlockEnd) Then
                    Return False
                Else
                    tmp = Nothing
                End If
            End If
            Return True
        End Function
        Public Class CItemState
            Inherits CComBoxviewItemBox
            Private Shared ms_oaBgColors() As Color = New Color(9) {}
            Private Shared ms_bColorInit As Boolean = False
            Private m_oCreator As CLogicStdViewItem
            Private m_oItemGrp As New BoxView.CElmGrp
            Public Property Creator() As CLogicStdViewItem
                Get
                    Return m_oCreator
                End Get
                Set(ByVal value As CLogicStdViewItem)
                    m_oCreator = value
                End Set
            End Property
            ''' <summary>
            ''' Makes the given expression item the only member of this box's group. The item shares
            ''' the box's manager, is drawn as a rectangle and takes the box's client-relative area,
            ''' and the group area is recomputed so pDrawBackGround can render it.
            ''' </summary>
            Public Sub ExpSet(ByVal v_oExpItem As CActionBase.CViewItem)
                CType(v_oExpItem, BoxView.CElm).Mgr = Me.Mgr
                v_oExpItem.Shape = BoxView.CElmBox.ShapeMode.RECTANGLE
                v_oExpItem.Rect = Me.ClientRelArea
                With m_oItemGrp
                    .Mgr = Me.Mgr
                    .Items.Clear()
                    .Items.Add(v_oExpItem)
                    .ResetArea()
                End With
            End Sub
            ''' <summary>
            ''' Empties the group, so pDrawBackGround stops drawing the expression item.
            ''' </summary>
            Public Sub ExpClear()
                m_oItemGrp.Items.Clear()
            End Sub
            '**** 以下、状態や遷移は追加できない ****
            Public Overrides Function CanContain(ByVal v_oItem As BoxView.CElm) As Boolean
                If IsNothing(Me.LinkObj) Then
                    If m_oCreator.IsStartMaking Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Dim lnk As CLogicState.CElmState = CType(Me.LinkObj, CLogicState.CElmState)
                    If lnk.StateKind = CLogicState.CElmState.EStateKind.NORMAL Then
                        Return True
                    End If
                End If
                Return False
            End Function
            Public Overrides Function CanContainAny() As Boolean
                If IsNothing(Me.LinkObj) Then
                    If m_oCreator.IsStartMaking Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Dim lnk As CLogicState.CElmState = CType(Me.LinkObj, CLogicState.CElmState)
                    If lnk.StateKind = CLogicState.CElmState.EStateKind.NORMAL Then
                        Return True
                    End If
                End If
                Return False
            End Function
            Protected Overrides Sub pDrawBackGround(ByVal g As Graphics)
                MyBase.pDrawBackGround(g)
                If m_oItemGrp.Items.Count > 0 Then
                    ' The group is drawn below the label band. For a ClientArea of (0, 0, 100, 60)
                    ' the clip becomes (0, 14, 100, 48) before pCalcModArea adjusts it.
                    Dim clip As Rectangle = Me.ClientArea
                    clip.Location += New Point(0, 14)
                    clip.Size -= New Size(0, 12)
                    clip = MyBase.pCalcModArea(clip)
                    m_oItemGrp.DrawItemToThisArea(g, clip)
                End If
            End Sub
            Public Sub New()
                Me.BgColor = Color.LightYellow
                MyBase.Shape = BoxView.CElmBox.ShapeMode.ROUNDED_RECT
                MyBase.RoundArcW = 20
                MyBase.LabelTxtAutoSize = False
            End Sub
        End Class
        Public Class CItemTrans
            Inherits CComBoxviewItemArrow
            Public Sub New()
                Me.BgColor = Color.Azure
                Me.BorderColor = Color.Gray
            End Sub
        End Class
        Public Class CItemTransCode
            Inherits CComBoxviewItemRelMemo
            Private m_oTblItem As BoxView.CElmTableImg
            Public Property TblItem As BoxView.CElmTableImg
                Get
                    Return m_oTblItem
                End Get
                Set(ByVal value As BoxView.CElmTableImg)
                    m_oTblItem = value
                End Set
            End Property
            Public Overrides Property Visible As Boolean
                Get
                    ' Visibility depends only on the transition linked to the parent arrow. With
                    ' no linked transition the memo shows; otherwise it shows only when that
                    ' transition's condition element has code. Assigned values are ignored.
                    Dim lnk As CLogicState.CElmTrans = CType(Me.RelParent.LinkObj, CLogicState.CElmTrans)
                    If IsNothing(lnk) Then
                        Return True
                    End If
                    If lnk.CondProcElm.HasCode Then
                        Return True
                    Else
                        Return False
                    End If
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property
            Protected Overrides Sub pDrawForeGround(g As Graphics)
                MyBase.pDrawForeGround(g)
                ' The table image is moved to this memo's location and size on every paint, then
                ' drawn with the same offset and zoom rate as the memo.
                If Not IsNothing(m_oTblItem) Then
                    With m_oTblItem
                        .HasShadow = True
                        .Mgr = MyBase.Mgr
                        .Rect = New Rectangle(Location, Me.Size)
                        .DrawTo(m_pntOffsetPos, m_fpntDrawRate, g)
                    End With
                End If
            End Sub
            Public Sub New()
                ' Starts at 40 by 20, with the image stretched to fill that size.
                MyBase.ImageSizeFill = True
                MyBase.Size = New Size(40, 20)
            End Sub
        End Class
        Public Class CItemMemo
            Inherits CComBoxviewItemMemo
            Public Sub New()
            End Sub
        End Class
    End Class

End Namespace
