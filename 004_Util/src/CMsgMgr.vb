' Shared helpers that fill the @1 to @3 placeholders in a message and show it through the Visual
' Basic MsgBox function under a common title. Each View method passes the text through pRepMsg and
' then pViewMsg. pViewMsg is the only place that applies the title stored by SetTitle, so SetTitle
' affects every later dialog these helpers show. The confirm methods turn the caller's
' default-button choice into MsgBoxStyle flags and map the MsgBoxResult back to a Boolean or to
' EKindYesNoCan.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Public Class CMsgMgr
#Region "********************  宣言 ********************"
    ''' <summary>
    ''' Shared across all callers and read by pViewMsg on every dialog.
    ''' </summary>
    Private Shared ms_sMsgTitle As String = ""

#Region "列挙宣言"
    ''' <summary>
    ''' Used only to pick the default button of ViewConfirmOkCan; EKindYesNoCan also serves as the
    ''' return value of ViewConfirmYesNo.
    ''' </summary>
    Enum EKindOkCan
        OK
        CANCEL
    End Enum

    Enum EKindYesNoCan
        YES
        NO
        CANCEL
    End Enum

#End Region

#End Region
#Region "********************  公開関数   ********************"
    Public Shared Sub SetTitle(ByVal v_sTitle As String)
        ms_sMsgTitle = v_sTitle
    End Sub

    ''' <summary>
    ''' Shows the raw text with MsgBox defaults, so neither placeholder replacement nor the SetTitle
    ''' caption applies.
    ''' </summary>
    Public Shared Sub Dbg(ByVal v_sMsg As String)
        MsgBox(v_sMsg)
    End Sub

    ''' <summary>
    ''' Performs the same substitution as the View methods but only returns the text, without
    ''' showing anything.
    ''' </summary>
    Public Shared Function MakeMsg(ByVal v_sMsg As String, _
                              Optional ByVal v_sRep1 As String = "", _
                              Optional ByVal v_sRep2 As String = "", _
                              Optional ByVal v_sRep3 As String = "") As String

        Return pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3)
    End Function

    Public Shared Sub ViewWarn(ByVal v_sMsg As String, _
                              Optional ByVal v_sRep1 As String = "", _
                              Optional ByVal v_sRep2 As String = "", _
                              Optional ByVal v_sRep3 As String = "")


        pViewMsg(pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3), MsgBoxStyle.Exclamation)
    End Sub

    Public Shared Sub ViewErr(ByVal v_sMsg As String, _
                              Optional ByVal v_sRep1 As String = "", _
                              Optional ByVal v_sRep2 As String = "", _
                              Optional ByVal v_sRep3 As String = "")

        pViewMsg(pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3), MsgBoxStyle.Critical)
    End Sub

    Public Shared Sub ViewInfo(ByVal v_sMsg As String, _
                              Optional ByVal v_sRep1 As String = "", _
                              Optional ByVal v_sRep2 As String = "", _
                              Optional ByVal v_sRep3 As String = "")

        pViewMsg(pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3), MsgBoxStyle.Information)
    End Sub

    Public Shared Function ViewConfirmOkCan(ByVal v_sMsg As String, _
                                            Optional ByVal v_sRep1 As String = "", _
                                            Optional ByVal v_sRep2 As String = "", _
                                            Optional ByVal v_sRep3 As String = "") As Boolean

        ' Delegates with OK as the default button.
        Return ViewConfirmOkCan(v_sMsg, EKindOkCan.OK, v_sRep1, v_sRep2, v_sRep3)
    End Function

    Public Shared Function ViewConfirmOkCan(ByVal v_sMsg As String,
                                            ByVal v_eDefBtn As EKindOkCan,
                                            Optional ByVal v_sRep1 As String = "", _
                                            Optional ByVal v_sRep2 As String = "", _
                                            Optional ByVal v_sRep3 As String = "") As Boolean

        Dim eBtnState As MsgBoxStyle
        Dim sReponse As String
        Dim dlgResult As MsgBoxResult

        sReponse = pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3)

        eBtnState = MsgBoxStyle.OkCancel Or MsgBoxStyle.Question

        Select Case v_eDefBtn
            Case EKindOkCan.OK
                ' OkOnly has the value zero, so OR-ing it leaves the flags unchanged and the first
                ' button, OK, stays the default.
                eBtnState = eBtnState Or MsgBoxStyle.OkOnly
            Case EKindOkCan.CANCEL
                eBtnState = eBtnState Or MsgBoxStyle.DefaultButton2
        End Select

        dlgResult = pViewMsg(sReponse, eBtnState)

        ' Only an explicit OK returns True; Cancel, or closing the box with Escape, yields False.
        If dlgResult = MsgBoxResult.Ok Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function ViewConfirmYesNo(ByVal v_sMsg As String, _
                                            ByVal v_bCancel As Boolean, _
                                            Optional ByVal v_sRep1 As String = "", _
                                            Optional ByVal v_sRep2 As String = "", _
                                            Optional ByVal v_sRep3 As String = "") As EKindYesNoCan

        Return ViewConfirmYesNo(v_sMsg, v_bCancel, EKindYesNoCan.YES, v_sRep1, v_sRep2, v_sRep3)
    End Function

    Public Shared Function ViewConfirmYesNo(ByVal v_sMsg As String,
                                            ByVal v_bCancel As Boolean,
                                            ByVal v_eDefBtn As EKindYesNoCan,
                                            Optional ByVal v_sRep1 As String = "",
                                            Optional ByVal v_sRep2 As String = "",
                                            Optional ByVal v_sRep3 As String = "") As EKindYesNoCan

        Dim eBtnState As MsgBoxStyle
        Dim sReponse As String
        Dim dlgResult As MsgBoxResult

        sReponse = pRepMsg(v_sMsg, v_sRep1, v_sRep2, v_sRep3)

        eBtnState = MsgBoxStyle.Question

        ' v_bCancel decides whether a third Cancel button is shown next to Yes and No.
        If v_bCancel = True Then
            eBtnState = eBtnState Or MsgBoxStyle.YesNoCancel
        Else
            eBtnState = eBtnState Or MsgBoxStyle.YesNo
        End If

        Select Case v_eDefBtn
            Case EKindYesNoCan.YES
                ' As in ViewConfirmOkCan, OR-ing the zero-valued OkOnly keeps the first button,
                ' Yes, as the default.
                eBtnState = eBtnState Or MsgBoxStyle.OkOnly
            Case EKindYesNoCan.NO
                eBtnState = eBtnState Or MsgBoxStyle.DefaultButton2
            Case EKindYesNoCan.CANCEL
                eBtnState = eBtnState Or MsgBoxStyle.DefaultButton3
        End Select

        dlgResult = pViewMsg(sReponse, eBtnState)

        ' Maps each MsgBox result back onto the enum so callers never handle MsgBoxResult
        ' directly.
        Select Case dlgResult
            Case MsgBoxResult.Yes
                Return EKindYesNoCan.YES
            Case MsgBoxResult.No
                Return EKindYesNoCan.NO
            Case MsgBoxResult.Cancel
                Return EKindYesNoCan.CANCEL
        End Select
    End Function

    '********************  非公開関数   ********************
    Private Shared Function pViewMsg(ByVal v_sMsg As String, ByVal v_eStyle As MsgBoxStyle) As MsgBoxResult
        ' The stored title is passed as the caption.
        Return MsgBox(v_sMsg, v_eStyle, ms_sMsgTitle)
    End Function

    Private Shared Function pRepMsg(ByVal v_sMsg As String, ByVal v_sRep1 As String, ByVal v_sRep2 As String, ByVal v_sRep3 As String) As String
        ' Each marker is replaced everywhere it occurs. "File @1 in @2" with "a.txt" and "C:"
        ' becomes "File a.txt in C:", and unused markers are left as they are.
        Dim sRetMsg As String = v_sMsg

        If sRetMsg.IndexOf("@1") >= 0 Then
            sRetMsg = sRetMsg.Replace("@1", v_sRep1)
        End If
        ' Replacement runs in order, so an @2 or @3 inside the text substituted for @1 is itself
        ' replaced in a later step.
        If sRetMsg.IndexOf("@2") >= 0 Then
            sRetMsg = sRetMsg.Replace("@2", v_sRep2)
        End If
        If sRetMsg.IndexOf("@3") >= 0 Then
            sRetMsg = sRetMsg.Replace("@3", v_sRep3)
        End If

        Return sRetMsg
    End Function

#End Region
End Class
