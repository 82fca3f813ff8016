' Parameter panel using radio choices, one per registered pattern of the parameter with its key
' and name. Choosing one raises the base panel's ValueChanged.
Option Strict On
Option Explicit On

Imports Models.Mdl
Partial Public Class TComPnlParamSetRdo
    Inherits TComPnlParamSetBase

    Public Sub New()
        MyBase.new()
        Me.InitializeComponent()
    End Sub


    Protected Overrides ReadOnly Property ValCtl() As TComCtrlDef
        Get
            Return rdoVal
        End Get
    End Property


    Protected Overrides Sub pInitByParam(ByVal v_mdlRegItem As CSubParamInf)
        MyBase.pInitByParam(v_mdlRegItem)

        ' Choices are added between AddBegin and AddEnd in pattern order, from index 0 to
        ' RegPttrnCnt - 1. With a count of zero the loop adds nothing.
        rdoVal.AddBegin()

        With v_mdlRegItem
            For i As Int32 = 0 To .RegPttrnCnt - 1 Step 1
                With .RegPttrn(i)
                    rdoVal.AddData(.Key, .Nm)
                End With
            Next i
        End With

        rdoVal.AddEnd()

    End Sub

    Protected Overrides Sub pSetReadonly(ByVal v_bReadonly As Boolean)
        rdoVal.SetReadonly(v_bReadonly)
    End Sub

    '====================================================================================================
    ' イベント処理
    '====================================================================================================
    Private Sub rdoVal_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles rdoVal.Selected
        ' Each radio selection is reported at once through the base panel.
        MyBase.pValChanged()
    End Sub

End Class
