''' <summary>
''' 要素入力画面で使用するコメントIDフィールド
''' ID（id）、名称（nm）2個
''' </summary>
Public Class TPnlComIdNm
    Inherits TComCtrlDef
    Public Event EditEnd(ByVal v_oPanel As TPnlComIdNm)

    Public ReadOnly Property Id() As String
        Get
            ' Id reads txtNm, which SetInfo fills from the element's Nm.
            Return Me.txtNm.Text
        End Get
    End Property
    Public ReadOnly Property Nm() As String
        Get
            ' Nm reads txtDscn, which SetInfo fills from the element's Dscn.
            Return Me.txtDscn.Text
        End Get
    End Property

    ''' <summary>
    ''' 言語情報反映
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        ' Base resources load first, then the two labels take their captions from the word
        ' resources.
        Call MyBase.pLoadRes()
        With Models.Mdl.CWordRes.Inst
            Me.lblID.Text = .ID
            Me.lblDscn.Text = .NM
        End With
    End Sub

    ''' <summary>
    ''' 画面反映
    ''' </summary>
    Public Sub SetInfo(ByVal v_mdlElm As Models.Mdl.CBaseElm)
        With v_mdlElm
            Me.txtNm.Text = .Nm
            ' The loaded value is kept in Tag so IdIsModified and IsModified can compare the
            ' current text with it.
            Me.txtNm.Tag = .Nm   'リセット用
            Me.txtDscn.Text = .Dscn
            Me.txtDscn.Tag = .Dscn   'リセット用
        End With
    End Sub

    ''' <summary>
    ''' データ反映
    ''' </summary>
    Public Sub GetInfo(ByVal v_mdlElm As Models.Mdl.CBaseElm)
        ' Both boxes are written back without validation, because ChkValid is a separate call.
        v_mdlElm.Nm = Me.txtNm.Text
        v_mdlElm.Dscn = Me.txtDscn.Text
    End Sub

    ''' <summary>
    ''' ID変更有チェック
    ''' </summary>
    Public Function IdIsModified() As Boolean
        With Me.txtNm
            If .Text <> .Tag Then
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' IDエリアにフォーカスをセットする
    ''' </summary>
    Public Sub SelectIdPanel()
        Call Me.txtNm.HighlightAndFocus()
    End Sub

    ''' <summary>
    ''' 変更有チェック
    ''' </summary>
    Public Function IsModified() As Boolean
        ' A changed ID returns True at once, and the description is checked only when the ID is
        ' unchanged.
        If IdIsModified() = True Then
            Return True
        End If
        With Me.txtDscn
            If .Text <> .Tag Then
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    Public Overrides Function ChkValid() As Boolean
        ' Only the ID box is required, so an empty description passes.
        If Me.txtNm.IsSet = False Then
            Call Me.txtNm.HighlightAndFocus
            Call Util.CMsgMgr.ViewWarn(CComMsgRes.NOT_INPUT, Me.lblID.Text, "", "")
            Return False
        End If
        Return True
    End Function

    '＝＝＝＝＝イベント処理＝＝＝＝＝
    Private Sub btnClose_BtnClick(ByVal sender As Object) Handles btnClose.BtnClick
        ' The panel passes itself with EditEnd so the handler can query it.
        RaiseEvent EditEnd(Me)
    End Sub

End Class
