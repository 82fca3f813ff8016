' Turns an enumeration node of the model into constant output registered with PubCode. When the
' node has at least one value, its description comment is registered first. Then either each
' generated value becomes its own typed constant, or the whole group becomes one enum definition
' text built by CComFmt.Com2.GetCnstEnumDef.
Imports Util.CDebug
Imports Util
Imports Models.CodeGen.CComFmt

Namespace CodeGen
Public Class CCnst
    Inherits CBase
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("SrcGen.Cnst")

    Public Sub New()

    End Sub
    Public Overrides Function Generate(ByVal v_recData As Mdl.CNode) As Boolean
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_IN, Me)

        ' The cast assumes the node passed in is a CEnum; any other node type fails here at run
        ' time.
        Dim recEnum As Models.Mdl.Worker.Dt.CEnum = v_recData
        With recEnum.ValList
            ' An empty value list registers nothing, not even the group's description comment.
            If .Count > 0 Then
                PubCode.RegCommentToCnst(recEnum.Dscn)
                ' Non-enum groups produce one constant per value, and every one takes the group's
                ' DataType rather than a type of its own.
                If recEnum.IsEnum = False Then
                    For ix As Integer = 0 To .Count - 1
                        Dim rec As Models.Mdl.Worker.Dt.CEnum.CIoValInf = .GetElm(ix)
                        ' Values whose IsGen is False are skipped, so the registered constants can
                        ' be fewer than the list count.
                        If rec.IsGen Then
                            With rec
                                PubCode.RegCnst( _
                                            New Elm.CCnst(.FullNm, .Value, recEnum.DataType, .Dscn))
                            End With
                        End If
                    Next
                Else
                    Dim sDst As String = CComFmt.Com2.GetCnstEnumDef(recEnum)
                    PubCode.RegCnst(CComFmt.Com2.GetCnstEnumDef(recEnum))
                End If

            End If
        End With
        m_oLogger.DmpTrace(CLogMgr.ETraceIO.TRACE_OUT, Me)


    End Function

End Class
End Namespace
