' Option dialog that edits the application configuration object CApConf. pInitForm fills the fixed
' choice lists and pLoadRes sets captions. pSetDataInfoToForm copies settings and one font per
' display target into the controls, and pSetFormInfoToData writes them back before pDtUpdate
' saves. Picking a font target shows its font in the name and size lists, and picking a name or
' size replaces that target's font inside the target list, which holds the edited fonts until they
' are copied out.
Option Strict On
Option Explicit On
Option Infer Off

Imports BoxView
Imports Util

Public Class FApOption
	Inherits FBaseEdit

	Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger(
	 		"MdlMake.Main.FrmMainPrjCond")

	Public Enum EViewTab As Integer
		DEF
		ENV
	End Enum

	Private m_eViewTab As EViewTab


#Region " プロパティ "

	Public Property ViewTab() As EViewTab
		Get
			Return m_eViewTab
		End Get
		Set(ByVal v_eViewTab As EViewTab)
			m_eViewTab = v_eViewTab
			Select Case m_eViewTab
				Case EViewTab.DEF
					tabCtrl.SelectTab(tpgEnv)

				Case EViewTab.ENV
					tabCtrl.SelectTab(tpgEnv)

			End Select
		End Set
	End Property

#End Region

#Region " 状態制御 "

#Region " フォーム初期処理 "

#Region " pInitForm - フォーム初期処理 "

	Protected Overrides Sub pInitForm()

		MyBase.pInitForm()

		Dim oRes As CMainWordRes = CMainWordRes.Inst()
		Dim oComRes As CComWordRes = CComWordRes.Inst()

		lblArwDefShapeMode.Text = Models.Mdl.CWordRes.Inst().ARW_DEF_SHAPE_MODE

		With cmbArwDefShapeMode()
			.AddBegin()
			.AddData(CElmLine.ECurveMode.StraightLine, oComRes.LINE_STRAIGHT)
			.AddData(CElmLine.ECurveMode.TwoLines, oComRes.LINE_TWO_LINES)
			.AddData(CElmLine.ECurveMode.ThreeLines, oComRes.LINE_THREE_LINES)
			.AddEnd()
		End With


		With cmbTabCnt()
			.AddBegin()

			.AddData(CApConf.ETabClmCnt.CLM_4, "4 " & oRes.TAB_CLMS)
			.AddData(CApConf.ETabClmCnt.CLM_8, "8 " & oRes.TAB_CLMS)
			.AddData(CApConf.ETabClmCnt.NO_EXCHANGE, oRes.NOT_EXCHANGE)

			.AddEnd()
		End With

		cmbFontTarget().NoEventByDataSet = True
		cmbFontNm().NoEventByDataSet = True
		cmbFontSize().NoEventByDataSet = True
		Dim ofa As FontFamily() = CCommon.GetFontFamilies()
		With cmbFontNm()
			.AddBegin()

			Dim [of] As FontFamily
			For Each [of] In ofa
				.AddData([of], [of].Name)
			Next

			.AddEnd()
		End With

		' Sizes are strings used as both key and text; pSetFontInfo looks up its formatted size
		' among these strings.
		Dim osa As String() = CCommon.GetFontSizeDif()
		With cmbFontSize()
			.AddBegin()

			Dim ofs As String
			For Each ofs In osa
				.AddData(ofs, ofs)
			Next

			.AddEnd()
		End With

		With cmbTitleBy
			.AddBegin()
			.AddData("Name", "Name")
			.AddData("Comment", "Comment")
			.AddEnd()
		End With

	End Sub

#End Region

#End Region

#End Region

#Region " データ処理 - データロード "

	Protected Overrides Sub pLoadRes()

		MyBase.pLoadRes()
		Dim oWordRes As CMainWordRes = CMainWordRes.Inst()
		Dim oComRes As CComWordRes = CComWordRes.Inst()

		pSetFormTitle(oComRes.OPTION_INFO())

		With oWordRes
			tpgEnv.Text = .CONF()

			lblTabClm.Text = .TAB_CLM_CNT()

		End With

		lblFont.Text = oComRes.FONT()

		lblTitleBy.Text = "Title by"

	End Sub

#End Region

#Region " データ処理 - フォームへの設定 "

	Protected Overrides Sub pSetDataInfoToForm(ByVal v_oData As Object)

		Dim oData As CApConf = DirectCast(v_oData, CApConf)
		With oData

			cmbArwDefShapeMode.SelectedData = .ArwDefShape

			cmbTabCnt.SelectedData = .TabClmCnt

			' "Comment" is passed as the fallback to GetVal, and calling pUpdateTitleBy here
			' pushes the loaded choice to CMainCtrl at load, not only on user selection.
			cmbTitleBy().SelectedKey = .GetVal("TITLE_BY", "Comment")
			pUpdateTitleBy()
		End With

		Dim oRes As CMainWordRes = CMainWordRes.Inst()
		Dim oModelRes As Models.Mdl.CWordRes = Models.Mdl.CWordRes.Inst()
		Dim oComFrmRes As CComFrmWordRes = CComFrmWordRes.Inst()

		' The target list is refilled on every load; each item's data is that target's Font and
		' serves as the working copy that pUpdateTargetFont replaces.
		With cmbFontTarget()

			.AddBegin()

			.AddData(oData.Font(CApConf.EFontTarget.TXT_FIXED), oRes.FIXED_TEXT)
			.AddData(oData.Font(CApConf.EFontTarget.TXT_FREE), oRes.FREE_TEXT)
			.AddData(oData.Font(CApConf.EFontTarget.TXT_CODE), CComWordRes.Inst().CODE())
			.AddData(oData.Font(CApConf.EFontTarget.CHRT_DFD_BOX),
			 		oModelRes.ELM_NM_DFD() & " - " & oComFrmRes.BLK_ITEM)
			.AddData(oData.Font(CApConf.EFontTarget.CHRT_DFD_LINE),
			 		oModelRes.ELM_NM_DFD() & " - " & oComFrmRes.ARW_ITEM)
			.AddData(oData.Font(CApConf.EFontTarget.CHRT_STATE_STATE),
			 		CWordResLogics.Inst().ELM_NM_LOGIC_STATE() & " - " & oComFrmRes.BLK_ITEM)
			.AddData(oData.Font(CApConf.EFontTarget.CHRT_STATE_TRANS),
			 		CWordResLogics.Inst().ELM_NM_LOGIC_STATE() & " - " & oComFrmRes.ARW_ITEM)
			.AddData(oData.Font(CApConf.EFontTarget.GRD_DEF), oRes.GRID_TEXT)
			.AddData(oData.Font(CApConf.EFontTarget.GRD_TTBL), CWordResLogics.Inst().ELM_NM_LOGIC_TTBL())

			.AddEnd()

			' Selecting the first target and then calling pSetFontInfo shows that target's font in
			' the name and size lists.
			.SelectedIndex = 0

		End With

		pSetFontInfo()

	End Sub

#End Region

#Region " データ処理 - フォームからの取得 "

	Protected Overrides Sub pSetFormInfoToData(ByVal v_oData As Object)

		Dim oData As CApConf = DirectCast(v_oData, CApConf)

		With oData

			.ArwDefShape = CType(cmbArwDefShapeMode.SelectedData, CElmLine.ECurveMode)

			.TabClmCnt = CType(cmbTabCnt.SelectedData, CApConf.ETabClmCnt)

			oData("TITLE_BY") = cmbTitleBy().SelectedKey
		End With

		With cmbFontTarget()
			Dim i As Integer
			' Fonts are copied back by position, so the order in which items were added in
			' pSetDataInfoToForm decides which FontList slot each font goes to.
			For i = 0 To .Count - 1
				oData.FontList(i) = .Item(i)
			Next
		End With

	End Sub

#End Region

#Region " データ処理 - データアップデート "

	Protected Overrides Function pDtUpdate() As Boolean
		Dim oData As CApConf = DirectCast(Me.DataInfo(), CApConf)

		' ReflectInfo runs on the configuration before it is stored, and the save result from
		' StoreApConf is returned as the update result.
		oData.ReflectInfo()

		Return CMainCtrl.StoreApConf()

	End Function

#End Region

#Region " 入力チェック - データチェック "

	Protected Overrides Function pDtChk() As Boolean

		Dim oData As CApConf = DirectCast(Me.DataInfo(), CApConf)

		Return True

	End Function

#End Region

	Private Sub pUpdateTargetFont()
		Dim ofnm As FontFamily = DirectCast(cmbFontNm.SelectedData, FontFamily)
		Dim ispz As Integer = CInt(cmbFontSize.SelectedData)

		With cmbFontTarget()
			' A new Font built from the chosen family name and whole-number size replaces only the
			' currently selected target's entry.
			.Item(.SelectedIndex) = New Font(ofnm.Name, ispz)
		End With
	End Sub

	Private Sub pSetFontInfo()
		Dim ofnt As Font = DirectCast(cmbFontTarget.SelectedData, Font)
		cmbFontNm.SelectedData = ofnt.FontFamily
		' The conversion to Integer rounds, e.g. 9.75 becomes 10, which is then looked up in the
		' size list as the string "10".
		Dim ispu As Integer = CType(ofnt.Size, Integer)
		cmbFontSize.SelectedData = CType(ispu, String) & ""


	End Sub

	Private Sub pUpdateTitleBy()

		' Only the key "Name" turns TitleByDscn off; "Comment" or any other key turns it on.
		If cmbTitleBy.SelectedKey = "Name" Then
			CMainCtrl.TitleByDscn = False
		Else
			CMainCtrl.TitleByDscn = True
		End If

	End Sub

#Region " イベント処理 - フォント関連 "

	''' <summary>
	''' Choosing a target only displays its font, while choosing a name or size below writes back to
	''' the selected target.
	''' </summary>
	Private Sub cmbFontTarget_Selected2(ByVal v_oSender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbFontTarget.Selected2
		pSetFontInfo()
	End Sub

	Private Sub cmbFontNm_Selected2(ByVal v_oSender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbFontNm.Selected2
		pUpdateTargetFont()
	End Sub

	Private Sub cmbFontSize_Selected2(ByVal v_oSender As TCtrlBase, ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbFontSize.Selected2
		pUpdateTargetFont()
	End Sub

#End Region

	Private Sub cmbTitleBy_Selected(ByVal v_iIdx As Integer, ByVal v_oData As Object) Handles cmbTitleBy.Selected
		pUpdateTitleBy()
	End Sub

End Class
