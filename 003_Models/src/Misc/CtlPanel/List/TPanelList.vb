' Stacks a vertical list of panels that fill the client area, each holding one child control, and
' lets the user drag a panel's lower edge to change its height. Panels are created by pAddListElm,
' kept in order in m_lstElmList, and placed top-to-bottom by pResetLayout, which also stretches
' the last panel down to the client bottom. While the left button is held, pChildMouseMove grows
' or shrinks the dragged panel. pChildMouseUp then takes the growth back from the panel below and
' re-stacks everything through AjustPanel. The drag state lives in the three m_iMoving/m_pnlNext
' fields shared by those two handlers.
Imports System.Windows.Forms
Imports Util

Namespace Misc.CtlPanel.List
Public Class TPanelList
    Inherits TCtrlBase

    ''' <summary>
    ''' Panels in top-to-bottom order; list position is also display order.
    ''' </summary>
    Private m_lstElmList As New CList

    ''' <summary>
    ''' Last mouse Y seen during a drag, in panel coordinates; 0 means no drag is in progress, so a
    ''' drag that starts exactly at Y = 0 is only registered on the next move.
    ''' </summary>
    Private m_iMovingY As Integer = 0
    ''' <summary>
    ''' Y where the current drag began, so mouse-up can compute the total change.
    ''' </summary>
    Private m_iMovingDefY As Integer = 0
    ''' <summary>
    ''' Panel below the one being dragged, used to keep the dragged panel's bottom at least 10
    ''' pixels above this panel's bottom.
    ''' </summary>
    Private m_pnlNext As TPanelListElm

    ''' <summary>
    ''' Copied into each panel only when it is created, so setting ResizingColor later leaves
    ''' existing panels unchanged.
    ''' </summary>
    Private m_clrResizingColor As Drawing.Color = Drawing.Color.LightYellow

    ''' <summary>
    ''' Appends one panel per height without clearing existing panels or re-stacking; heights under
    ''' 5 become 30.
    ''' </summary>
    Public Sub SetRowCellSize(ByVal v_iaHeights() As Integer)
        For Each iHeight As Integer In v_iaHeights
            Me.pAddListElm(iHeight)
        Next
    End Sub

    Public Sub AddItem(ByVal v_oItem As TCtrlBase)
        ' The new panel starts at 30 pixels, and room is then taken from panels above. Scanning
        ' from the second-to-last upward, the first panel taller than 60 gives up 30 pixels.
        Dim oAdded As TPanelListElm = Me.pAddListElm(30)
        oAdded.Item = v_oItem

        Dim iThreshold As Integer = oAdded.Height * 2
        Dim oPnl As TPanelListElm
        Dim bSubstracted As Boolean = False
        With m_lstElmList
            For i As Integer = .Count - 2 To 0 Step -1
                oPnl = DirectCast(.Item(i), TPanelListElm)
                If oPnl.Height > iThreshold Then
                    oPnl.Height -= oAdded.Height
                    bSubstracted = True
                    Exit For
                End If
                oPnl = Nothing
            Next
            '------------------------------------------------------------------------
            '   閾値を超えるセルが存在しない場合には均等に値を減算する
            '------------------------------------------------------------------------
            If bSubstracted = False Then
                ' Fallback: with 3 panels, CInt(30 / 3) = 10, so every panel taller than 10,
                ' including the new one, loses 10.
                iThreshold = CInt(oAdded.Height / .Count)
                For i As Integer = 0 To .Count - 1
                    oPnl = DirectCast(.Item(i), TPanelListElm)
                    If oPnl.Height > iThreshold Then
                        oPnl.Height -= iThreshold
                    End If
                    oPnl = Nothing
                Next
            End If
        End With

        Me.pResetLayout(0)
    End Sub

    ''' <summary>
    ''' The index must be valid; GetItemPanel returns the panel itself, so the cast back cannot
    ''' change its type.
    ''' </summary>
    Public Sub SetItem(ByVal v_iIdx As Integer, ByVal v_oItem As TCtrlBase)
        DirectCast(Me.GetItemPanel(v_iIdx), TPanelListElm).Item = v_oItem
    End Sub

    ''' <summary>
    ''' Matches on the panel's Item, not the panel, then closes the gap from the removed position.
    ''' </summary>
    Public Sub RemoveItem(ByVal v_oItem As TCtrlBase)
        Dim oPnlRes As TPanelListElm = Nothing

        Dim iRes As Integer = 0
        Dim oElm As TPanelListElm
        With m_lstElmList
            For i As Integer = 0 To .Count - 1
                oElm = DirectCast(.Item(i), TPanelListElm)
                If oElm.Item.Equals(v_oItem) Then
                    .Remove(i)
                    oPnlRes = oElm
                    iRes = i
                    Exit For
                End If
            Next
        End With

        ' After the removal, index iRes holds the panel that was below, so re-stacking from it
        ' moves it and all following panels up.
        Me.pResetLayout(iRes)

        RemoveHandler oPnlRes.MouseMove, AddressOf Me.pChildMouseMove
        RemoveHandler oPnlRes.MouseUp, AddressOf Me.pChildMouseUp
        MyBase.Controls.Remove(oPnlRes)

        If m_lstElmList.Count > 0 Then
            ' Only the bottom panel carries NoBottomBargin = True, matching what pAddListElm sets.
            DirectCast(m_lstElmList.LastItem, TPanelListElm).NoBottomBargin = True
        End If
    End Sub

    Public Function GetItem(ByVal v_iIdx As Integer) As TCtrlBase
        Return DirectCast(m_lstElmList.Item(v_iIdx), TPanelListElm).Item
    End Function

    Public Function GetItemPanel(ByVal v_iIdx As Integer) As TCtrlBase
        Return DirectCast(m_lstElmList.Item(v_iIdx), TPanelListElm)
    End Function

    ''' <summary>
    ''' An empty list gives a zero-length array, because the upper bound is -1.
    ''' </summary>
    Public Function GetHeightAry() As Integer()
        Dim ary(m_lstElmList.Count - 1) As Integer
        With m_lstElmList
            For i As Integer = 0 To .Count - 1
                ary(i) = DirectCast(.Item(i), TPanelListElm).Height
            Next
        End With
        Return ary
    End Function

    ''' <summary>
    ''' Detaches and removes every panel; the list is empty afterwards and the control can be
    ''' refilled.
    ''' </summary>
    Public Sub Term()
        With m_lstElmList
            While .Count > 0
                Dim oPnl As TPanelListElm = DirectCast(.Remove(0), TPanelListElm)
                RemoveHandler oPnl.MouseMove, AddressOf Me.pChildMouseMove
                RemoveHandler oPnl.MouseUp, AddressOf Me.pChildMouseUp
                MyBase.Controls.Remove(oPnl)
            End While
        End With
    End Sub

    '---------------------------------------------
    '概観チェック
    '   Format後にも使用可
    '   全てのパネルが同一の高さを持っている場合には、
    '   パネルの個数とクライアントの大きさから高さをそろえる
    '---------------------------------------------
    Public Sub AjustPanel()
        ' Widths are refit to the client width minus Left minus 1, whether or not the heights are
        ' equal.
        If m_lstElmList.Count = 0 Then Exit Sub

        Dim bEqual As Boolean
        Dim iH As Integer
        MyBase.SuspendLayout()

        bEqual = True
        iH = -1
        For Each oPnl As TPanelListElm In m_lstElmList
            If iH > 0 Then
                If iH <> oPnl.Height Then bEqual = False
            Else
                iH = oPnl.Height
            End If

            If oPnl.Width <> MyBase.ClientSize.Width - oPnl.Left - 1 Then
                oPnl.Width = MyBase.ClientSize.Width - oPnl.Left - 1
            End If
        Next

        Dim oLastPnl As TPanelListElm = DirectCast(m_lstElmList.LastItem, TPanelListElm)

        If bEqual Then
            ' Equal heights are recomputed from the client size, e.g. height 301 with 3 panels
            ' gives 300 / 3 - 2 = 98.
            iH = CInt((MyBase.ClientSize.Height - 1) / m_lstElmList.Count - 2)
            For Each oPnl As TPanelListElm In m_lstElmList
                If oPnl.Height <> iH Then
                    oPnl.Height = iH
                End If
            Next

            Me.pResetLayout(0)
        Else
            With oLastPnl
                ' Unequal heights: only the last panel changes, set to reach the client bottom.
                ' This can shrink or grow it, but only when more than 2 pixels remain below its
                ' top.
                If MyBase.ClientSize.Height - .Top > 2 Then
                    .Height = MyBase.ClientSize.Height - .Top
                End If
            End With
        End If

        MyBase.ResumeLayout()
    End Sub

    Private Function pAddListElm(ByVal v_iHeight As Integer) As TPanelListElm
        Dim o_pnlLast As TPanelListElm = Nothing
        Dim oPnl As New TPanelListElm

        With oPnl
            .ResizingColor = m_clrResizingColor
            ' Heights under 5 fall back to 30, the same default AddItem uses.
            If v_iHeight < 5 Then
                .Height = 30
            Else
                .Height = v_iHeight
            End If

            If m_lstElmList.Count > 0 Then
                o_pnlLast = DirectCast(m_lstElmList.LastItem, TPanelListElm)
                .Location = New Point(o_pnlLast.Left, o_pnlLast.Bottom)
            Else
                .Location = New Point(0, 0)
            End If
            .Width = MyBase.ClientSize.Width - .Left
        End With
        m_lstElmList.Add(oPnl, Nothing)

        AddHandler oPnl.MouseMove, AddressOf Me.pChildMouseMove
        AddHandler oPnl.MouseUp, AddressOf Me.pChildMouseUp

        ' The newest panel becomes the bottom one, so the previous bottom panel loses the flag.
        oPnl.NoBottomBargin = True
        If o_pnlLast IsNot Nothing Then
            o_pnlLast.NoBottomBargin = False
        End If
        MyBase.Controls.Add(oPnl)
        Return oPnl
    End Function

    ''' <summary>
    ''' Places panels from v_iStart on, each directly under its predecessor at the same Left; panels
    ''' above v_iStart are left untouched. If v_iStart equals Count, the loop is skipped and only
    ''' the last panel is stretched.
    ''' </summary>
    Private Sub pResetLayout(ByVal v_iStart As Integer)
        MyBase.SuspendLayout()
        With m_lstElmList
            Dim oPnlPrev As TCtrlBase = Nothing
            If v_iStart > 0 Then
                oPnlPrev = DirectCast(.Item(v_iStart - 1), TCtrlBase)
            End If

            For i As Integer = v_iStart To .Count - 1
                Dim oPnlCur As TCtrlBase = DirectCast(.Item(i), TCtrlBase)
                If i = 0 Then
                    oPnlCur.Location = New Point(0, 0)
                Else
                    oPnlCur.Location = New Point(oPnlPrev.Left, oPnlPrev.Bottom)
                End If
                oPnlPrev = oPnlCur
            Next

            ' The last placed panel is only stretched, never shrunk, to fill the remaining client
            ' height.
            If oPnlPrev IsNot Nothing AndAlso oPnlPrev.Bottom < MyBase.ClientSize.Height Then
                oPnlPrev.Height = MyBase.ClientSize.Height - oPnlPrev.Top
            End If
        End With
        MyBase.ResumeLayout()
    End Sub


    Private Sub pChildMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim oPnl As TPanelListElm = DirectCast(sender, TPanelListElm)
        ' The bottom panel has no panel below to trade height with, so it shows no resize cursor
        ' and cannot be dragged.
        If DirectCast(m_lstElmList.LastItem, TPanelListElm).Equals(oPnl) Then
            Exit Sub
        End If
        Cursor.Current = Cursors.SizeNS
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The first move with the button down only records the start point and the neighbour;
            ' later moves resize.
            If m_iMovingY = 0 Then
                m_iMovingY = e.Y
                m_iMovingDefY = e.Y
                With m_lstElmList
                    Dim iIdx As Integer = .GetIdxByObj(oPnl)
                    If iIdx < .Count - 1 Then
                        m_pnlNext = DirectCast(.Item(iIdx + 1), TPanelListElm)
                    Else
                        m_pnlNext = Nothing
                    End If
                End With
            Else
                Dim iDistance As Integer = e.Y - m_iMovingY
                If iDistance = 0 Then
                    Exit Sub
                End If
                ' A panel never shrinks below 10 pixels. The neighbour is not moved during the
                ' drag, so the two panels overlap until mouse-up.
                If oPnl.Height + iDistance < 10 Then
                    Exit Sub
                End If
                If m_pnlNext Is Nothing Then
                Else
                    If oPnl.Bottom + iDistance > m_pnlNext.Bottom - 10 Then
                        Exit Sub
                    End If
                End If
                m_iMovingY = e.Y
                With oPnl
                    .Height += iDistance
                End With
            End If
        Else
        End If
    End Sub

    Private Sub pChildMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Total drag distance; resetting m_iMovingY ends the drag for the next press.
            Dim iDistance As Integer = m_iMovingY - m_iMovingDefY
            m_iMovingY = 0

            Dim oPnl As TPanelListElm = DirectCast(sender, TPanelListElm)

            Dim iIdx As Integer = 0
            With m_lstElmList
                For i As Integer = 0 To .Count - 1
                    If DirectCast(.Item(i), TPanelListElm).Equals(oPnl) Then
                        ' iIdx points at the panel below the dragged one; it equals Count if the
                        ' dragged panel was last.
                        iIdx = i + 1
                        Exit For
                    End If
                Next

                ' Only growth is taken from the neighbour; after a shrink, re-stacking lifts the
                ' neighbour and AjustPanel refits the last panel.
                If iDistance > 0 Then
                    If iIdx < .Count Then
                        With DirectCast(.Item(iIdx), TPanelListElm)
                            .Height -= iDistance
                        End With
                    End If
                End If
                Me.pResetLayout(iIdx)
                Me.AjustPanel()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Widths follow every resize, but heights are redistributed only when more than 10 pixels sit
    ''' empty below the last panel.
    ''' </summary>
    Private Sub TListSub_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If m_lstElmList.Count = 0 Then Exit Sub
        MyBase.SuspendLayout()
        For Each oPnl As TCtrlBase In m_lstElmList
            If oPnl.Width <> MyBase.ClientSize.Width - oPnl.Left - 1 Then
                oPnl.Width = MyBase.ClientSize.Width - oPnl.Left - 1
            End If
        Next
        MyBase.ResumeLayout()


        Dim oLastPnl As TCtrlBase = DirectCast(m_lstElmList.LastItem, TCtrlBase)
        If MyBase.ClientSize.Height - oLastPnl.Bottom > 10 Then
            Me.AjustPanel()
        End If
    End Sub

    Public ReadOnly Property ItemCnt() As Integer
        Get
            Return m_lstElmList.Count
        End Get
    End Property

    Public Property ResizingColor() As Drawing.Color
        Get
            Return m_clrResizingColor
        End Get

        Set(ByVal value As Drawing.Color)
            m_clrResizingColor = value
        End Set
    End Property

End Class

End Namespace
