' Pairs a numeric time text box with a unit combo. SetData and GetData move values to and from a
' CSubTimeUnit, and Val exposes the time converted to the Msec unit as a string. ChkDt or ChkDt2
' validates the pair. ValueUpdate is raised only once both the time and the unit are set.
Option Explicit On
Imports Models.Mdl
Imports Util
Imports Util.CLogMgr

Public Class TComTimeUnit : Inherits TComCtrlDef


    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.TimeUnit")

    ''' <summary>
    ''' The setter forces unit key 0 and then sets the text, so a value assigned through Val is read
    ''' as being in that unit.
    ''' </summary>
    Public Overrides Property Val As String
        Get
            Return CStr(CalcVal(CComEnumValue.TimeUnit.Msec))
        End Get
        Set(value As String)
            cmbUnit.SelectedKey = 0

            txtTime.Text = value
        End Set
    End Property

    Public Sub ClrDt()
        txtTime.Text = ""
        cmbUnit.SelectedIndex = -1
    End Sub
    Public Sub SetData(ByVal v_recTimeUnit As CSubTimeUnit)
        With v_recTimeUnit
            txtTime.Text = .Time
            cmbUnit.SelectedKey = CType(.Unit, CComEnumValue.TimeUnit)
        End With
    End Sub
    ''' <summary>
    ''' With no unit selected, Unit is stored as -1 instead of a key.
    ''' </summary>
    Public Sub GetData(ByVal v_recTimeUnit As CSubTimeUnit)

        With v_recTimeUnit
            .Time = txtTime.Text
            If cmbUnit.SelectedIndex < 0 Then
                .Unit = -1
            Else
                .Unit = CType(cmbUnit.SelectedKey, CComEnumValue.TimeUnit)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Checks run in order: the time is required, a zero time is rejected with an interval warning,
    ''' and then a unit is required. The first failure returns False.
    ''' </summary>
    Public Function ChkDt(ByVal v_sTimeDscn As String, ByVal v_sUnitDscn As String) As Boolean

        If pNullChk(txtTime, v_sTimeDscn) = False Then
            Return False
        End If

        If txtTime.Text = 0 Then
            CMsgMgr.ViewWarn(CComTmgMsgRes.INVALID_INTERVAL, "", "", "")
            txtTime.HighlightAndFocus()
            Return False
        End If

        If pNullChk(cmbUnit, v_sUnitDscn) = False Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' The unit is required only when a time has been typed. An empty time clears the unit
    ''' selection, so the pair is empty or complete.
    ''' </summary>
    Public Function ChkDt2(ByVal v_sUnitDscn As String) As Boolean

        If txtTime.Text.Length > 0 Then
            If pNullChk(cmbUnit, v_sUnitDscn) = False Then
                Return False
            End If
        Else
            cmbUnit.SelectedIndex = -1
        End If

        Return True

    End Function

    ''' <summary>
    ''' An unset time counts as 0, and an unset unit returns the raw number. If the units differ, a
    ''' requested unit of key 0 divides by 1000, and any other unit multiplies by 1000. For example,
    ''' a text of 1500 in another unit gives 1.5 for key 0 and 1500000 for any other key.
    ''' </summary>
    Public Function CalcVal(ByVal v_eTmrUnit As CComEnumValue.TimeUnit) As Double

        Dim lTime As Double = 0
        If txtTime.IsSet Then
            lTime = Integer.Parse(txtTime.Text)
        End If

        If cmbUnit.IsSet = False Then
            Return lTime
        End If

        Dim eUnit As CComEnumValue.TimeUnit
        eUnit = CType(cmbUnit.SelectedKey, CComEnumValue.TimeUnit)

        If v_eTmrUnit = eUnit Then
            ' 単位が一致していれば変換不要
            Return lTime
        End If

        '単位が異なる -> 単位の一致する値に変換する

        If v_eTmrUnit = 0 Then
            Return lTime / 1000
        End If

        lTime = lTime * 1000

        Return lTime

    End Function

    Public Overrides Sub HighlightAndFocus()
        txtTime.HighlightAndFocus()
    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()
        cmbUnit.SetSelectData(TComCmbEnum.EEnumKind.TIME_UNIT)
    End Sub
    ''' <summary>
    ''' Called from both the text-leave handler and the combo selection handler, so either edit can
    ''' fire the event once the other half is present.
    ''' </summary>
    Private Sub pNotifyUpdate()
        If txtTime.IsSet = True AndAlso cmbUnit.IsSet = True Then
            RaiseEvent ValueUpdate(Me)
        End If
    End Sub

    Public Event ValueUpdate(ByVal v_oTimeUnit As TComTimeUnit)

    Private Sub txtTime_TextChangedLeave(ByVal v_oSender As TComTxtDef) Handles txtTime.TextChangedLeave
        pNotifyUpdate()
    End Sub
    Private Sub cmbUnit_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbUnit.Selected
        pNotifyUpdate()
    End Sub
End Class
