' CActionCode is an action element that holds one free-text code string and fits it into the base
' element's lifecycle: search and replace, XML save and load, difference checks, copying, renaming
' and drawing. Most overrides call the base version first and then add handling of m_sCode, so the
' base's own data is always processed before the code text. The constructor is private, so
' instances come from the shared GetNewRec factory, which pCreateClone also uses. Drawing builds
' one borderless text box from the code and renders it into a temporary bitmap.
Imports System.Drawing

Imports Util.CLogMgr.Logger

Namespace Logics.Exp
  Public Class CActionCode
    Inherits CActionBase

#Region "Eas 사용 정보인 경우 - Exp 연산 : Exp 연산 내용 및 Code / Action : Action Code"

#Region "Logger"

    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlAcs.Worker.Logic.PrFnc.Acs.Fnc")

#End Region

#Region "Code"

    ''' <summary>
    ''' A new instance starts with an empty string, so the Trim, Length and IndexOf checks on Code
    ''' work before any load.
    ''' </summary>
    Private m_sCode As String = ""

    Public Property Code As String
      Get
        Return m_sCode
      End Get
      Set(value As String)
        m_sCode = value
      End Set
    End Property

#End Region

    Public Overrides ReadOnly Property IsText() As Boolean
      Get
        IsText = True
      End Get
    End Property

#Region "자식 클래스에서 정의 : IsDefineExpActn  true 경우"

    Public Overrides ReadOnly Property ExpSymbol As String
      Get
        ExpSymbol = "Code"
      End Get
    End Property

    Public Overrides Property IconImage As Icon
      Get
        Return My.Resources.ResMdlIcon.behavior
      End Get
      Set(value As Icon)

      End Set
    End Property

    Public Overrides ReadOnly Property IconImageKey As String
      Get
        IconImageKey = CStr(7)

      End Get
    End Property

#End Region

#Region "자식 클래스에서 정의 CheckCode 인 경우 true"

    Public Overrides Function HasCode() As Boolean
      ' Only non-whitespace text counts as code; a value of "   " gives False.
      If Code.Trim.Length > 0 Then
        HasCode = True
      Else
        HasCode = False
      End If
    End Function

#End Region

#Region "자식 클래스에서 정의 CheckCode 인 경우 내용이 있으면 액션박스 내부 안전폭 구하기"

    Public Overrides Function CalcElmArea() As Point

      ' The 70 is overwritten on the next line. The result is a fixed 100 in X and 15 per entry
      ' from GetStringConts in Y, so four entries give (100, 60) and an empty list gives (100, 0).
      Dim intWidth As Integer = 70
      Dim lstContants As Util.CList = Util.CSrchRep.GetStringConts(Code)
      intWidth = lstContants.Count * 15
      Return New Point(100, intWidth)

    End Function

#End Region

#Region "Search / Replace"

    Public Overrides Function MakeSearchInfoList(v_sSearch As String, _
                                                 v_lstInfoList As CComMdlViewInfoList, _
                                                 v_mdlViewData As Models.Mdl.CBaseElm) As Integer

      ' The base count comes first, and matches found in the code text are added to it.
      Dim intCnt As Integer = MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)

      intCnt += pSearchStrAndAddToList(m_sCode, _
                                       v_sSearch, _
                                       v_lstInfoList, _
                                       v_mdlViewData)

      Return intCnt

    End Function

    Public Overrides Function ReplaceMdlInfo(v_sSearch As String, _
                                              v_sReplace As String) As Integer

      Dim intCnt As Integer = MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace)

      ' m_sCode is passed as both the searched text and the last argument, and the returned count
      ' is added to the base's count.
      intCnt += pSearchStrRep(m_sCode, _
                              v_sSearch, _
                              v_sReplace, _
                              m_sCode)

      Return intCnt

    End Function

#End Region

#Region "Xml Manager"

    Public Overrides Sub SetInfoToNode(v_ndGroup As Util.CXml.NodeGroup)

      MyBase.SetInfoToNode(v_ndGroup)
      Dim ndDt As Util.CXml.NodeTree = CType(v_ndGroup, Util.CXml.NodeTree)

      With ndDt
        ' The key "CODE" must match the one read in GetInfoByNode, or saved code would not load
        ' back.
        .AddData("CODE", m_sCode)
      End With

    End Sub

    Public Overrides Sub GetInfoByNode(v_ndGroup As Util.CXml.NodeTree)

      MyBase.GetInfoByNode(v_ndGroup)

      With v_ndGroup
        m_sCode = .GetChildVal("CODE")
      End With

    End Sub

#End Region

#Region "Data Link"

    Public Overrides Sub SetMdlLink()

      MyBase.SetMdlLink()

    End Sub

#End Region

#Region "Differ"

    Public Overrides Function HasDiff(v_mdlData As Models.Mdl.CBaseElm) As Boolean

      ' Any difference found by the base comparison ends the check early.
      If MyBase.HasDiff(v_mdlData) = True Then '자식클래스도 비교하기
        HasDiff = True
        Exit Function
      End If

      ' DirectCast throws if the compared element is not a CActionCode.
      With DirectCast(v_mdlData, CActionCode)
        ' When NoCodeDiffChk is set, code text is ignored, so two elements that differ only in
        ' code count as equal.
        If Not CMainCtrl.NoCodeDiffChk Then
          If .m_sCode <> m_sCode Then
            HasDiff = True
            Exit Function
          End If
        End If
      End With

      HasDiff = False

    End Function

#End Region

#Region "Clone and Paste Data"

    Public Overrides Sub Copy(v_mdlData As Models.Mdl.CBaseElm)

      ' Copy writes from this instance into the argument, so v_mdlData is the target.
      With DirectCast(v_mdlData, CActionCode)
        MyBase.Copy(v_mdlData)

        .m_sCode = m_sCode

      End With

    End Sub

#End Region

#Region "수동버그분석 관련 TView"


    Public Overrides Function CreateEditCtrl() As TActionBase

      CreateEditCtrl = New TActionCode With {
        .AutoChangeMode = True
      }

    End Function

    Public Overrides Function MakeCode() As String
      MakeCode = Code
    End Function
    Public Overrides Sub ImportCode(v_sCode As String)
      Code = v_sCode
    End Sub

    Protected Overrides Sub pMakeViewItem(v_oItemMgr As BoxView.CElmMgr)

      MyBase.pMakeViewItem(v_oItemMgr)

      If Code.Trim.Length = 0 Then
        Exit Sub
      Else
        Dim oState As New BoxView.CElmBox
        oState.NoBg = True
        oState.NoFrame = True
        oState.Txt = MakeViewCode(Code)
        oState.AutoSize = True
        ' The large starting rectangle together with AutoSize lets the box fit its text.
        oState.Rect = New Rectangle(0, 0, 2000, 2000)
        With v_oItemMgr
          .AddItem(oState)
          Dim rct As Rectangle = .AreaUpdate
          ' The bitmap is sized from AreaUpdate and disposed as soon as DrawItem returns, so the
          ' drawn pixels are not kept.
          Using bmp As New Bitmap(rct.Width, rct.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
              .DrawItem(g)
            End Using
          End Using
        End With
      End If

    End Sub

    Friend Shared Function GetNewRec() As Models.Mdl.CBaseElm
      Return New CActionCode
    End Function

    Protected Overrides Function pReplaceNmOnCodeSub(v_sBefNm As String, _
                                                     v_sAftNm As String, _
                                                     v_bWordRep As Boolean) As Boolean
      Dim sCode As String = Code

      ' Empty code, or code that lacks the old name, leaves the text unchanged and returns False.
      If sCode.Length = 0 Then Return False
      If sCode.IndexOf(v_sBefNm) < 0 Then Return False

      sCode = Nothing

      Dim sCodeOld As String = Code

      ' Plain mode replaces every substring, so replacing "ab" with "x" turns "abc ab" into "xc
      ' x". Word mode delegates to ReplaceWord. True is returned only if the text actually
      ' changed.
      If v_bWordRep Then
        Code = Util.CSrchRep.ReplaceWord(Code, v_sBefNm, v_sAftNm)
      Else
        Code = Code.Replace(v_sBefNm, v_sAftNm)
      End If

      If sCodeOld <> Code Then
        Return True
      Else
        Return False
      End If
    End Function

    Protected Overrides Function pReplaceValGrpOnDt( _
                              v_recDt As Models.Mdl.Worker.Dt.CDt, _
                              v_recValGrpBef As Models.Mdl.Worker.Dt.CEnum, _
                              v_recValGrpAf As Models.Mdl.Worker.Dt.CEnum) As Boolean

      ' Code that does not mention the data item's name cannot use its value group, so the rewrite
      ' is skipped.
      If Code.IndexOf(v_recDt.Nm) < 0 Then
        pReplaceValGrpOnDt = False
        Exit Function
      End If
      Dim sChanged As String = v_recDt.ReplaceValGrpOnCode(Code, v_recValGrpBef, v_recValGrpAf)
      ' Code is assigned only when the rewritten text differs, and that is also the only case that
      ' reports True.
      If sChanged <> Code Then
        Code = sChanged
        pReplaceValGrpOnDt = True
      Else
        pReplaceValGrpOnDt = False
        Exit Function
      End If

    End Function


#Region "수동버그분석"

    Protected Overrides Sub pSetDscnTree(v_oRootNode As Util.CTreeNode)

      '기본 구조 만들기
      v_oRootNode.AddChild(CWordResLogics.Inst.ELM_LOGIC_CODE(), "")
      ' An empty child follows the code heading, before the base adds its own entries.
      v_oRootNode.AddChild("", "")

      MyBase.pSetDscnTree(v_oRootNode)

    End Sub

    Protected Overrides Function pCreateClone() As Models.Mdl.CBaseElm

      Return GetNewRec()

    End Function

    Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor

      Return CApConf.ELogicExpColor.CODE_DEF

    End Function

#End Region

    ''' <summary>
    ''' The element type and description are set here, after the base constructor has run.
    ''' </summary>
    Private Sub New() '생성할 수 없게 함. 

      MyBase.New()
      m_eElmType = EElmType.CODE

      m_sMdlDscn = CWordResLogics.Inst.ELM_LOGIC_CODE()
    End Sub

#End Region

#End Region

  End Class
End Namespace
