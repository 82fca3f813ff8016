' List of CRect areas that also rebuilds the object graph between areas and lines after loading.
' SetPosDataLink turns key-only placeholders into real objects by looking them up in this list:
' parent areas of areas and lines, and each line's From/To areas. It also registers each line in
' its endpoint area's out/in list. SetPosDataLinkWithLinkData runs that resolution before asking
' every area and line to set its own model links. DbgChkPosLink checks the resulting two-way
' links, and the remaining methods create view blocks, swap rectangles and remap clone links.
Option Strict On

Imports System.Drawing
Imports BoxView
Imports CodeStruct
Imports Util


Namespace Mdl.Pos
'''<summary>
'''位置領域を管理するクラス
'''</summary>

Partial Public Class CRectList
  Inherits CFigureList

#Region "定数定義"
#End Region

#Region "メンバー変数の定義"
  Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Pos.Area.Acs")
#End Region

#Region "メソッド実装"

#Region "要素生成"
  Protected Overrides Function pGetNewRec() As CBaseElm
    ' Factory used by the base list so new elements are CRect instances.
    Return CRect.GetNewRec
  End Function
#End Region

#Region "値設定"
#Region "位置、線リンク（矢印リンク）"

  ''' <summary>
  ''' 持っている情報に線情報追加
  ''' </summary>
  ''' <param name="v_acsPosDirList"></param>
  ''' <remarks></remarks>
  Public Sub SetPosDataLink(ByVal v_acsPosDirList As CLineList)
    Dim l_recPosArea As CRect

    For l_ix As Integer = 0 To Count - 1
      l_recPosArea = DirectCast(GetElm(l_ix), CRect)

      '単一参照(1対1 or 1対1:存在を定義可能)

      '自分のリンク情報を設定
      l_recPosArea.SetMdlLink(v_acsPosDirList)

      '親情報はこっちのお仕事
      'ないかもしれないのでチェックは必要
      If Not IsNothing(l_recPosArea.ParentPosArea) Then
        'シリアライズされた参照を元に戻す
        If l_recPosArea.ParentPosArea.Key.Length > 0 Then
          ' GetRecByKey may return Nothing when the key is not in this list, which also clears the
          ' parent link.
          l_recPosArea.ParentPosArea = DirectCast(GetRecByKey(l_recPosArea.ParentPosArea.Key), CRect)
        Else
          ' A placeholder with an empty key means no parent.
          l_recPosArea.ParentPosArea = Nothing   '見つからなかった場合はNothingに設定(無効化)
        End If
      End If
    Next

    With v_acsPosDirList
      For l_ix As Integer = 0 To .Count - 1
        Dim l_recDir As CLine = DirectCast(.GetElm(l_ix), CLine)

        'リンク情報を作る
        If Not IsNothing(l_recDir.ParentPosArea) Then
          If l_recDir.ParentPosArea.Key.Length > 0 Then
            l_recDir.ParentPosArea = DirectCast(GetRecByKey(l_recDir.ParentPosArea.Key), CRect)
          Else
            l_recDir.ParentPosArea = Nothing   '見つからなかった場合はNothingに設定(無効化)
          End If
        End If

        If Not IsNothing(l_recDir.PosAreaFrom) Then
          ' Width+Height of 0 marks an unresolved key-only placeholder; an endpoint that already
          ' has a size is taken as resolved and left alone.
          If l_recDir.PosAreaFrom.Area.Width + l_recDir.PosAreaFrom.Area.Height = 0 Then
            'この時点では空(初期化されていない)

            Dim l_recArea As CRect = DirectCast(GetRecByKey(l_recDir.PosAreaFrom.Key), CRect)

            If IsNothing(l_recArea) Then
              l_recDir.PosAreaFrom = Nothing
            Else
              ' The back-link is added only when absent, so running this again does not duplicate
              ' entries.
              If Not l_recArea.PosDirOutList.ElmExists(l_recDir) Then
                'エラーにはしない
                l_recArea.PosDirOutList.AddRec(l_recDir)
              End If

              l_recDir.PosAreaFrom = l_recArea

            End If
          End If
        End If
        If Not IsNothing(l_recDir.PosAreaTo) Then
          ' Same resolution for the destination end, registering the line in the area's incoming
          ' list instead.
          If l_recDir.PosAreaTo.Area.Width + l_recDir.PosAreaTo.Area.Height = 0 Then
            Dim l_recArea As CRect = DirectCast(GetRecByKey(l_recDir.PosAreaTo.Key), CRect)
            If IsNothing(l_recArea) Then
              l_recDir.PosAreaTo = Nothing
            Else
              If Not l_recArea.PosDirInList.ElmExists(l_recDir) Then
                'エラーにはしない
                l_recArea.PosDirInList.AddRec(l_recDir)
              End If

              l_recDir.PosAreaTo = l_recArea
            End If
          End If
        End If
      Next
    End With

  End Sub

#End Region

#Region "領域へのリンク設定 クローン"
  Public Overloads Sub SetCloneDataLink(ByVal v_acsPosDirList As CLineList, ByVal v_bReverse As Boolean)
    ' Remaps the elements first, then parent-area references inside this list, then parent-area
    ' references of the lines, all in the same direction.
    Call SetCloneDataLink(v_bReverse)
    UpdateParentFromCloneLink(Me, v_bReverse)
    v_acsPosDirList.UpdateParentFromCloneLink(Me, v_bReverse)

  End Sub
#End Region


#Region "描画情報設定"
  ''' <summary>
  ''' 情報管理ビューに情報を追加する
  ''' </summary>
  ''' <param name="v_acsPosDirList"></param>
  ''' <remarks></remarks>
  Public Sub SetPosDataLinkWithLinkData(ByVal v_acsPosDirList As CLineList)
    ' References must be resolved to real objects before each element's SetMdlLink runs, in this
    ' list and then in the line list.
    Call SetPosDataLink(v_acsPosDirList)

    For l_ix As Integer = 0 To Count - 1
      GetLinkRec(l_ix).SetMdlLink()
    Next

    With v_acsPosDirList
      For l_ix As Integer = 0 To .Count - 1
        .GetLinkRec(l_ix).SetMdlLink()
      Next
    End With
  End Sub
#End Region

#End Region

  Public Sub MakeViewItem(ByVal v_oItemMgr As CElmMgr, ByVal v_oItemCreator As CElmCreator)
    Dim l_oBlc As CElm

    For Each l_recPos As CFigure In Me
      l_oBlc = v_oItemCreator.GetNewBlock()
      ' The block is attached before InitDispObj so that overrides can reach it through DispItem.
      l_recPos.DispItem = l_oBlc

      'ローカル情報初期化(ハイライト対象領域)
      l_recPos.InitDispObj()

      '表示要素管理クラスに追加
      v_oItemMgr.AddItem(l_oBlc)
    Next
  End Sub

#Region "位置情報の入れ替え"
  ''' <summary>
  ''' 位置とサイズの変更
  ''' </summary>
  ''' <param name="v_recPos1">入れ替え対象1</param>
  ''' <param name="v_recPos2">入れ替え対象2</param>
  ''' <remarks>
  ''' [座標情報]の入れ替え
  ''' </remarks>
  Public Overrides Sub SwapPos(ByVal v_recPos1 As CFigure, ByVal v_recPos2 As CFigure)
    Dim l_recData1, l_recData2 As CRect
    Dim l_rctWork As Rectangle

    l_recData1 = DirectCast(v_recPos1, CRect)
    l_recData2 = DirectCast(v_recPos2, CRect)

    ' Only the Area rectangles are exchanged; keys, links and parents stay with their original
    ' objects.
    l_rctWork = l_recData1.Area
    l_recData1.Area = l_recData2.Area
    l_recData2.Area = l_rctWork
  End Sub
#End Region

#Region "位置情報の修正"

  Public Sub CorrectPosLink(ByVal v_acsDirList As CLineList)
    For i_iRecIx As Integer = 0 To Count - 1
      ' Each area corrects its own links against the shared line list.
      DirectCast(GetElm(i_iRecIx), CRect).CorrectPosLink(v_acsDirList)
    Next
  End Sub
#End Region

#Region "デバッグ用処理:へその緒の接続状態をチェック"
  ''' <param name="v_acsPosDirList"></param>
  ''' <remarks></remarks>
  Public Sub DbgChkPosLink(ByVal v_acsPosDirList As CLineList)
    ' Checks that every line in an area's incoming list is in the line list and ends at that area,
    ' that every outgoing line starts there, and that the parent area is in this list; it stops at
    ' the first failure.
    For i_iRecIx As Integer = 0 To Count - 1
      Dim l_recPosArea As CRect = CType(GetElm(i_iRecIx), CRect)

      'FROMのおへその緒をチェック
      With l_recPosArea.PosDirInList
        For l_ix As Integer = 0 To .Count - 1
          Dim l_recDir As CLine = DirectCast(.GetElm(l_ix), CLine)

          If Not v_acsPosDirList.ElmExistsByObj(l_recDir) Then
            pExceptionIfDbg("Bad Link in PosDirInList")
            Exit Sub
          End If

          If l_recPosArea.Equals(l_recDir.PosAreaTo) = False Then
            pExceptionIfDbg("Bad Link in recDir.PosAreaFrom")
            Exit Sub
          End If
        Next
      End With

      'TOのおへその緒をチェック
      With l_recPosArea.PosDirOutList
        For l_ix As Integer = 0 To .Count - 1
          Dim l_recDir As CLine = DirectCast(.GetElm(l_ix), CLine)

          If v_acsPosDirList.ElmExistsByObj(l_recDir) = False Then
            pExceptionIfDbg("Bad Link in PosDirOutList")
            Exit Sub
          End If

          If l_recPosArea.Equals(l_recDir.PosAreaFrom) = False Then
            pExceptionIfDbg("Bad Link in recDir.PosAreaFrom")
            Exit Sub
          End If
        Next
      End With

      '親アリアのリンクをチェック
      If Not IsNothing(l_recPosArea.ParentPosArea) Then
        If Not ElmExistsByObj(l_recPosArea.ParentPosArea) Then
          pExceptionIfDbg("PosArea:ParentArea Link in PosAreaAcs.DbgChkPosLink")
          Exit Sub
        End If
      End If
    Next

    ' Second pass from the line side: each line's From, To and parent areas must be objects held
    ' in this list.
    For l_ix As Integer = 0 To v_acsPosDirList.Count - 1
      Dim l_recDir As CLine = DirectCast(v_acsPosDirList.GetElm(l_ix), CLine)

      If Not IsNothing(l_recDir.PosAreaFrom) Then
        'FROM領域の存在チェック
        If Not ElmExistsByObj(l_recDir.PosAreaFrom) Then
          Dim l_recPosArea As CRect = DirectCast(GetRecByKey(l_recDir.PosAreaFrom.Key), CRect)
          pExceptionIfDbg("Bad Link in recDir.PosAreaFrom")
          Exit Sub
        End If
      End If
      If Not IsNothing(l_recDir.PosAreaTo) Then
        'TO領域の存在チェック
        If Not ElmExistsByObj(l_recDir.PosAreaTo) Then
          pExceptionIfDbg("Bad Link in recDir.PosAreaTo")
          Exit Sub
        End If
      End If

      '親アリアのリンクをチェック
      If Not IsNothing(l_recDir.ParentPosArea) Then
        If Not ElmExistsByObj(l_recDir.ParentPosArea) Then
          pExceptionIfDbg("PosDir:ParentArea Link in PosAreaAcs.DbgChkPosLink")
          Exit Sub
        End If
      End If
    Next
  End Sub
#End Region

#Region "デバッグ用処理:エラー時の処理"
  ''' <summary>
  ''' デバッグ例外の発生
  ''' </summary>
  Private Sub pExceptionIfDbg(ByVal v_sMsg As String)
    ' Shows a generic system error through CMsgMgr and does not throw, so callers exit themselves
    ' after calling it.
    CMsgMgr.ViewErr(CComMsgRes.SYS_ERR_END, "", "", "")
  End Sub
#End Region

#End Region


End Class

End Namespace
