''' <summary>
''' A dialog for editing a memo, built on a base form that calls these overrides. pSetDataInfoToForm
''' hands the data to the embedded memo panel's SetInfo, and pSetFormInfoToData reads it back
''' through GetInfo. Validation always passes, updating is left to the base form, and the panel is
''' kept filling the client area.
''' </summary>
Public Class FrmLogicExpMemo


    '========================================
    'コンストラクタ
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    '########################################
    'フォーム定義
    Protected Overrides Sub pLoadRes()

        ' Base resources load first; setting the title afterwards replaces any caption the base
        ' applied.
        MyBase.pLoadRes()

        ' The title is fixed English text and does not follow the language setting.
        Me.Text = "Memo"

    End Sub

    '########################################
    'データセット

    '========================================
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)

        ' The base form handles the data first, then the panel is filled.
        MyBase.pSetDataInfoToForm(v_oData)

        With pnlMemo
            ' The data must be a CSubChrtMemoInf, or the cast throws.
            .SetInfo(CType(v_oData, Mdl.CSubChrtMemoInf))
        End With

    End Sub

    '========================================
    Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)

        MyBase.pSetFormInfoToData(v_oData)


        With pnlMemo
            ' Copies the panel text back into the same memo object the form was given.
            .GetInfo(CType(v_oData, Mdl.CSubChrtMemoInf))
        End With

    End Sub

    '########################################
    'データチェック

    '========================================
    'データのチェックを行う
    '戻り値：変更内容
    Protected Overrides Function pDtChk() As Boolean
        ' Free text, so there is nothing to reject.
        Return True
    End Function


    '########################################
    '更新処理


    '========================================
    Protected Overrides Function pUpdateOprt(ByVal v_bAsNew As Boolean) As Boolean
        ' No memo-specific update step; the base result is returned unchanged.
        pUpdateOprt = MyBase.pUpdateOprt(v_bAsNew)
    End Function


    Private Sub FrmLogicExpMemo_Resize(
                        ByVal sender As Object,
                        ByVal e As System.EventArgs
                        ) Handles MyBase.Resize

        With pnlMemo
            .Location = New Point(0, 0)
            ' Resizing the form stretches the panel, whose own resize handler then stretches its
            ' text box.
            .Size = Me.ClientSize
        End With

    End Sub

End Class
