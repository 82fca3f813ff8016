' A panel that hosts one child control, keeps it sized to the panel's client area, and highlights
' the panel's background while the mouse is over it. Setting Item swaps the hosted control, and
' each resize resizes the child again.
Option Strict On

Imports Util
Namespace Misc.CtlPanel.List
Public Class TPanelListElm
    Inherits TCtrlBase

    Private m_oItem As TCtrlBase

    ''' <summary>
    ''' When False, the child is left two pixels short of the bottom edge.
    ''' </summary>
    Private m_bNoBottomBargin As Boolean = False
    Private m_clrResizingColor As Drawing.Color = Color.LightYellow
    ''' <summary>
    ''' Holds the background color in use before highlighting, so that MouseLeave can restore it.
    ''' </summary>
    Private m_clrBaseColor As Drawing.Color

    Public Property NoBottomBargin() As Boolean
        Get
            Return m_bNoBottomBargin
        End Get
        Set(ByVal value As Boolean)
            m_bNoBottomBargin = value
        End Set
    End Property

    Public Property Item() As TCtrlBase
        Get
            Return m_oItem
        End Get
        Set(ByVal value As TCtrlBase)
            ' Layout is suspended so that removing, resizing and adding the control are laid out
            ' in one pass; any exception from Add is ignored.
            SuspendLayout()

            If m_oItem IsNot Nothing Then
                Controls.Remove(m_oItem)
            End If

            m_oItem = value

            If m_oItem IsNot Nothing Then pSetItemSize()
            Try
                Controls.Add(m_oItem)

            Catch ex As Exception
            End Try

            ResumeLayout()
        End Set
    End Property

    Public Property ResizingColor() As Drawing.Color
        Get
            Return m_clrResizingColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_clrResizingColor = value
        End Set
    End Property

    Private Sub pSetItemSize()
        Dim oRect As Size = ClientSize
        If m_bNoBottomBargin Then
            m_oItem.Size = New Size(oRect.Width, oRect.Height)
        Else
            m_oItem.Size = New Size(oRect.Width, oRect.Height - 2)
        End If
    End Sub

    Private Sub TPanelListElm_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        BackColor = m_clrBaseColor
    End Sub

    Private Sub TPanelListElm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' This guard keeps the highlight color from being saved as the base color when the mouse
        ' keeps moving.
        If BackColor = m_clrResizingColor Then Return

        m_clrBaseColor = BackColor
        BackColor = m_clrResizingColor
    End Sub

    Private Sub TPanelListElm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize can fire before any item has been assigned.
        If m_oItem Is Nothing Then Return

        pSetItemSize()
    End Sub

End Class
End Namespace
