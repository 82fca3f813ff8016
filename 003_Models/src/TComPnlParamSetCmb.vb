' Parameter panel whose value is picked from a combo box filled with the parameter's registered
' patterns, each given as a key and a display name. A selection reports the change through the
' base panel.
Option Strict On
Option Explicit On

Imports Models.Mdl

Partial Public Class TComPnlParamSetCmb
    Inherits TComPnlParamSetBase

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

    End Sub

    Protected Overrides ReadOnly Property ValCtl() As TComCtrlDef
        Get
            Return cmbVal
        End Get
    End Property


    Protected Overrides Sub pInitByParam(ByVal v_mdlRegItem As CSubParamInf)
        MyBase.pInitByParam(v_mdlRegItem)

        cmbVal.AddBegin()

        With v_mdlRegItem
            ' Existing entries are cleared inside the AddBegin/AddEnd bracket, so re-initialising
            ' does not duplicate the list.
            cmbVal.Clear()
            For i As Int32 = 0 To .RegPttrnCnt - 1 Step 1
                With .RegPttrn(i)
                    cmbVal.AddData(.Key, .Nm)
                End With
            Next i
        End With

        cmbVal.AddEnd()

    End Sub

    Protected Overrides Sub pSetReadonly(ByVal v_bReadonly As Boolean)
        cmbVal.SetReadonly(v_bReadonly)
    End Sub


    Private Sub cmbVal_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbVal.Selected
        MyBase.pValChanged()
    End Sub

End Class
