' Abstract model for a constant group that is either an enumeration or a set of defines. It
' carries the group flags and a ValAcs list of ValInf value entries. Each entry's full name is its
' parent's name, an underscore and its own name, and that full name drives lookups, code-usage
' checks and title substitution. SetInfoToNode and GetInfoByNode move the flags through node data
' keyed by fixed names. Copy and HasDiff cover the same fields and the value list, and both expect
' the argument to be of the same type.
Imports System.Windows.Forms
Imports Models.CodeGen
Imports Util
Imports Util.CErrHndl
Imports Util.CLogMgr
Imports Util.CXml

Namespace Mdl

	''' <summary>
	''' Base for one constant group; the value list's elements must be ValInf entries, because every
	''' loop here casts them to that type.
	''' </summary>
	Public MustInherit Class CEnumBase
		Inherits CNode

		''' <summary>
		''' Collection of a group's value entries; callers cast each element to ValInf.
		''' </summary>
		Public Class ValAcs
			Inherits CSubElmList

			Private m_oLogger As Logger = CMainCtrl.GetLogger( _
				"MdlAcs.Pr.CnstGrp.CnstDt.Acs")

			''' <summary>
			''' Linear scan in list order; an empty list returns False, and duplicate full names
			''' still return True.
			''' </summary>
			Public Function ExistsByFullNm( _
					ByVal v_sFullNm As String _
					) As Boolean

				Dim i As Integer

				For i = 0 To Me.Count - 1
					If CType(Me.GetElm(i), ValInf).FullNm = v_sFullNm Then
						Return True
					End If
				Next

				Return False

			End Function

			Protected Overrides Function pGetNewRec() As CBaseElm

				Return Nothing

			End Function

		End Class

		''' <summary>
		''' One constant value; ParentRec must be set before FullNm, PrefixNm or FullTitle are read.
		''' </summary>
		Public MustInherit Class ValInf
			Inherits CSubElm

			Private m_oLogger As Logger = CMainCtrl.GetLogger( _
				"MdlAcs.Worker.Dt.CnstGrp.CnstDt.Rec")

			Private m_bIsGen As Boolean
			Private m_sValue As String
			''' <summary>
			''' Shared across all ValInf instances and incremented once per construction.
			''' </summary>
			Private Shared ms_iDbgIdx As Integer = 0

			Public Property IsGen() As Boolean
				Get
					Return m_bIsGen
				End Get
				Set(ByVal value As Boolean)
					m_bIsGen = value
				End Set
			End Property

			Public Property Value() As String
				Get
					Return m_sValue
				End Get
				Set(ByVal value As String)
					m_sValue = value
				End Set
			End Property

			''' <summary>
			''' For example, a value named RED under a group named COLOR gives "COLOR_RED".
			''' </summary>
			Public Overrides ReadOnly Property FullNm() As String
				Get
					Return PrefixNm & Me.Nm
				End Get
			End Property

			''' <summary>
			''' 接頭辞名称を取得する
			''' </summary>
			Public ReadOnly Property PrefixNm() As String
				Get
					Return Me.ParentRec.Nm & "_"
				End Get
			End Property

			''' <summary>
			''' Built the same way as FullNm but from titles, for example "Color_Red".
			''' </summary>
			Public ReadOnly Property FullTitle() As String
				Get
					Return Me.ParentRec.Title & "_" & Me.Title
				End Get
			End Property

			Public Overrides ReadOnly Property IsGrpChild() As Boolean
				Get
					Return True
				End Get
			End Property

			''' <summary>
			''' モデル管理フォーム内に表示する要素を取得する
			''' </summary>
			''' <remarks>モデル管理フォーム上の処理として使用する</remarks>
			Public Overrides Function GetElmInMdlMgrForm() As CBaseElm

				' The management form lists the owning group rather than the individual value.
				Return Me.ParentRec

			End Function

			''' <summary>
			''' コード上の表記を対応するタイトルに置き換える
			''' </summary>
			Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String

				' Replaces whole-word occurrences of the full name, not just the short name, with
				' this value's title.
				Return CSrchRep.ReplaceWord(v_sCode, FullNm, Me.Title)

			End Function

			Public Overrides Sub SetInfoToNode( _
					ByVal v_ndGroup As NodeGroup)

				m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

				MyBase.SetInfoToNode(v_ndGroup)

				' CStr of a Boolean gives "True" or "False", which CBool in GetInfoByNode converts
				' back.
				v_ndGroup.AddData("IS_GEN", CStr(m_bIsGen))
				v_ndGroup.AddData("VALUE", m_sValue)

				m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

			End Sub

			Public Overrides Sub GetInfoByNode( _
					ByVal v_ndGroup As NodeTree)

				m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

				MyBase.GetInfoByNode(v_ndGroup)

				' CBool throws InvalidCastException if IS_GEN is missing or not Boolean text.
				m_bIsGen = CBool(v_ndGroup.GetChildVal("IS_GEN"))
				m_sValue = v_ndGroup.GetChildVal("VALUE")

				m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

			End Sub

			''' <summary>
			''' Checks the base fields first. IsGen is not compared, so only the value text counts
			''' as a difference here. The argument must be a ValInf, or the cast throws.
			''' </summary>
			Public Overrides Function HasDiff( _
					ByVal v_mdlData As CBaseElm) As Boolean

				Dim mdlOrigData As CEnumBase.ValInf

				If MyBase.HasDiff(v_mdlData) Then
					Return True
				End If

				mdlOrigData = CType(v_mdlData, CEnumBase.ValInf)

				'定数値が異なる場合
				If mdlOrigData.m_sValue <> Me.m_sValue Then
					Return True
				End If

				Return False

			End Function

			Public Overrides Sub SetMdlLink()

			End Sub

			''' <summary>
			''' Copies from this instance into the argument, so the argument is the target.
			''' </summary>
			Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)

				Dim mdlData As CEnumBase.ValInf

				m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

				MyBase.Copy(v_mdlData)

				mdlData = CType(v_mdlData, CEnumBase.ValInf)
				With mdlData
					.m_bIsGen = Me.m_bIsGen
					.m_sValue = Me.m_sValue
				End With

				m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

			End Sub

			Public Overrides Function CreateEditForm() As FBaseEdit

				Return Nothing

			End Function

			Protected Sub New()

				ms_iDbgIdx += 1

				' New entries start as generated, with an empty value.
				Me.m_bIsGen = True
				Me.m_sValue = ""

			End Sub

		End Class

		Private m_oLogger As Logger = CMainCtrl.GetLogger( _
			"MdlAcs.Worker.Dt.CnstGrp.Rec")

		Private m_bIsEnum As Boolean
		Private m_sDataType As String
		Private m_acsValList As ValAcs
		Private m_bIsAutoNum As Boolean
		Private Shared ms_iDbgIdx As Integer = 0

		Public Property IsEnum() As Boolean
			Get
				Return Me.m_bIsEnum
			End Get
			Set(ByVal value As Boolean)
				Me.m_bIsEnum = value
			End Set
		End Property

		Public Property DataType() As String
			Get
				Return Me.m_sDataType
			End Get
			Set(ByVal value As String)
				Me.m_sDataType = value
			End Set
		End Property

		''' <summary>
		''' 定数データ値を表すパラメータアイテムを取得・設定する
		''' </summary>
		''' <remarks>
		''' 配列クラスはオーバーライド先で定義する必要がある
		''' 本来プロパティは継承不能だが、抽象プロパティを定義して対応する</remarks>
		Public Overridable Property ValList() As ValAcs
			Get
				Return Me.m_acsValList
			End Get
			Set(ByVal value As ValAcs)
				Me.m_acsValList = value
			End Set
		End Property

		Public Property IsAutoNum() As Boolean
			Get
				Return Me.m_bIsAutoNum
			End Get
			Set(ByVal value As Boolean)
				Me.m_bIsAutoNum = value
			End Set
		End Property

		''' <summary>
		''' Reads the DEFINE_MODE description: index 1 when the group is an enumeration, 0
		''' otherwise.
		''' </summary>
		Public ReadOnly Property DefineDscn() As String
			Get

				Dim sDscn As String
				Dim enumT As CComEnumValue.EEnumKind

				enumT = CComEnumValue.EEnumKind.DEFINE_MODE
				If Me.IsEnum Then
					sDscn = CMainCtrl.GetEnumDscn(enumT, 1)
				Else
					sDscn = CMainCtrl.GetEnumDscn(enumT, 0)
				End If

				Return sDscn

			End Get
		End Property

		''' <summary>
		''' Overwrites every value with its list position as text, so three entries become "0", "1"
		''' and "2".
		''' </summary>
		Public Sub ResetVal()

			Dim i As Integer

			With Me.ValList
				For i = 0 To .Count - 1
					CType(.GetElm(i), CEnumBase.ValInf).Value = CStr(i)
				Next
			End With

		End Sub

		''' <summary>
		''' Returns the first entry whose full name matches, or Nothing if none does.
		''' </summary>
		Public Function GetValByFullNm( _
				ByVal v_sFullNm As String _
				) As CEnumBase.ValInf

			Dim i As Integer

			With Me.ValList
				For i = 0 To .Count - 1
					Dim mdlVal As ValInf = CType(.GetElm(i), ValInf)
					If v_sFullNm = mdlVal.FullNm Then
						Return mdlVal
					End If
				Next
			End With

			Return Nothing

		End Function

		''' <summary>
		''' 値を取得する
		''' </summary>
		''' <param name="v_sValue">検索する値</param>
		''' <returns>CEnumBase.ValInf	値情報</returns>
		Public Function GetValByValue( _
				ByVal v_sValue As String _
				) As ValInf

			Dim i As Integer

			' The match is on the string itself, so "01" does not find an entry whose value is
			' "1".
			With Me.ValList
				For i = 0 To .Count - 1
					Dim mdlVal As ValInf = CType(.GetElm(i), ValInf)
					If v_sValue = mdlVal.Value Then
						Return mdlVal
					End If
				Next
			End With

			Return Nothing

		End Function

		''' <summary>
		''' 新規レコード用複製モデルを作成する
		''' </summary>
		''' <remarks>サブインスタンスは子要素が存在しないため，
		''' 親インスタンスでオーバーライド出来るようCloneForNewRecordを定義する</remarks>
		Public Overrides Function CloneForNewRecord() As CBaseElm

			Dim mdlClone As CEnumBase

			' The clone comes from the base implementation; it is then always marked deletable.
			mdlClone = CType(MyBase.CloneForNewRecord(), CEnumBase)
			mdlClone.IsDeletable = True

			Return mdlClone

		End Function

		''' <summary>
		''' 検索リストにモデル構造オブジェクトを連結する
		''' </summary>
		''' <param name="v_sSearch">検索文字列</param>
		''' <param name="v_lstInfoList">検索結果設定先</param>
		''' <returns>Integer	追加数</returns>
		Public Overrides Function MakeSearchInfoList( _
				ByVal v_sSearch As String, _
				ByVal v_lstInfoList As CComMdlViewInfoList) As Integer

			' The result is the base count plus the value list's count; Me is passed so the list's
			' hits refer to this group.
			Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList) + _
					Me.m_acsValList.MakeSearchInfoList(v_sSearch, v_lstInfoList, Me)

		End Function

		''' <summary>
		''' モデル情報を置換する
		''' </summary>
		''' <param name="v_sSearch">検索文字列</param>
		''' <param name="v_sReplace">置換文字列</param>
		Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer

			' Returns the total number of replacements made on the group itself and on its values.
			Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + Me.m_acsValList.ReplaceMdlInfo(v_sSearch, v_sReplace)

		End Function

		''' <summary>
		''' コード上のモデル情報をモデルタイトルに置換する
		''' </summary>
		''' <param name="v_sCode">コード</param>
		''' <returns>string	置換結果</returns>
		Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String

			Dim sRes As String

			sRes = v_sCode

			With Me.ValList
				' Entries are processed in list order against the text as it changes. A name that
				' an earlier replacement has altered is no longer found.
				For i As Integer = 0 To .Count - 1
					With CType(.GetElm(i), ValInf)
						'定数文字列が含まれる場合置換
						If sRes.IndexOf(.FullNm) >= 0 Then
							sRes = .ReplaceTitleOnCode(sRes)
						End If
					End With
				Next
			End With

			Return sRes

		End Function

		Public Overrides Sub InitOprt()

			MyBase.InitOprt()

			' After the base initialisation, the data type is reset to the default format type.
			m_sDataType = CComFmt.DATA_TYPE_DEF

		End Sub

		''' <summary>
		''' コード上で有効な要素であるか否かを返す
		''' </summary>
		''' <param name="v_sCode">コード文字列</param>
		Public Overrides Function ChkElmUsedOnCode(ByVal v_sCode As String) As Boolean

			Dim mdlVal As CEnumBase.ValInf

			'列挙型名称が含まれない場合
			If v_sCode.IndexOf(Me.Nm) < 0 Then
				Return False
			End If

			'定数文字列が含まれる場合（コード文字列は単語に限定する）
			For Each mdlVal In Me.ValList
				' Matches whole words only, so a full name that is only part of a longer
				' identifier does not count.
				If CSrchRep.SearchWordOnCCode(v_sCode, mdlVal.FullNm, 0, False) >= 0 Then
					Return True
				End If
			Next

			Return False

		End Function

		Public Overrides Sub SetInfoToNode( _
			ByVal v_ndGroup As NodeGroup)

			MyBase.SetInfoToNode(v_ndGroup)

			v_ndGroup.AddData("IS_ENUM", CStr(m_bIsEnum))
			v_ndGroup.AddData("DATA_TYPE", m_sDataType)
			v_ndGroup.AddData("IS_AUTO_NUM", CStr(m_bIsAutoNum))
			' The value list is written as a child node named CNST_DT, while the flags are written
			' as plain data entries.
			v_ndGroup.AddChild(Me.m_acsValList.MakeXmlNode("CNST_DT"))

		End Sub

		Public Overrides Sub GetInfoByNode( _
			ByVal v_ndGroup As NodeTree)

			MyBase.GetInfoByNode(v_ndGroup)

			With v_ndGroup
				' These keys must match those written in SetInfoToNode; CBool throws on missing or
				' non-Boolean text.
				m_bIsEnum = CBool(.GetChildVal("IS_ENUM"))
				m_sDataType = .GetChildVal("DATA_TYPE")
				m_bIsAutoNum = CBool(.GetChildVal("IS_AUTO_NUM"))
			End With

		End Sub

		Public Overrides Function HasDiff(ByVal v_mdlData As CBaseElm) As Boolean

			Dim mdlClone As CEnumBase

			If MyBase.HasDiff(v_mdlData) Then
				Return True
			End If

			mdlClone = CType(v_mdlData, CEnumBase)

			'列挙型フラグが異なる場合
			If mdlClone.m_bIsEnum <> Me.m_bIsEnum Then
				Return True
			End If

			'定数データ型が異なる場合
			If mdlClone.m_sDataType <> Me.m_sDataType Then
				Return True
			End If

			'定数自動番号化が異なる場合
			If mdlClone.m_bIsAutoNum <> Me.m_bIsAutoNum Then
				Return True
			End If

			'定数値リストに差分がある場合
			If Me.m_acsValList.ChkDiff(mdlClone.m_acsValList) Then
				Return True
			End If

			Return False

		End Function

		Public Overrides Sub SetMdlLink()

		End Sub

		Public Overrides Sub Copy(ByVal v_mdlData As CBaseElm)

			Dim mdlData As CEnumBase

			m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)

			MyBase.Copy(v_mdlData)

			' The argument is the target of the copy and must be a CEnumBase, or the cast throws.
			mdlData = CType(v_mdlData, CEnumBase)
			With mdlData
				.m_bIsEnum = Me.m_bIsEnum
				.m_sDataType = Me.m_sDataType
				.m_bIsAutoNum = Me.m_bIsAutoNum
				'定数リストを設定する
				Me.m_acsValList.Copy(.m_acsValList, Me.ReverseCopyFlg)
				'定数リストに親を設定する
				.m_acsValList.SetParent(mdlData)
			End With

			m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)

		End Sub

		Public Overrides Function CreateEditForm() As FBaseEdit

			Return Nothing

		End Function

		Protected Sub New()

			ms_iDbgIdx += 1

			Me.m_bIsEnum = False
			Me.m_sDataType = ""
			' Each group owns its own list instance; Copy fills the target's list rather than
			' sharing it.
			Me.m_acsValList = New ValAcs

			' New groups start as defines with auto-numbering on and an empty data type until
			' InitOprt runs.
			Me.m_bIsAutoNum = True

		End Sub

	End Class

End Namespace
