' Base for the common controls, giving each overridable member a do-nothing default so subclasses
' override only what they need. Text and Val return an empty string and ignore writes, DtChk
' accepts, and TextBackColor reads BackColor but ignores writes.
Imports Util
Imports Util.CLogMgr

Public Class TComCtrlDef
    Implements ICtlComDef

    ''' <summary>
    ''' The designer shows and serializes Text even though this getter returns an empty string.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property Val() As String Implements ICtlComDef.Val
        Get
            Return ""
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property TextBackColor() As System.Drawing.Color
        Get
            Return Me.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property

    Public Overridable Function GetTextFont() As System.Drawing.Font
        Return Me.Font
    End Function

    Public Overridable Sub SetTextFont(ByVal value As System.Drawing.Font)
        Me.Font = value
    End Sub

    Public Overridable Sub Init()
    End Sub

    Public Overridable Sub Term()
    End Sub

    Public Overridable Function DtChk() As Boolean
        Return True
    End Function

    Public Overridable Sub SetToolTipMsg(ByVal v_oToolTip As System.Windows.Forms.ToolTip, ByVal v_sMsg As String)
    End Sub

    Public Overridable Sub InitToolTipMsg(ByVal v_oToolTip As System.Windows.Forms.ToolTip)
    End Sub

    Public Overridable Sub SetForeColor(ByVal v_eColor As CComColor.EColor)
    End Sub

    Public Overridable Sub SetBgColor(ByVal v_eColor As CComColor.EColor)
    End Sub

    Public Overridable Sub HighlightText(ByVal v_sTarget As String)
    End Sub

    ''' <summary>
    ''' Public entry point for the protected pLoadRes hook, which does nothing here.
    ''' </summary>
    Public Sub LoadCtlRes()
        pLoadRes()
    End Sub

    ''' <summary>
    ''' オーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub UpdateDscnTitle()

    End Sub

    Protected Overridable Sub pLoadRes()

    End Sub

    ''' <summary>
    ''' Checks a required field: if the control has no value, it is highlighted and focused, a
    ''' not-input warning naming v_sDscn is shown, and False is returned so the caller can stop.
    ''' </summary>
    Protected Function pNullChk(ByVal v_oData As TCtrlBase, _
                                ByVal v_sDscn As String) As Boolean
     If Not v_oData.IsSet Then
            v_oData.HighlightAndFocus()
            CMsgMgr.ViewWarn(CComMsgRes.NOT_INPUT, v_sDscn, "", "")
            Return False
        End If
        Return True
    End Function

End Class
