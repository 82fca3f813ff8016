' Help form explaining how to write formulas, filling its window title, heading and message from
' resource strings after the base resources load.
Option Strict On
Option Explicit On

Partial Public Class FComFormulaHelp
    Inherits FBaseHelp

    Public Sub New()
        Me.InitializeComponent()
    End Sub


    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        pSetFormTitle(CComMsgRes.HOW_TO_MAKE_FORMULA)
        Me.txtTitle.Text = CComMsgRes.HOW_TO_MAKE_FORMULA


        Msg = CComParamHelpMsgRes.HELP_FORMULA_MSG
    End Sub

End Class
