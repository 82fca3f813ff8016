' Editing form for an effector record, whose loading, saving and validation flow is run by the
' base form through the overridden hooks. When data is shown, the title becomes "Effector [" plus
' the node name plus "]", so a node named A1 gives "Effector [A1]". No effector-specific values
' are written back, and the input check never rejects. The resize handler sizes the outer tab
' control first, then each tab page, then the control inside each page.
Option Explicit On
Option Strict On
Imports Models.Mdl


Public Class FEffector


    '<summary>ロガー</summary>
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Worker.Logic.Fnc.Edit")

    '<summary>プロパティ用データ</summary>
    Private ReadOnly Property pDataInfo() As CMdlEffector
        Get
            ' DirectCast throws InvalidCastException if the base DataInfo holds any type other
            ' than CMdlEffector.
            Return DirectCast(MyBase.DataInfo, CMdlEffector)
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, because the tab pages and panels do not exist until it
    ''' creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' These assignments pass this form's tab pages and panels to the m_ fields, so code that
        ' works through those fields acts on this form's own controls.
        m_tabMacro = tabMacro
        m_tabParamCreate = tabParamCreate
        m_tabParamSelect = tabParamSelect
        m_pnlReplacerList = pnlMacroList
        m_pnlModifierList = pnlParamMake
        m_pnlSettingsList = pnlParamSelect
    End Sub

    ''' <summary>
    ''' リソースを読み込む
    ''' </summary>
    Protected Overrides Sub pLoadRes()
        MyBase.pLoadRes()

        ' Runs after the base loads its resources, so this caption for the detail tab comes from
        ' the shared word resources.
        tabDetail.Text = CComWordRes.Inst.MEMO()

    End Sub

    ''' <summary>
    ''' データ情報をフォームに設定
    ''' </summary>
    ''' <param name="v_oData">設定元データ</param>
    Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)
        '########################################################################################################################
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)
        'コントロール名、コントロールのデータ型に注意して値を設定する
        '################################--------------------------------------------------------------------------------------
        MyBase.pSetDataInfoToForm(v_oData)

        '対象データに型変換
        Dim oData As CMdlEffector = DirectCast(v_oData, CMdlEffector)

        '######表示切替###########################################################################################################
        'フォームタイトル
        pSetFormTitle(
            "Effector" &
            " [" & oData.NodeInf.Nm & "]" _
        )
        '########################################################################################################################
        oData = Nothing

        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>
    ''' フォームに入力されたデータメンバーに設定
    ''' </summary>
    ''' <param name="v_oData">設定データ</param>
    Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)
        '########################################################################################################################
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_IN, Me)
        'コントロール名、コントロールのデータ型に注意して値を設定する
        '################################--------------------------------------------------------------------------------------
        MyBase.pSetFormInfoToData(v_oData)

        '対象データに型変換
        Dim oData As CMdlEffector = DirectCast(v_oData, CMdlEffector)

        '########################################################################################################################
        m_oLogger.DmpTrace(Util.CLogMgr.ETraceIO.TRACE_OUT, Me)
    End Sub

    ''' <summary>入力値のチェック</summary>
    Protected Overrides Function pDtChk() As Boolean
        ' Always True, so this form never blocks a save.
        Return True
    End Function

    ''' <summary>
    ''' The empty body replaces the base behaviour, so nothing runs when this hook is called.
    ''' </summary>
    Protected Overrides Sub pUpdateDscnTitle()
    End Sub

    ''' <summary>
    ''' フォームリサイズ
    ''' </summary>
    Private Sub FModuleEdit_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize

        'フォームリサイズにともなって、各コントロールのサイズを調整する
        With Me.tabBase
            ' Width is 5 pixels less than the client area, and the height runs from the tab
            ' control's top down to the bottom edge.
            .Width = ClientSize.Width - 5
            .Height = ClientSize.Height - .Top
        End With

        ' The pages are sized after tabBase because each call sizes a control against its
        ' container, which must already have its new size.
        pCtlResize(Me.tabParamSelect, tabBase, 2)
        pCtlResize(Me.tabMacro, tabBase, 2)
        pCtlResize(Me.tabParamCreate, tabBase, 2)
        pCtlResize(Me.tabDetail, tabBase, 2)

        ' Page contents come last, and they pass 4 where the pages pass 2.
        pCtlResize(Me.pnlParamSelect, tabParamSelect, 4)
        pCtlResize(Me.pnlParamMake, tabParamCreate, 4)
        pCtlResize(Me.pnlMacroList, tabMacro, 4)
        pCtlResize(Me.txtDetail, tabDetail, 4)

    End Sub
End Class
