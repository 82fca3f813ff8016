' Edits a priority level range in one panel. SetRange loads the start and end levels and the
' up-high flag into the text boxes and combo, and GetRangeInfo writes the user's edits back into
' the same kind of object. The combo key 1 stands for up-high and 0 for the other direction, and
' the label beside the end box is kept in step with that key. DtChk must pass before values read
' from the panel are used.
Option Explicit On
Imports Models.Mdl
Imports Util
Imports Util.CLogMgr

Public Class TComPnlIntLvlRng
    Inherits TComCtrlDef

    #Region "指定オブジェクトを持つコントロールデータの設定と取得"

    Public Enum EItem
        UPHIGH_SW
        RNG_FROM
        RNG_TO
    End Enum

    #End Region

    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.Ctl.Com.Priority")

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Sets combo key 1 for up-high and 0 otherwise, and sets the end label to match, so the panel
    ''' shows the same state the Selected handler would show.
    ''' </summary>
    Public Sub SetRange(ByVal v_oRangeInfo As CSubIntLvlRng)
        With v_oRangeInfo
            txtRangeS.Text = .RangeStart
            txtRangeE.Text = .RangeEnd

            If .IsUpHigh Then
                cmbRankS.SelectedKey = 1
                lblRankE.Text = CComWordRes.Inst.HIGH
            Else
                cmbRankS.SelectedKey = 0
                lblRankE.Text = CComWordRes.Inst.LOW
            End If
        End With
    End Sub
    ''' <summary>
    ''' Any combo key other than 1, including no selection, is stored as IsUpHigh False.
    ''' </summary>
    Public Sub GetRangeInfo(ByVal v_oRangeInfo As CSubIntLvlRng)
        With v_oRangeInfo
            .RangeStart = txtRangeS.Text
            .RangeEnd = txtRangeE.Text

            If cmbRankS.SelectedKey = 1 Then
                .IsUpHigh = True
            Else
                .IsUpHigh = False
            End If
        End With
    End Sub

    Public Sub SetFocus(v_eItem As EItem)
        Select Case v_eItem
            Case EItem.UPHIGH_SW
                cmbRankS.Focus()
            Case EItem.RNG_FROM
                txtRangeS.Focus()
            Case EItem.RNG_TO
                txtRangeE.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the end label in step with the user's choice, because SetRange only sets it once on
    ''' load.
    ''' </summary>
    Private Sub cmbRankS_Selected(v_iIdx As Integer, v_oData As Object) Handles cmbRankS.Selected
        If cmbRankS.SelectedKey = 1 Then
            lblRankE.Text = CComWordRes.Inst.HIGH
        Else
            lblRankE.Text = CComWordRes.Inst.LOW
        End If
    End Sub
    ''' <summary>
    ''' Both boxes must be non-empty before CInt runs. The start may equal the end. For example, a
    ''' start of 5 and an end of 3 shows a warning, focuses the start box and returns False.
    ''' </summary>
    Public Overrides Function DtChk() As Boolean
        If pNullChk(txtRangeS, CComWordRes.Inst.RANGE_START) = False Then
            Return False
        End If
        If pNullChk(txtRangeE, CComWordRes.Inst.RANGE_END) = False Then
            Return False
        End If

        Dim iStartLvl As Integer = CInt(txtRangeS.Text)
        Dim iEndLvl As Integer = CInt(txtRangeE.Text)

        If iStartLvl > iEndLvl Then
            CMsgMgr.ViewWarn(CComTmgMsgRes.INVALID_PRIORITY_RANGE, "", "", "")
            txtRangeS.HighlightAndFocus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Fills the labels from the word resources and loads the level kinds into the combo; the keys
    ''' 0 and 1 used above come from this list.
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        With CComWordRes.Inst
            lblWave2.Text = .WAVE
            lblWave1.Text = .WAVE
            lblRange.Text = .RANGE_OF_LEVEL
            lblRank.Text = .PRIORITY
        End With

        cmbRankS.SetSelectData(TComCmbEnum.EEnumKind.LEVEL_KIND)
    End Sub

End Class
