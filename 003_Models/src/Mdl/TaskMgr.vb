' Holds two small time-setting elements that task records use. CSubTimeUnit keeps a time value as
' text plus a unit enum, and turns it into scaled numbers and display strings. CSubTimingOffset
' combines one CSubTimeUnit delay with free-text frequency and offset values. Both follow the
' CBaseElm pattern: SetInfoToNode and GetInfoByNode write and read named XML children, Copy pushes
' this instance's values into the element passed in, HasDiff compares field by field, and
' pCreateClone supplies a blank instance of the same type.
Imports Util
Imports Util.CCommon
Imports Util.CXml
Imports Util.CLogMgr
Imports Util.CLogMgr.ETraceIO
Imports System.Math

Namespace Mdl
    Public Class CSubTimingOffset
        Inherits CBaseElm
        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Sub.TimingOffset")

        ''' <summary>
        ''' Owned delay record. Copy and HasDiff recurse into it rather than sharing the reference,
        ''' and MakeViewDscn shows it only when its Time is non-empty.
        ''' </summary>
        Private m_recDelay As New CSubTimeUnit

        ''' <summary>
        ''' Kept as raw text and never parsed here; written and read under FREQUENCY and OFFSET.
        ''' </summary>
        Private m_sFreq As String = "",
                m_sOffset As String = ""

        Public ReadOnly Property DelayInfo() As CSubTimeUnit
            Get
                Return m_recDelay
            End Get
        End Property


        Public Property Freq() As String
            Get
                Return m_sFreq
            End Get
            Set(ByVal Value As String)
                m_sFreq = Value
            End Set
        End Property


        Public Property Offset() As String
            Get
                Return m_sOffset
            End Get
            Set(ByVal Value As String)
                m_sOffset = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the delay text followed by ", offset/freq". The separator is added even without a
        ''' delay, so an empty Time with offset "2" and freq "5" gives ", 2/5".
        ''' </summary>
        Public Function MakeViewDscn() As String
            Dim sTmp As String = ""
            If Me.DelayInfo.Time.Length > 0 Then
                sTmp &= Me.DelayInfo.ViewDscn(True)
            End If

            sTmp &= (", " & m_sOffset.ToString)
            sTmp &= ("/" & m_sFreq.ToString)

            Return sTmp
        End Function

        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            m_recDelay.SetInfoToNode(v_ndGroup.AddGroup("DELAY"))
            v_ndGroup.AddData("FREQUENCY", m_sFreq)
            v_ndGroup.AddData("OFFSET", m_sOffset)
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            ' Current data stores DELAY as a group. If reading it throws, the catch reads the time
            ' and unit from flat DELAY and DELAY_UNIT values instead.
            Try
                m_recDelay.GetInfoByNode(v_ndGroup.GetChild("DELAY"))
            Catch ex As Exception
                'For Compatibility.
                m_recDelay.Time = v_ndGroup.GetChildVal("DELAY")
                m_recDelay.Unit = CInt(v_ndGroup.GetChildVal("DELAY_UNIT"))
            End Try

            m_sFreq = v_ndGroup.GetChildVal("FREQUENCY")
            m_sOffset = v_ndGroup.GetChildVal("OFFSET")
        End Sub

        Public Overrides Sub SetMdlLink()
        End Sub

        ''' <summary>
        ''' Copies from this instance into v_mdlData, including a copy of the delay into the
        ''' target's own delay record.
        ''' </summary>
        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CSubTimingOffset)
                m_recDelay.Copy(.m_recDelay)
                .m_sFreq = m_sFreq
                .m_sOffset = m_sOffset
            End With
        End Sub

        ''' <summary>
        ''' Counts a difference in the delay, frequency or offset text. The base element's fields
        ''' are not compared here.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            With DirectCast(v_mdlData, CSubTimingOffset)
                If (m_recDelay.HasDiff(.m_recDelay)) Then Return True
                If .m_sFreq <> m_sFreq Then Return True
                If .m_sOffset <> m_sOffset Then Return True

            End With

            Return False
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return New CSubTimingOffset
        End Function

    End Class
    ''' <summary>
    ''' A time value stored as the user's text plus a unit. An unset unit is the enum value -1,
    ''' which CalcVal treats as no conversion.
    ''' </summary>
    Public Class CSubTimeUnit
        Inherits CBaseElm
        Private m_sTime As String = ""
        ''' <summary>
        ''' -1 means no unit has been chosen. SetInfoToNode persists it as -1.
        ''' </summary>
        Private m_eTimeUnit As CComEnumValue.TimeUnit = CType(-1, CComEnumValue.TimeUnit)

        Public Property Time() As String
            Get
                Return m_sTime
            End Get
            Set(ByVal Value As String)
                m_sTime = Value
            End Set
        End Property

        Public Property Unit() As CComEnumValue.TimeUnit
            Get
                Return m_eTimeUnit
            End Get
            Set(ByVal Value As CComEnumValue.TimeUnit)
                m_eTimeUnit = Value
            End Set
        End Property

        ''' <summary>
        ''' Converts Time to the requested unit with a fixed factor of 1000. The value is unchanged
        ''' if no unit is set or the units match, divided by 1000 when the target is enum value 0,
        ''' and multiplied otherwise. Example: Time "2500" in a non-zero unit, asked for unit 0,
        ''' gives 2.5. Empty Time counts as 0, non-numeric text makes Double.Parse throw, and the
        ''' Double is returned converted to String.
        ''' </summary>
        Public Function CalcVal(ByVal v_eTmUnit As CComEnumValue.TimeUnit) As String
            Dim iVal As Double = 0
            If Me.Time.Length > 0 Then iVal = Double.Parse(Time)

            If CInt(Me.Unit) < 0 Then
                Return iVal
            ElseIf v_eTmUnit = Me.Unit Then
                Return iVal
            ElseIf v_eTmUnit = 0 Then
                Return iVal / 1000
            Else
                Return iVal * 1000
            End If
        End Function


        Public Function ViewDscn(ByVal v_bShort As Boolean) As String
            Return MakeCalcDscn("", v_bShort)
        End Function
        '表示用に設定ユーザから入力された値に単位を付与したもの。

        Public Function MakeCalcDscn(ByVal v_sTimes As String, _
                                     ByVal v_bShort As Boolean) As String
            ' With Time empty the value part is "", which leaves just a space and the unit text.
            Return CalcTimesVal(v_sTimes) & " " & UnitDscn(v_bShort)
        End Function
        ''' <summary>
        ''' Scales in the record's own unit, so CalcVal only parses the number.
        ''' </summary>
        Public Function CalcTimesVal(ByVal v_sTimes As String) As String
            Return CalcTimesVal(v_sTimes, Me.m_eTimeUnit)
        End Function
        ''' <summary>
        ''' Empty Time gives "" and an empty multiplier means 1. An integer multiplier is applied
        ''' numerically, so times "3" on 10 gives "30". Anything else, such as "N", is returned as
        ''' the expression text "N * 10".
        ''' </summary>
        Public Function CalcTimesVal(ByVal v_sTimes As String, _
                ByVal v_eTmUnit As CComEnumValue.TimeUnit) As String
            If m_sTime.Length = 0 Then Return ""
            If v_sTimes.Length = 0 Then v_sTimes = "1"
            Dim sRet As String = m_sTime
            Dim dSelfVal As Double = CalcVal(v_eTmUnit)

            If IsIntNum(v_sTimes) Then
                Dim iTimes As Integer = v_sTimes
                dSelfVal *= iTimes
                sRet = dSelfVal
            Else
                sRet = v_sTimes & " * " & dSelfVal
            End If

            Return sRet
        End Function

        ''' <summary>
        ''' Counts how many Time periods fit in v_dTime. It uses Time's raw number without unit
        ''' conversion and rounds with CInt's banker's rounding: Time "10" and 25 give 2.5, which
        ''' becomes "2". Empty or non-integer Time gives "".
        ''' </summary>
        Public Function CalcTimesByTime(ByVal v_dTime As Double) As String
            If m_sTime.Length = 0 Then Return ""
            If Not IsIntNum(m_sTime) Then Return ""

            Dim dSelfVal As Double = m_sTime

            Return CInt(v_dTime / dSelfVal)
        End Function

        Public Function UnitDscn(ByVal v_bShort As Boolean) As String
            Return CComAp.MakeUnitVal(Me.m_eTimeUnit, v_bShort)
        End Function

        Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            With DirectCast(v_mdlData, CSubTimeUnit)
                .m_sTime = Me.m_sTime
                .m_eTimeUnit = Me.m_eTimeUnit
            End With
        End Sub

        ''' <summary>
        ''' Writes TIME and the unit as its integer value. GetInfoByNode reads the same names back
        ''' and converts the stored text to the enum implicitly.
        ''' </summary>
        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            v_ndGroup.AddData("TIME", m_sTime)
            v_ndGroup.AddData("TIME_UNIT", CInt(m_eTimeUnit))
        End Sub

        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            Me.m_sTime = v_ndGroup.GetChildVal("TIME")
            Me.m_eTimeUnit = v_ndGroup.GetChildVal("TIME_UNIT")
        End Sub


        ''' <summary>
        ''' Unlike CSubTimingOffset, this checks the base element comparison before its own two
        ''' fields.
        ''' </summary>
        Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then Return True
            With DirectCast(v_mdlData, CSubTimeUnit)
                If .m_sTime <> Me.m_sTime Then Return True
                If .m_eTimeUnit <> Me.m_eTimeUnit Then Return True

            End With

            Return False
        End Function

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function


        Public Overrides Sub SetMdlLink()
        End Sub
        Protected Overrides Function pCreateClone() As CBaseElm
            Return New CSubTimeUnit
        End Function
    End Class
End Namespace
