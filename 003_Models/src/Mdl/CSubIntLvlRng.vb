' Models a numeric range held as two strings plus a direction flag that says whether the high end
' is RangeEnd or RangeStart. Highest, Lowest, IntLowest and GetRangeDscn all read IsUpHigh to
' decide which stored end plays which role. ChkPriorityVal tests the stored bounds directly. The
' three fields travel together through SetInfoToNode, GetInfoByNode, HasDiff and Copy, each
' running after the base class has handled its own part.
Imports Util

Namespace Mdl
    Public Class CSubIntLvlRng
        Inherits CBaseElm

        Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Dt.PriorityRange.Rec")

        ''' <summary>
        ''' True means RangeEnd is the high end and RangeStart the low end, and False swaps the
        ''' roles. The defaults give a 0 to 255 range with 255 as the highest value.
        ''' </summary>
        Private m_bIsUpHigh As Boolean = True
        Public Property IsUpHigh() As Boolean
            Get
                Return m_bIsUpHigh
            End Get
            Set(v_bIsUpHigh As Boolean)
                m_bIsUpHigh = v_bIsUpHigh
            End Set
        End Property
        Private m_sRangeStart As String = "0"
        Public Property RangeStart() As String
            Get
                Return m_sRangeStart
            End Get
            Set(v_sStartVal As String)
                m_sRangeStart = v_sStartVal
            End Set
        End Property
        Private m_sRangeEnd As String = "255"
        Public Property RangeEnd() As String
            Get
                Return m_sRangeEnd
            End Get
            Set(v_sEndVal As String)
                m_sRangeEnd = v_sEndVal
            End Set
        End Property

        ''' <summary>
        ''' Picks whichever stored end is high under IsUpHigh. With start "0" and end "255" it is
        ''' "255" when True and "0" when False.
        ''' </summary>
        Public ReadOnly Property Highest() As String
            Get
                If IsUpHigh Then
                    Return m_sRangeEnd
                Else
                    Return m_sRangeStart
                End If
            End Get
        End Property
        Public ReadOnly Property Lowest() As String
            Get
                If IsUpHigh Then
                    Return m_sRangeStart
                Else
                    Return m_sRangeEnd
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gives the value one step inward from the lowest end, toward the high end. With IsUpHigh
        ''' True and start "0" it gives 1, and with IsUpHigh False and end "255" it gives 254. An
        ''' empty end yields "", and a non-numeric end makes Integer.Parse throw. The Integer result
        ''' is returned as a String.
        ''' </summary>
        Public ReadOnly Property IntLowest() As String
            Get
                If IsUpHigh Then
                    If m_sRangeStart.Length > 0 Then
                        Return Integer.Parse(m_sRangeStart) + 1
                    Else
                        Return ""
                    End If
                Else
                    If m_sRangeEnd.Length > 0 Then
                        Return Integer.Parse(m_sRangeEnd) - 1
                    Else
                        Return ""
                    End If
                End If
            End Get
        End Property

        Public Function GetRangeDscn() As String
            Dim sStartMark As String, sEndMark As String
            ' The (L) and (H) markers follow IsUpHigh. With the defaults the text reads "(L)0",
            ' then a fixed separator, then "255(H)". When IsUpHigh is False the markers swap, but
            ' start is still written before end.
            If IsUpHigh Then
                sStartMark = "(L)"
                sEndMark = "(H)"
            Else
                sStartMark = "(H)"
                sEndMark = "(L)"
            End If
            Return sStartMark & RangeStart & ChrW(&H81) & "`" & RangeEnd & sEndMark
        End Function
        Public Function ChkPriorityVal(v_iVal As Integer) As Boolean
            ' Compares against RangeStart and RangeEnd as stored, without IsUpHigh, so a value
            ' passes only when start <= value <= end numerically. Or evaluates both Parse calls,
            ' so an empty or non-numeric value at either end throws.
            If v_iVal < Integer.Parse(RangeStart) Or v_iVal > Integer.Parse(RangeEnd) Then
                Return False
            End If
            Return True
        End Function

        Public Overrides Sub SetInfoToNode(v_ndGroup As CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            ' These keys must match the ones GetInfoByNode reads back.
            CType(v_ndGroup, CXml.NodeTree).AddData("IS_UP_HIGH", m_bIsUpHigh)
            CType(v_ndGroup, CXml.NodeTree).AddData("RANGE_START", m_sRangeStart)
            CType(v_ndGroup, CXml.NodeTree).AddData("RANGE_END", m_sRangeEnd)
        End Sub
        Public Overrides Sub GetInfoByNode(v_ndGroup As CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            m_bIsUpHigh = pChgBool(v_ndGroup.GetChildVal("IS_UP_HIGH"))
            m_sRangeStart = v_ndGroup.GetChildVal("RANGE_START")
            m_sRangeEnd = v_ndGroup.GetChildVal("RANGE_END")
        End Sub
        Public Overrides Function HasDiff(v_mdlData As CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) Then
                Return True
            End If
            ' The argument must be a CSubIntLvlRng, and any other CBaseElm fails the cast.
            With CType(v_mdlData, CSubIntLvlRng)
                If .m_bIsUpHigh <> m_bIsUpHigh Then Return True
                If .m_sRangeStart <> m_sRangeStart Then Return True
                If .m_sRangeEnd <> m_sRangeEnd Then Return True
            End With
            Return False
        End Function

        Public Overrides Sub Copy(v_mdlData As CBaseElm)
            MyBase.Copy(v_mdlData)
            ' Values flow from this instance into the argument, so the argument receives this
            ' range's settings.
            With CType(v_mdlData, CSubIntLvlRng)
                .m_bIsUpHigh = m_bIsUpHigh
                .m_sRangeStart = m_sRangeStart
                .m_sRangeEnd = m_sRangeEnd
            End With
        End Sub

        Public Overrides Sub SetMdlLink()
        End Sub

        Public Overrides Function CreateEditForm() As FBaseEdit
            Return Nothing
        End Function

        Protected Overrides Function pCreateClone() As CBaseElm
            Return New CSubIntLvlRng
        End Function
    End Class
End Namespace
