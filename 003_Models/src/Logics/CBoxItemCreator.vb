' Supplies the item factory that the function map uses to draw itself: blocks are made as CItemBox
' and arrows as CItemLine. CItemBox carries the CBoxExp it shows, and beneath its title text it
' can draw an embedded table item and a group item.
Imports BoxView
Namespace Logics
    ''' <summary> 箱アイテム作成 </summary>
    Public Class CBoxItemCreator
        Inherits CComBoxviewMakeItem


        ''' <summary>
        ''' Public entry to the protected arrow factory, so callers receive a CItemLine.
        ''' </summary>
        Public Overrides Function GetNewArrow() As CElmLine
            Return Me.pGetNewArrow()
        End Function
        ''' <summary> 四角アイテム生成インタフェース </summary>
        Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
            ' CBoxPosInf casts its display item to CItemBox, which depends on blocks being made
            ' here.
            Return New CItemBox
        End Function
        ''' <summary> 線アイテム生成インタフェース </summary>
        Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
            Return New CItemLine
        End Function

        ''' <summary> この機能アイテム </summary>
        Public Class CItemBox
            Inherits CComBoxviewItemBox

            Private m_recBox As CBoxExp
            Public Property Box As CBoxExp
                Get
                    Return m_recBox
                End Get
                Set(value As CBoxExp)
                    m_recBox = value
                End Set
            End Property


            ''' <summary>
            ''' Optional; it is drawn only when set, in the area below the title.
            ''' </summary>
            Private m_oTblItem As BoxView.CElmTableImg
            ''' <summary> 囲いなしの枠の中に表示するテーブルアイテム </summary>
            Public Property TblItem As BoxView.CElmTableImg
                Get
                    Return m_oTblItem
                End Get
                Set(value As BoxView.CElmTableImg)
                    m_oTblItem = value
                End Set
            End Property

            Private m_oGrpItem As BoxView.CElmGrp
            ''' <summary> グループアイテム </summary>
            Public Property GrpItem As BoxView.CElmGrp
                Get
                    Return m_oGrpItem
                End Get
                Set(value As BoxView.CElmGrp)
                    m_oGrpItem = value
                End Set
            End Property

            ''' <summary>
            ''' The title is drawn in a rectangle 10 pixels wider than the adjusted client area, and
            ''' the text height is measured at that widened width. The area left below the text goes
            ''' to the table and group items. Example: an adjusted area of (0,0,100,70) and a text
            ''' height of 15 give a content area of (0,15,100,55).
            ''' </summary>
            Protected Overrides Sub pDrawForeGround(ByVal g As System.Drawing.Graphics)
                Dim rect = Me.pCalcModArea(Me.ClientArea)

                Dim new_rect = rect
                new_rect.Width = new_rect.Width + 10
                Me.pDrawTitle(g, new_rect)

                Dim sizf = Me.pCalcStringSize(g, Me.Txt, new_rect.Width, Me.ViewFont)

                Dim new_rect2 = rect
                new_rect2 = New System.Drawing.Rectangle(new_rect2.Left, CInt(new_rect2.Top + sizf.Height), new_rect2.Width, CInt(new_rect2.Height - sizf.Height))

                ' The table and the group get the same area and the same manager; the table is
                ' drawn first and the group after it.
                If Not m_oTblItem Is Nothing Then
                    With m_oTblItem
                        .Mgr = Me.Mgr
                        .Rect = new_rect2
                        .DrawUpdate(g)
                    End With
                End If
                If Not m_oGrpItem Is Nothing Then
                    With m_oGrpItem
                        .Mgr = Me.Mgr
                        .Rect = new_rect2
                        .DrawItemToThisArea(g, new_rect2)
                    End With
                End If

            End Sub
            ''' <summary>
            ''' New boxes start with a white background.
            ''' </summary>
            Public Sub New()
                Me.BgColor = Color.White
            End Sub
        End Class
        ''' <summary> アクション つながり </summary>
        Public Class CItemLine
            Inherits CComBoxviewItemArrow

        End Class

    End Class
End Namespace
