' Configures a box-view editor for a field diagram, where new blocks are rounded process boxes
' (CItemPrc) and new arrows are data-flow arrows (CItemDtflw). CanAddThisItem accepts every
' non-arrow item and filters arrows by their linked end blocks, casting each block's LinkObj to
' CField.CArea to read its block kind. An arrow must touch at least one block and cannot loop back
' to the block it starts from. Any end at a STORE block needs a linked block at the other end, and
' store-to-store arrows are refused.
Imports System.Drawing

Namespace Mdl.Worker
Public Class CFieldViewItem
    Inherits CComBoxviewMakeItem
	'コンストラクタ

	Public Sub New()

        MyBase.New()
    End Sub

#Region "プロパティ"

#End Region

#Region "メソッド"
	''' <summary>
	''' New blocks added in this view are rounded process boxes.
	''' </summary>
	Protected Overrides Function pGetNewBlock() As CComBoxviewItemBox
		Return New CItemPrc
	End Function

	Protected Overrides Function pGetNewArrow() As CComBoxviewItemArrow
		Return New CItemDtflw
	End Function

    '	機能：アイテムの追加可否判定
    '	引数：v_oItem:[IN ]追加するアイテム
    '	戻値：追加可否
    '		：True：追加可
    '		：False：追加不可
    '	備考：
    Public Overrides Function CanAddThisItem(ByVal v_oItem As BoxView.CElm) As Boolean

        ' Only arrows are checked; blocks and other items skip straight to the final True.
        If v_oItem.ItemKind = BoxView.CElm.EItemKind.Arrow Then
            Dim DtflwObj As CItemDtflw = v_oItem

            If IsNothing(DtflwObj.LinkBlockStart) And IsNothing(DtflwObj.LinkBlockEnd) Then
                Return False
            End If

            If Not IsNothing(DtflwObj.LinkBlockStart) And Not IsNothing(DtflwObj.LinkBlockEnd) Then
                If DtflwObj.LinkBlockStart.Equals(DtflwObj.LinkBlockEnd) Then
                    Return False
                End If
            End If

            Dim exist_AnotherStore As Boolean = False
            If Not IsNothing(DtflwObj.LinkBlockStart) Then
                ' A STORE start with no end block is refused here, before the end side is
                ' examined.
                If CType(DtflwObj.LinkBlockStart.LinkObj, CField.CArea).BlockKind = CField.CArea.EBlockKind.STORE Then
                    exist_AnotherStore = True
                    If IsNothing(DtflwObj.LinkBlockEnd) Then
                        Return False
                    End If
                End If
            End If

            Dim curr_isStore As Boolean = False
            If Not IsNothing(DtflwObj.LinkBlockEnd) Then
                If CType(DtflwObj.LinkBlockEnd.LinkObj, CField.CArea).BlockKind = CField.CArea.EBlockKind.STORE Then
                    curr_isStore = True
                    If IsNothing(DtflwObj.LinkBlockStart) Then
                        Return False
                    End If
                End If
            End If

            ' For a process start and a STORE end, exist_AnotherStore is False and curr_isStore is
            ' True. Neither branch returns, so the method falls through to True.
            If exist_AnotherStore = False And curr_isStore = False Then
                Return True
            ElseIf exist_AnotherStore = True And curr_isStore = True Then
                Return False
            End If

            DtflwObj = Nothing

        End If

        Return True
    End Function
#End Region

	Public Class CItemPrc
		Inherits CComBoxviewItemBox

		Public Sub New()
			' Text margin and corner arc sizes give the process box its rounded shape.
			TextMargin = 7
			RoundArcW = 30
			RoundArcH = 40
		End Sub
	End Class

	Public Class CItemDtflw
		Inherits CComBoxviewItemArrow
		'コンストラクタ
		Public Sub New()

			MyBase.New()
		End Sub

	End Class
End Class
End Namespace
