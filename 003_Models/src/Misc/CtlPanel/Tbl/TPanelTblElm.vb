' Hosts a single child control and stretches it to fill this element, leaving a two-pixel gap on
' the right and bottom. Assigning Item swaps the child, and each resize fits it again. A right
' mouse press on the element raises RightClick with the press position.
#Region "TPanelTblElm"

Imports System.Windows.Forms
Imports Util

Namespace Misc.CtlPanel.Tbl
Public Class TPanelTblElm
    Inherits TCtrlBase
#Region "Attributes"
    Private m_oItem As TCtrlBase
#End Region
#Region "Properties"
    Public Property Item() As TCtrlBase
        Get
            Return Me.m_oItem
        End Get
        Set(ByVal value As TCtrlBase)
            Me.SuspendLayout()
            If Me.m_oItem IsNot Nothing Then
                ' The previous child is detached so the element holds only the newest item.
                Me.Controls.Remove(Me.m_oItem)
            End If
            Me.m_oItem = value
            Me.m_oItem.Location = New Point(0, 0)
            Me.pResize()
            Me.Controls.Add(Me.m_oItem)
            Me.ResumeLayout()
        End Set
    End Property
#End Region
#Region "Methods"
    Private Sub pResize()
        If Me.m_oItem IsNot Nothing Then
            With Me.m_oItem
                ' The child is anchored at its own Left and Top; for example, a 200x100 client
                ' area with the child at 0,0 gives it 198x98.
                .Size = New Drawing.Size(Me.ClientSize.Width - .Left - 2, Me.ClientSize.Height - .Top - 2)
            End With
        End If
    End Sub
#End Region
#Region "Events"
    Public Event RightClick(ByVal v_oElm As TPanelTblElm, ByVal v_pntPos As Point)

    Private Sub TPanelTblElm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The point is relative to this element, as MouseEventArgs gives it.
            RaiseEvent RightClick(Me, e.Location)
        End If
    End Sub

    Private Sub TListElm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.SuspendLayout()
        Me.pResize()
        Me.ResumeLayout()
    End Sub
#End Region

End Class
End Namespace
#End Region
