' Models one logic "element" as a small diagram: an ordered list of positioned child actions
' (CPosAction) and a list of connector lines (CPosConnector) between them. When the sequence holds
' exactly one child, most display and capability members (symbol, colour, text/table/image flags,
' view item) pass through to that child's action; with zero or several children the sequence
' answers for itself. Adding, retyping and removing children keeps the parent behavior info's
' action list in step with the local list. Data is saved and loaded as the XML groups ELM_POS_LIST
' and FLOW_POS_LIST, and SetMdlLink then rebuilds parent, logic-reference and connector links.
' Code is produced by starting at each child with no incoming connector and following the first
' outgoing connector of each child down the chain.
Option Strict On

Imports Models.LogicExp.CActionMaker
Imports BoxView
Imports CodeStruct
Imports CodeStruct.SimpleCode
Imports Models.Lang.CLang
Imports Models.CodeGen
Imports Models.Mdl
Imports Models.Mdl.Pos
Imports System.Drawing
Imports System.Reflection.MemberInfo

Namespace Logics.Exp

''' <summary>
''' A-1. 要素の継承関係による分類　→　要素の種類　→　一連の要素
''' ロジックの要素
''' </summary>
''' <remarks></remarks>
Public Class CLogicElement
    Inherits CActionBase

    ''' <summary>
    ''' A. 処理 (extract, create)
    ''' </summary>
    ''' <remarks></remarks>

#Region "Property"

#Region "ImpleProp"
    ''' <summary>
    ''' Ordered list of positioned children; the real child is each entry's Action. Order matters:
    ''' the first entry is the one used by the single-element members, ExchangeExpInf and
    ''' ImportCode, and the last entry decides where MakeNewElmPos places the next child.
    ''' </summary>
    Private m_acsActPosList As New CElmActionList
    ''' <summary>
    ''' 一連の式リスト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActionPosList() As CLogicElement.CElmActionList
        Get
            Return m_acsActPosList
        End Get
    End Property
    ''' <summary>
    ''' Connector lines between child positions. CPosAction.MakeCode follows them to chain code, and
    ''' SetMdlLink hands this list to the action list through SetPosDataLink.
    ''' </summary>
    Private m_acsConnectorPosList As New CLineList
    ''' <summary>
    ''' コネクタリスト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ConnectorPosList() As CLineList
        Get
            Return m_acsConnectorPosList
        End Get
    End Property
#End Region 'Const

#Region "Override"
    ''------------------------------------------------------------------
    ''  アイコンイメージ (m_oIconImage)
    ''　　Get: m_oIconImage を返す
    ''　　※継承先でセットすること
    ''------------------------------------------------------------------
    Public Overrides Property IconImage() As System.Drawing.Icon
        Get
            ' The setter does nothing, so the getter returns the same resource icon for every
            ' instance whatever was assigned.
            Return My.Resources.ResMdlIcon.behavior
        End Get
        Set(ByVal value As System.Drawing.Icon)
        End Set
    End Property

    ''------------------------------------------------------------------
    ''  アイコンイメージキー (m_sIconImageKey)
    ''　　Get: m_sIconImageKey を返す
    ''　　※継承先でセットすること
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property IconImageKey() As String
        Get
            ' Constant key, identical for every instance.
            Return CStr(3)
        End Get
    End Property

    ''------------------------------------------------------------------
    ''  式記号名
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property ExpSymbol() As String
        Get
            ' With exactly one child, the sequence shows that child's symbol so a one-item
            ' sequence looks like its content; with zero or two or more children the generic
            ' "Element" symbol is returned.
            If IsSingleElm() Then
                Return GetSingleElmExp.ExpSymbol
            Else
                Return "Element"
            End If
        End Get
    End Property
    ''------------------------------------------------------------------
    ''  式記号名
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property ExpSymbol(ByVal v_bForce As Boolean) As String
        Get
            ' Passing True skips the single-child pass-through and always yields "Element"; False
            ' gives the same result as the parameterless ExpSymbol.
            If v_bForce = True Then
                Return "Element"
            Else
                Return ExpSymbol
            End If
        End Get
    End Property
    Public Function IsSingleElm() As Boolean
        ' Only a count of exactly one is the single case; an empty list also returns False, so
        ' members that check this fall back to their own answers rather than touching a missing
        ' child.
        If Me.ActionPosList.Count = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetSingleElm() As CLogicElement.CPosAction
        ' Returns Nothing only for an empty list; with several entries it still returns the first
        ' one, so callers check IsSingleElm before relying on it.
        If ActionPosList.Count = 0 Then Return Nothing
        Return CType(ActionPosList.GetElm(0), CPosAction)
    End Function
    ''' <summary>
    ''' ２つ以上の要素を持っている場合Nothingを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSingleElmExp() As CActionBase
        ' Returns the first child's action whenever the list is non-empty, whatever the count;
        ' Nothing only when the list is empty. Callers that need the single case test IsSingleElm
        ' first.
        If ActionPosList.Count = 0 Then Return Nothing

        Return CType(ActionPosList.GetElm(0), CPosAction).Action
    End Function
    Public Overrides Function GetViewBgColor() As System.Drawing.Color
        ' One child: the child's colour is used so the wrapper is not visible; otherwise the base
        ' colour chosen through pGetViewBgColorId.
        If IsSingleElm() Then
            Return GetSingleElmExp.GetViewBgColor
        Else
            Return MyBase.GetViewBgColor()
        End If
    End Function
    ''' <summary>
    ''' Empty list gives False; two or more children give True without inspecting them; a lone child
    ''' gives False only when it is a CODE action whose code is blank. Example: a single CODE child
    ''' holding "   " trims to length 0 and yields False, while a single G_IF child yields True.
    ''' </summary>
    Public Function HasValidElm() As Boolean
        With ActionPosList
            If .Count = 0 Then
                Return False
            ElseIf .Count > 1 Then
                Return True
            Else
                With CType(.GetElm(0), CPosAction)
                    If .Action.ElmType = CActionBase.EElmType.CODE Then
                        If CType(.Action, CActionCode).Code.Trim.Length > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return True
                    End If
                End With
            End If
        End With
    End Function
    ''------------------------------------------------------------------
    ''  直接代入への参照可否 (一連)
    ''  ※一連の要素は、要素を持っていない場合があるため、
    ''     IsText の値は要素に依存するものとする
    ''    
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property IsSeq() As Boolean
        Get
            ' Every sequence reports itself as a sequence, with or without children.
            Return True
        End Get
    End Property

    ''------------------------------------------------------------------
    ''  直接代入への参照可否
    ''  ※一連の要素は、要素を持っていない場合があるため、
    ''     IsText の値は要素に依存するものとする
    ''    
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property IsText() As Boolean
        Get
            ' Zero or several children are never treated as text; with one child the child's
            ' answer is used.
            If IsSingleElm() = False Then Return False
            Return GetSingleElmExp.IsText
        End Get
    End Property
    Public Overrides ReadOnly Property IsText(ByVal v_bForce As Boolean) As Boolean
        Get
            ' The forced overload always answers False, even for a single child that is text.
            Return False
        End Get
    End Property

    ''------------------------------------------------------------------
    ''  テーブル項目化への参照可否
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property IsTblItem() As Boolean
        Get
            ' Same rule as IsText: only a lone child can make the sequence a table item.
            If IsSingleElm() = False Then Return False
            Return GetSingleElmExp.IsTblItem
        End Get
    End Property

    ''------------------------------------------------------------------
    ''  グラフ項目化への参照可否
    ''------------------------------------------------------------------
    Public Overrides ReadOnly Property IsImgItem() As Boolean
        Get
            ' The fallback here is the opposite of IsText and IsTblItem: with zero or several
            ' children the sequence counts as an image item.
            If IsSingleElm() = True Then
                Return GetSingleElm.Action.IsImgItem
            Else
                Return True
            End If
        End Get
    End Property


    ''------------------------------------------------------------------
    ''  コードの有無
    ''------------------------------------------------------------------
    Public Overrides Function HasCode() As Boolean
        ' One child: the child decides. Several children: True without asking them. Empty: False.
        If IsSingleElm() = True Then
            Return GetSingleElm.Action.HasCode
        Else
            If ActionPosList.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''------------------------------------------------------------------
    ''  メンバの情報を初期化する
    ''------------------------------------------------------------------
    Public Overrides Sub SetParentBehaviorInfoToChild()
        ' The base runs first, then the current ParentBehaviorInfo is pushed into every child
        ' action, which carries it further down through SetParentBehaviorInfoWithChild.
        MyBase.SetParentBehaviorInfoToChild()
        With ActionPosList
            For ii As Int32 = 0 To .Count - 1
                CType(.GetElm(ii), CLogicElement.CPosAction).Action.SetParentBehaviorInfoWithChild(ParentBehaviorInfo)
            Next
        End With
    End Sub
    ''------------------------------------------------------------------
    ''  式の変換
    ''------------------------------------------------------------------
    Public Overrides Sub ExchangeExpInf(ByVal v_eTypeFr As EElmType, ByVal v_recExpFr As CActionBase)
        ' The type argument is ignored; the given action simply replaces the first child's action.
        ' An empty list leaves the sequence unchanged.
        If ActionPosList.Count <> 0 Then
            CType(ActionPosList.GetElm(0), CPosAction).Action = v_recExpFr
        End If
    End Sub

    ''------------------------------------------------------------------
    ''  一連の式リストに追加
    ''　　さらに、式リストにも追加する
    ''------------------------------------------------------------------
    Public Sub AddActionWithPos(ByVal v_recActionPos As CLogicElement.CPosAction)
        ' The entry is added locally first; the action is registered with the parent behavior info
        ' only when that info exists and does not already list it, so an action registered earlier
        ' by SetExp is not added twice.
        ActionPosList.AddRec(v_recActionPos)
        If ParentBehaviorInfo IsNot Nothing Then
            If ParentBehaviorInfo.ExpList.ElmExists(v_recActionPos.Action) = False Then
                ParentBehaviorInfo.AddAction(v_recActionPos.Action)
            End If
        End If
    End Sub
    ''------------------------------------------------------------------
    '' 要素を持つオブジェクトを追加する
    ''------------------------------------------------------------------
    Public Function AddNewElmPos(ByVal v_eType As CActionBase.EElmType) As CPosAction
        ' MakeNewElmPos starts the child as a CODE action; SetExp then swaps it for the requested
        ' type, removing the CODE action from the behavior info and registering the new one.
        ' SetExp reads the behavior info of the new action and of this sequence, so
        ' ParentBehaviorInfo must already be set.
        Dim oPosElm As CPosAction = MakeNewElmPos()
        oPosElm.SetExp(v_eType)
        AddActionWithPos(oPosElm)
        Return oPosElm
    End Function

    ''------------------------------------------------------------------
    ''  要素を追加する
    ''------------------------------------------------------------------
    Public Function AddNewElmPos(ByVal v_oExp As CActionBase) As CPosAction
        ' The default CODE action built by MakeNewElmPos is overwritten by v_oExp before it is
        ' registered, so only v_oExp reaches the behavior info through AddActionWithPos.
        Dim oPosElm As CPosAction = MakeNewElmPos()
        oPosElm.Action = v_oExp
        AddActionWithPos(oPosElm)
        Return oPosElm
    End Function

    ''------------------------------------------------------------------
    ''  要素を持つオブジェクトを作成する
    ''------------------------------------------------------------------
    Public Function MakeNewElmPos() As CPosAction
        ' The first child of an empty sequence is placed at (10, 10).
        Dim ptLoc As New Point(10, 10)
        If Me.ActionPosList.Count > 0 Then
            Dim posElm As CPosAction = CType(ActionPosList.GetLastElm, CPosAction)
            Dim rect1 As Rectangle = posElm.Area
            ' New children stack below the last one with a 10-pixel gap. Example: last area at
            ' (10, 10) sized 100x70 has Bottom 80, so the new child goes to (10, 90).
            ptLoc.X = rect1.Left
            ptLoc.Y = rect1.Bottom + 10
            ' Past a height of 400 the layout starts a new column at the top. Example: last area
            ' Left 10, Top 330, height 70 gives Bottom 400 and Y 410 > 400, so the new child moves
            ' to Y 10 and X = Right 110 + 10 = 120.
            If ptLoc.Y > 400 Then
                ptLoc.Y = 10
                ptLoc.X = posElm.Area.Right + 10
            End If
        End If
        Dim posElmNew As CPosAction = CType(ActionPosList.GetNewRecAndInit, CPosAction)
        ' The parent must be set before InitExp and any later SetExp, because SetExp reaches
        ' ParentBehaviorInfo through this reference.
        posElmNew.ParentRec = Me
        ' Every new child gets the fixed 100x70 size; CalcElmArea can resize it later.
        posElmNew.Area = New Rectangle(ptLoc.X, ptLoc.Y, 100, 70)
        ' InitExp without a type creates a CODE action, links it to the behavior info and applies
        ' its defaults; it does not add it to the behavior info's list.
        posElmNew.InitExp(ParentBehaviorInfo)
        Return posElmNew
    End Function

    Public Sub RemoveElm(ByVal v_recElm As CPosAction)
        ' Unlike AddActionWithPos, the behavior info is used without a Nothing check, so
        ' ParentBehaviorInfo must be set when removing. Connectors that point at the removed child
        ' are left in ConnectorPosList.
        ActionPosList.RemoveRec(v_recElm)
        ParentBehaviorInfo.RemoveAction(v_recElm.Action)
    End Sub

    ''------------------------------------------------------------------
    ''  フローリストに追加
    ''------------------------------------------------------------------
    Public Sub AddFlow(ByVal v_recFlow As CPosConnector)
        ' The connector is added first and then given this sequence as parent.
        ConnectorPosList.AddRec(v_recFlow)
        v_recFlow.ParentRec = Me
    End Sub

    Public Sub RemoveFlow(ByVal v_recFlow As CPosConnector)
        ' Only the connector list changes; the connected children and the behavior info are not
        ' touched.
        ConnectorPosList.RemoveRec(v_recFlow)
    End Sub

    Public Overrides Sub GetStdList(ByVal v_acsStdList As Models.Mdl.CBaseList)
        ' STATE children are collected as they are, without looking inside them; every other child
        ' adds its own entries recursively.
        For Each oElm As CLogicElement.CPosAction In ActionPosList
            Select Case oElm.Action.ElmType
                Case CActionBase.EElmType.STATE
                    v_acsStdList.AddRec(oElm.Action)
                Case Else
                    oElm.Action.GetStdList(v_acsStdList)
            End Select
        Next
    End Sub
    ''------------------------------------------------------------------
    ''  引数リストをセットする
    ''------------------------------------------------------------------
    Public Overrides Sub GetExpElmList(ByVal v_acsElmList As Models.Mdl.CBaseList)
        ' Each child action is added before its own nested elements, giving a depth-first,
        ' parent-before-children order in v_acsElmList.
        For Each oElm As CLogicElement.CPosAction In ActionPosList
            v_acsElmList.AddRec(oElm.Action)
            oElm.Action.GetExpElmList(v_acsElmList)
        Next
    End Sub

    ''------------------------------------------------------------------
    ''  デフォルトの情報を設定する
    ''  (生成時に呼ばれる)
    ''------------------------------------------------------------------
    Public Overrides Sub SetDefaultInfo()
        ' A freshly created sequence always starts with one CODE child at (10, 20) sized 100x70,
        ' so IsSingleElm is True right after creation and the sequence displays as that child. The
        ' child is registered through AddActionWithPos.
        MyBase.SetDefaultInfo()

        ''   既定の要素を追加する
        Dim posElm As CPosAction = CType(ActionPosList.GetNewRecAndInit, CPosAction)
        posElm.ParentRec = Me
        posElm.Area = New Rectangle(10, 20, 100, 70)
        posElm.InitExp(ParentBehaviorInfo)
        AddActionWithPos(posElm)

    End Sub

    ''------------------------------------------------------------------
    ''  指定された文字列（v_sSearch）を探す
    '' 　一連の式リスト内を検索する
    ''------------------------------------------------------------------
    Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
        ' The returned hit count is the sum of the base object's hits, the children's hits and the
        ' connectors' hits; all three searches run and add entries to v_lstInfoList.
        Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                m_acsActPosList.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                m_acsConnectorPosList.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
    End Function

    ''------------------------------------------------------------------
    ''  文字列（v_sSearch）を検索し、文字列（v_sReplace）に置換する
    ''　一連の式リスト内を検索する
    ''------------------------------------------------------------------
    Public Overrides Function ReplaceMdlInfo(ByVal v_sSearch As String, ByVal v_sReplace As String) As Integer
        ' Same summing as the search: base, children and connectors all run, and the total
        ' replacement count is returned.
        Return MyBase.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                m_acsActPosList.ReplaceMdlInfo(v_sSearch, v_sReplace) + _
                m_acsConnectorPosList.ReplaceMdlInfo(v_sSearch, v_sReplace)
    End Function
    ''' <summary>
    '''  コード内の項目名変数名称を置換して返す
    ''' </summary>
    ''' <param name="v_sCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
        ' Titles are replaced in the children's code first and the base replacement is applied to
        ' that result, so both passes see the text in this order.
        Dim sCode As String = v_sCode
        sCode = m_acsActPosList.ReplaceTitleOnCode(sCode)

        Return MyBase.ReplaceTitleOnCode(sCode)
    End Function

    ''------------------------------------------------------------------
    ''  情報をノードへ設定する
    ''------------------------------------------------------------------
    Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
        ' The list groups are written after the base data; GetInfoByNode reads them back by the
        ' same two names.
        MyBase.SetInfoToNode(v_ndGroup)
        v_ndGroup.AddChild(m_acsActPosList.MakeXmlNode("ELM_POS_LIST"))
        v_ndGroup.AddChild(m_acsConnectorPosList.MakeXmlNode("FLOW_POS_LIST"))
    End Sub
    ''------------------------------------------------------------------
    ''  ノードから情報を設定する
    ''------------------------------------------------------------------
    Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
        MyBase.GetInfoByNode(v_ndGroup)
        With v_ndGroup
            ' Each list group is optional, and a missing group leaves that list as it was. Loaded
            ' entries are appended with AddRec; the list is not cleared first.
            If .ChildExists("ELM_POS_LIST") = True Then
                Dim ndArr As Util.CXml.NodeArray = CType(.GetChild("ELM_POS_LIST"), Util.CXml.NodeArray)
                For Each ndGrp As Util.CXml.NodeGroup In ndArr.ChildNodes
                    ' ParentRec is set before loading because CPosAction.GetInfoByNode reaches the
                    ' behavior info through its parent to link the action it creates.
                    Dim recElm As CPosAction = CType(CPosAction.GetNewRec, CPosAction)
                    recElm.ParentRec = Me
                    recElm.GetInfoByNode(ndGrp)
                    m_acsActPosList.AddRec(recElm)
                Next
            End If

            If .ChildExists("FLOW_POS_LIST") = True Then
                Dim ndArr As Util.CXml.NodeArray = CType(.GetChild("FLOW_POS_LIST"), Util.CXml.NodeArray)
                For Each ndGrp As Util.CXml.NodeGroup In ndArr.ChildNodes
                    ' Connectors are loaded after the children, with the same parent-before-load
                    ' order.
                    Dim recElm As CPosConnector = CType(CPosConnector.GetNewRec, CPosConnector)
                    recElm.ParentRec = Me
                    recElm.GetInfoByNode(ndGrp)
                    m_acsConnectorPosList.AddRec(recElm)
                Next
            End If
        End With
    End Sub
    ''' <summary>
    '''  上位の情報をメンバに設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetMdlLink()
        ' Order of steps: owners of both lists, then the behavior info on every child action, then
        ' the link from child positions to the connector list, and only then the recursive link
        ' pass inside each list.
        MyBase.SetMdlLink()
        m_acsActPosList.SetParent(Me)
        m_acsConnectorPosList.SetParent(Me)

        m_acsActPosList.SetLogicRef(ParentBehaviorInfo)
        m_acsActPosList.SetPosDataLink(m_acsConnectorPosList)

        m_acsActPosList.SetMdlLink()
        m_acsConnectorPosList.SetMdlLink()
    End Sub
    ''' <summary>
    '''  データの差異確認
    ''' </summary>
    ''' <param name="v_mdlData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function HasDiff(ByVal v_mdlData As Models.Mdl.CBaseElm) As Boolean
        ' Casting to CLogicElement means any other type raises InvalidCastException. Checks stop
        ' at the first difference: base data, then children, then connectors.
        If MyBase.HasDiff(v_mdlData) = True Then Return True
        With CType(v_mdlData, CLogicElement)
            If m_acsActPosList.ChkDiff(.m_acsActPosList) = True Then Return True
            If m_acsConnectorPosList.ChkDiff(.m_acsConnectorPosList) = True Then Return True
        End With
        Return False
    End Function
    ''' <summary>
    '''  データのコピー (Copy)
    ''' </summary>
    ''' <param name="v_mdlData"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Copy(ByVal v_mdlData As Models.Mdl.CBaseElm)
        ' Data flows from this instance into v_mdlData; the lists copy themselves into the
        ' target's lists. Afterwards the target's lists are given the target as parent, its own
        ' behavior info, and connector links built through SetCloneDataLink, so the copy does not
        ' keep links to this instance.
        MyBase.Copy(v_mdlData)
        Dim recData As CLogicElement = CType(v_mdlData, CLogicElement)
        With recData
            m_acsActPosList.Copy(.m_acsActPosList, ReverseCopyFlg)
            m_acsConnectorPosList.Copy(.m_acsConnectorPosList, ReverseCopyFlg)
            .m_acsActPosList.SetParent(recData)
            .m_acsConnectorPosList.SetParent(recData)

            .m_acsActPosList.SetLogicRef(.ParentBehaviorInfo)
            .m_acsActPosList.SetCloneDataLink(.m_acsConnectorPosList, ReverseCopyFlg)
        End With
    End Sub

    ''' <summary>
    ''' データの削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub DeleteOprt()

        ' Every child action is removed from the behavior info before the lists are deleted, and
        ' the base cleanup runs last, so ParentBehaviorInfo must still be set here.
        For Each oPosElm As CPosAction In ActionPosList
            ParentBehaviorInfo.RemoveAction(oPosElm.Action)
        Next

        m_acsActPosList.DeleteRec()
        m_acsConnectorPosList.DeleteRec()

        MyBase.DeleteOprt()

    End Sub
    ''------------------------------------------------------------------
    ''  編集コントロールの生成
    ''　　　継承先で独自処理を実装する
    ''------------------------------------------------------------------
    Public Overrides Function CreateEditCtrl() As TActionBase
        ' The sequence always edits through a TLogicElementFrame, whatever the children hold.
        Return New TLogicElementFrame
    End Function

    ''' <summary>
    ''' Only children with no incoming connector start a chain; each one's MakeCode then follows
    ''' outgoing connectors. Example: A connected to B plus an unconnected C gives "A", newline,
    ''' "B", newline, "C". B is not emitted separately because it has an incoming connector.
    ''' </summary>
    Public Overrides Function MakeCode() As String
        Dim sCode As String = ""
        For Each oExpPos As CPosAction In ActionPosList
            If oExpPos.PosDirInList.Count = 0 Then
                If sCode.Length > 0 Then sCode += ControlChars.NewLine
                sCode += oExpPos.MakeCode
            End If
        Next
        Return sCode
    End Function

    Public Overrides Sub SetVarConstCodeForBehavior(ByVal v_oFunc As CodeStruct.SimpleCode.CFunc)
        ' Variable and constant code from every child is added to the same function, in list
        ' order.
        For Each oPos As CPosAction In ActionPosList
            oPos.Action.SetVarConstCodeForBehavior(v_oFunc)
        Next
    End Sub
    Public Overrides Sub MakeCounterInfo(ByVal v_oMdlCtrl As CCtlr, ByVal v_bIsJavaLike As Boolean)
        ' Counter information is gathered from every child in list order with the same arguments.
        For Each oPosElm As CPosAction In ActionPosList
            oPosElm.Action.MakeCounterInfo(v_oMdlCtrl, v_bIsJavaLike)
        Next
    End Sub


    Public Overrides Sub ImportCode(ByVal v_sCode As String)
        ' Only the first child can take imported code, and only when it is a CODE action;
        ' otherwise, or with an empty list, nothing changes.
        If ActionPosList.Count = 0 Then Return
        With CType(ActionPosList.GetElm(0), CPosAction)
            If .Action.ElmType = CActionBase.EElmType.CODE Then
                CType(.Action, CActionCode).Code = v_sCode
            End If
        End With
    End Sub
    Public Overrides Function MakeTblItemIfTbl() As CElmTableImg
        ' IsTblItem is True only in the single-child case, so GetSingleElmExp returns an action
        ' here rather than Nothing.
        If IsTblItem = False Then Return Nothing
        Return GetSingleElmExp.MakeTblItemIfTbl
    End Function


#End Region 'Const

#End Region 'Const

#Region "Method"

#Region "Implement"


#Region "ViewItem"

    ''' <summary>
    ''' One CSeqItemCreator is created on first use and then shared by every CLogicElement, since
    ''' the field is Shared.
    ''' </summary>
    Public ReadOnly Property ItemCreator() As CComBoxviewMakeItem
        Get
            If IsNothing(ms_ItemViewMgr) = True Then
                ms_ItemViewMgr = New CSeqItemCreator
            End If
            Return ms_ItemViewMgr
        End Get
    End Property
    Private Shared ms_ItemViewMgr As CSeqItemCreator = Nothing


#End Region 'ViewItem

#End Region 'Implement

#Region "Override_ViewItem"
    Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As CElmMgr, ByVal v_szSize As Size)

        ' One child: the child draws itself at the given size and the sequence's own box is
        ' skipped. Otherwise the base box is drawn and the children and connectors are added after
        ' it.
        If Me.IsSingleElm Then
            GetSingleElmExp.MakeViewItem(v_oItemMgr, v_szSize)
        Else
            MyBase.pMakeViewItem(v_oItemMgr, v_szSize)
            pMakeSeqViewItem(v_oItemMgr)
        End If

    End Sub
    ''' <summary>
    ''' Without a size the sequence always draws its base item plus its children and connectors,
    ''' even when it holds only one child.
    ''' </summary>
    Protected Overrides Sub pMakeViewItem(ByVal v_oItemMgr As CElmMgr)
        MyBase.pMakeViewItem(v_oItemMgr)
        pMakeSeqViewItem(v_oItemMgr)
    End Sub

    ''' <summary>
    ''' Builds a separate item manager for editing. When SeqExtract is set, each non-CODE child also
    ''' draws its inner content inside its own area through pTmp.
    ''' </summary>
    Public Function MakeViewItemForEdit() As CElmMgr
        Dim oItemMgr As New CElmMgr
        pMakeSeqViewItem(oItemMgr)
        If SeqExtract = True Then
            pTmp(oItemMgr)
        End If
        Return oItemMgr
    End Function
    Public Overrides Sub Extract( _
                            ByVal v_rctMine As Rectangle, _
                            ByVal v_oItemMgr As CElmMgr)
        ' The offset places the children and connectors relative to this element's rectangle; it
        ' is reset to (0, 0) afterwards so later additions to the same manager are not shifted.
        v_oItemMgr.OffsetOnAdd = v_rctMine.Location
        pMakeSeqViewItem(v_oItemMgr)
        v_oItemMgr.OffsetOnAdd = New Point
    End Sub
    Private Sub pMakeSeqViewItem(ByVal v_oItemMgr As CElmMgr)
        ' Children are added before connectors, both through the shared item creator.
        ActionPosList.MakeViewItem(v_oItemMgr, ItemCreator)
        ConnectorPosList.MakeViewItem(v_oItemMgr, ItemCreator)
    End Sub
    Private Sub pTmp(ByVal v_oItemMgr As CElmMgr)
        For Each oPosElm As CPosAction In ActionPosList
            ' CODE children are skipped; each other child extracts its content into its own area
            ' in the same manager.
            If oPosElm.Action.ElmType <> CActionBase.EElmType.CODE Then
                oPosElm.Action.Extract(oPosElm.Area, v_oItemMgr)
            End If
        Next
    End Sub
#End Region 'Override_ViewItem

#Region "Modify"
    Protected Overrides Function pReplaceNmOnCodeSub(ByVal v_sBefNm As String, ByVal v_sAftNm As String, ByVal v_bWordRep As Boolean) As Boolean
        ' The loop does not stop at the first hit, so every child gets the replacement; True is
        ' returned if any child reported one.
        Dim bFound As Boolean = False
        For Each oExpPos As CPosAction In ActionPosList
            If oExpPos.Action.ReplaceStrOnCode(v_sBefNm, v_sAftNm, v_bWordRep) = True Then
                bFound = True
            End If
        Next
        Return bFound
    End Function
    Protected Overrides Function pReplaceValGrpOnDt( _
                            ByVal v_recDt As Models.Mdl.Worker.Dt.CDt, _
                            ByVal v_recValGrpBef As Models.Mdl.Worker.Dt.CEnum, _
                            ByVal v_recValGrpAf As Models.Mdl.Worker.Dt.CEnum) As Boolean
        ' As with names, every child is processed and the result is True if at least one child
        ' replaced the value group.
        Dim bFound As Boolean = False
        For Each oExpPos As CPosAction In ActionPosList
            If oExpPos.Action.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf) = True Then
                bFound = True
            End If
        Next
        Return bFound
    End Function
#End Region

    Friend Shared Function GetNewRec() As CBaseElm
        ' Instances are created only through this factory and pCreateClone.
        Return New CLogicElement
    End Function
#End Region

#Region "Override"
    Protected Overrides Function pGetViewBgColorId() As CApConf.ELogicExpColor
        ' Picks the colour entry used by the base GetViewBgColor when the sequence is not shown as
        ' its single child.
        Return CApConf.ELogicExpColor.ELEMENT_LOGIC
    End Function
    ''------------------------------------------------------------------
    ''  説明文の定義処理
    ''　　派生先で必要な場合実装してください
    ''------------------------------------------------------------------
    Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
        ' An empty child node is added before the base adds its description entries.
        v_oRootNode.AddChild("", "")
        MyBase.pSetDscnTree(v_oRootNode)
    End Sub

    Protected Overrides Function pCreateClone() As CBaseElm
        ' A clone starts as a new empty sequence with no default child, since SetDefaultInfo is
        ' not called here.
        Return GetNewRec
    End Function
#End Region
    Public Sub New()
        ' The lists get this instance as owner at construction, before any SetMdlLink or load
        ' runs, so new entries made through pGetNewRec get a parent.
        m_eElmType = EElmType.ELM
        m_sMdlDscn = CWordResLogics.Inst.ELM_NM_LOGIC_SEQ
        m_acsActPosList.ParentRec = Me
        m_acsConnectorPosList.ParentRec = Me
    End Sub

#Region "SubClass"
#Region "List"
    ''' <summary>
    ''' 一連の要素リスト
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CElmActionList
        Inherits CRectList

        ''' <summary>
        ''' Assigns the behavior info directly to each child action; unlike
        ''' SetParentBehaviorInfoToChild, it does not pass it further into the child's own children.
        ''' </summary>
        Public Sub SetLogicRef(ByVal v_recLogic As CActionGrp)
            For ii As Int32 = 0 To Count - 1
                CType(GetElm(ii), CLogicElement.CPosAction).Action.ParentBehaviorInfo = v_recLogic
            Next
        End Sub
        ''------------------------------------------------------------------------
        ''　　refer to base class(MeProxy)
        ''------------------------------------------------------------------------
        Protected Overrides Function pGetNewRec() As Models.Mdl.CBaseElm
            ' Each new entry gets this list and the list's owner as parents, so it can reach the
            ' owning sequence's behavior info.
            Dim recPos As CLogicElement.CPosAction = CType(CLogicElement.CPosAction.GetNewRec(), CLogicElement.CPosAction)
            recPos.ParentList = Me
            recPos.ParentRec = ParentRec
            Return recPos
        End Function

    End Class
#End Region

#Region "Element"
    Public Class CPosAction
        Inherits CRect

#Region "Property"

#Region "ImpleProp"
        ''' <summary>
        ''' Nothing until InitExp, CreateExp with a listed type, GetInfoByNode or the setter
        ''' provides an action.
        ''' </summary>
        Private m_recAction As CActionBase = Nothing
        ''' <summary>
        ''' アクション
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Action() As CActionBase
            Get
                Return m_recAction
            End Get
            Set(ByVal value As CActionBase)
                m_recAction = value
            End Set
        End Property
#End Region 'Const

#Region "Override"

#End Region 'Const

#End Region 'Const
        ''' <summary>
        ''' Assumes the parent is a CLogicElement; any other parent raises InvalidCastException.
        ''' </summary>
        Private ReadOnly Property pParentSeq() As CLogicElement
            Get
                Return CType(ParentRec, CLogicElement)
            End Get
        End Property

#Region "Method"

#Region "Implement"
        ''------------------------------------------------------------------
        ''   計算に必要な要素エリア情報，コードを再生成する
        ''   (要素情報群で使用しているのでPublicにしていますが，
        ''　　 Imple:Logic:ElmInfoListを参照してください。)
        ''------------------------------------------------------------------
        Public Function CalcElmArea() As Point
            ' The action returns its needed size as a Point; X becomes the width and Y the height,
            ' while the current location is kept.
            Dim ptSize As Point = Me.Action.CalcElmArea
            Me.Area = New Rectangle(Area.Location, CType(ptSize, Size))
            Return ptSize
        End Function
        ''------------------------------------------------------------------
        ''  要素の設定（コード）
        ''------------------------------------------------------------------
        Public Sub InitExp(ByVal v_recLogicRef As CActionGrp)
            ' The default child type is CODE.
            InitExp(CActionBase.EElmType.CODE, v_recLogicRef)
        End Sub
        ''------------------------------------------------------------------
        ''  要素の設定（指定された型）
        ''------------------------------------------------------------------
        Public Sub InitExp(ByVal v_eType As CActionBase.EElmType, ByVal v_recLogicRef As CActionGrp)
            ' The action is created, then linked to the behavior info, then given its defaults, in
            ' that order; it is not added to the behavior info's action list here.
            CreateExp(v_eType)
            With m_recAction
                .SetParentBehaviorInfoWithChild(v_recLogicRef)
                .SetDefaultInfo()
            End With

        End Sub
        ''------------------------------------------------------------------
        ''  要素の指定された式に変更
        ''------------------------------------------------------------------  
        Public Sub SetExp(ByVal v_eType As CActionBase.EElmType)
            ' Example: a CODE child changed to G_IF. The CODE action is removed from its behavior
            ' info, a new G_IF action is created with defaults, ExchangeExpInf gets the old type
            ' and action, and the new action is registered. With no previous action, the removal
            ' and exchange steps are skipped.
            Dim eTypeBef As CActionBase.EElmType
            Dim recActionBef As CActionBase = Action
            If recActionBef IsNot Nothing Then
                eTypeBef = Action.ElmType
                Action.ParentBehaviorInfo.RemoveAction(Action)

            End If

            InitExp(v_eType, pParentSeq.ParentBehaviorInfo)
            If recActionBef IsNot Nothing Then
                m_recAction.ExchangeExpInf(eTypeBef, recActionBef)
            End If
            Action.ParentBehaviorInfo.AddAction(Action)

        End Sub
        ''------------------------------------------------------------------
        ''  要素の生成
        ''------------------------------------------------------------------
        Public Sub CreateExp(ByVal v_eType As CActionBase.EElmType)
            ' A type not listed here leaves m_recAction as it was, so a caller passing another
            ' type keeps the previous action or Nothing.
            Select Case v_eType
                Case CActionBase.EElmType.ELM
                    m_recAction = CType(CLogicElement.GetNewRec, CActionBase)
                Case CActionBase.EElmType.STATE
                    m_recAction = CType(CLogicState.GetNewRec, CActionBase)
                Case CActionBase.EElmType.TRUTH
                    m_recAction = CType(CLogicTruth.GetNewRec, CActionBase)
                Case CActionBase.EElmType.CODE
                    m_recAction = CType(CActionCode.GetNewRec, CActionBase)
                Case CActionBase.EElmType.G_IF
                    m_recAction = CType(CActionCondProc.GetNewRec, CActionBase)
                Case CActionBase.EElmType.G_IF_ELSE
                    m_recAction = CType(CLogicExpCondProcWithElse.GetNewRec, CActionBase)
                Case CActionBase.EElmType.G_MULTI_COND
                    m_recAction = CType(CExpMultiCondProc.GetNewRec, CActionBase)
                Case CActionBase.EElmType.G_CASE
                    m_recAction = CType(CExpCaseProc.GetNewRec, CActionBase)
                Case CActionBase.EElmType.LOOP_WHILE
                    m_recAction = CType(CActionLoopProc.GetNewRec, CActionBase)

                Case CActionBase.EElmType.LOOP_FOR
                    m_recAction = CType(CLogicExpCntLoopProc.GetNewRec, CActionBase)
            End Select
        End Sub

        ''------------------------------------------------------------------
        ''  指定名称の識別名がある場合Trueを返す
        ''------------------------------------------------------------------
        Public Overrides Function ChkNmOnCode(ByVal v_sNm As String) As Boolean
            ' True if the base finds the name, otherwise the child action is asked.
            If MyBase.ChkNmOnCode(v_sNm) = True Then Return True
            Return Action.ChkNmOnCode(v_sNm)
        End Function
        ''------------------------------------------------------------------------
        ''   指定項目以外の本オブジェクト保有情報を検索する
        ''（情報検索メソッドのインターフェース）
        ''　in　 v_sSearch: 検索する文字列
        ''       v_lstInfoList: 結果格納オブジェクト領域
        ''　　　 v_mdlViewData：表示オブジェクト
        ''  out　 Integer : 検索該当数
        ''　備考 検索結果はv_lstInfoListを経由して引き渡す
        ''                  CMdlInfoクラス配列形式とする
        ''------------------------------------------------------------------------
        Public Overrides Function MakeSearchInfoList(ByVal v_sSearch As String, ByVal v_lstInfoList As CComMdlViewInfoList, ByVal v_mdlViewData As CBaseElm) As Integer
            ' Hits from the position data and from the child action are summed.
            Return MyBase.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData) + _
                  Action.MakeSearchInfoList(v_sSearch, v_lstInfoList, v_mdlViewData)
        End Function
        ''------------------------------------------------------------------
        ''  コードの生成処理 (表示用コードの生成)
        ''　　　継承先で独自処理を実装する
        ''------------------------------------------------------------------
        Public Function MakeCode() As String
            ' The action's code is followed by the code of the target of the first outgoing
            ' connector, recursively, so only one branch is followed. Any exception at this level
            ' returns an empty string for this entry and what would follow it; a failure in a
            ' deeper call yields empty text only from that point on.
            Try
                Dim sCode As String = Me.Action.MakeCode
                If Me.PosDirOutList.Count > 0 Then
                    Dim recNext As CPosAction = CType(CType(Me.PosDirOutList.GetElm(0), CLogicElement.CPosConnector).PosAreaTo, CPosAction)
                    sCode &= ControlChars.NewLine & recNext.MakeCode
                End If
                Return sCode
            Catch ex As Exception
                Return ""
            End Try
        End Function
        Public Overrides Sub ReflectToDispObj()
            ' The action fills the display item, and the box background is then set from a fixed
            ' colour string, regardless of the action's own view colour.
            Action.SetExpImgToBlkItem(CType(DispItem, CActionBase.CViewItem), True)
            With DispItemAsBox
                .BgColor = Util.CCommon.GetColor("c9caca")
            End With
        End Sub

        Public Overrides Sub SetInfoToNode(ByVal v_ndGroup As Util.CXml.NodeGroup)
            MyBase.SetInfoToNode(v_ndGroup)
            With v_ndGroup
                ' The type is stored as the integer text of the enum and the action's data under
                ' EXP; GetInfoByNode needs both to rebuild the right action class.
                .AddData("TYPE", CStr(Action.ElmType))
                Action.SetInfoToNode(.AddGroup("EXP"))
            End With
        End Sub
        Public Overrides Sub GetInfoByNode(ByVal v_ndGroup As Util.CXml.NodeTree)
            MyBase.GetInfoByNode(v_ndGroup)
            With v_ndGroup
                ' Without TYPE the action is left as it was. Any exception while creating, linking
                ' or loading is swallowed, leaving Action as whatever had been set before the
                ' failure.
                If .ChildExists("TYPE") = True Then
                    ' CInt converts the stored text back to the enum's integer value before the
                    ' cast.
                    Dim eType As CActionBase.EElmType = CType(CInt(.GetChildVal("TYPE")), CActionBase.EElmType)

                    Dim ndGroup As Util.CXml.NodeGroup = CType(.GetChild("EXP"), Util.CXml.NodeGroup)
                    Try
                        CreateExp(eType)
                        Action.SetParentBehaviorInfoWithChild(pGetLogicRef)
                        Action.GetInfoByNode(ndGroup)
                    Catch ex As Exception
                    End Try
                End If
            End With
        End Sub
        Private Function pGetLogicRef() As CActionGrp
            ' Requires ParentRec to be a CLogicElement, which the sequence sets before loading
            ' entries.
            Return CType(ParentRec, CLogicElement).ParentBehaviorInfo
        End Function
        ''' <summary>
        '''  上位の情報をメンバに設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetMdlLink()
            MyBase.SetMdlLink()
            ' Action can be Nothing here, for example after a load with no TYPE, so the link step
            ' is skipped then.
            If IsNothing(Action) = False Then
                Action.SetMdlLink()
            End If
        End Sub
        ''' <summary>
        ''' データの差異確認
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function HasDiff(ByVal v_mdlData As Models.Mdl.CBaseElm) As Boolean
            If MyBase.HasDiff(v_mdlData) = True Then Return True
            ' Compares actions only after the position data matched; v_mdlData must be a
            ' CPosAction.
            With CType(v_mdlData, CLogicElement.CPosAction)
                If Action.HasDiff(.Action) = True Then Return True
            End With
            Return False
        End Function
        ''' <summary>
        '''  データのコピー (Copy)
        ''' </summary>
        ''' <param name="v_mdlData"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Copy(ByVal v_mdlData As Models.Mdl.CBaseElm)
            ' Copies into v_mdlData: the target first gets a fresh action of the same type,
            ' sharing this entry's behavior info, and this action then copies its data into it.
            MyBase.Copy(v_mdlData)

            With CType(v_mdlData, CLogicElement.CPosAction)
                .CreateExp(Action.ElmType)
                .Action.ParentBehaviorInfo = Action.ParentBehaviorInfo
                Action.Copy(.Action)
            End With

        End Sub
        ''' <summary>
        ''' データの削除処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub DeleteOprt()

            ' Deleting an entry only deletes its action's data; removal from the behavior info is
            ' done by the owning sequence.
            Action.DeleteOprt()

        End Sub

        Public Sub ReplaceNmOnCode(ByVal v_sBefNm As String, ByVal v_sAftNm As String)
            Action.ReplaceNmOnCode(v_sBefNm, v_sAftNm)
        End Sub
        Public Overrides Function ReplaceTitleOnCode(ByVal v_sCode As String) As String
            Return Action.ReplaceTitleOnCode(v_sCode)
        End Function
        Public Sub ReplaceValGrpOnDt( _
                            ByVal v_recDt As Models.Mdl.Worker.Dt.CDt, _
                            ByVal v_recValGrpBef As Models.Mdl.Worker.Dt.CEnum, _
                            ByVal v_recValGrpAf As Models.Mdl.Worker.Dt.CEnum)
            Action.ReplaceValGrpOnDt(v_recDt, v_recValGrpBef, v_recValGrpAf)
        End Sub

        Public Function ChkForGen(ByVal v_oChkCtrl As CChk) As Boolean
            Return Action.ChkForGen(v_oChkCtrl)
        End Function
#End Region 'Implement

#Region "Override"

#End Region 'Override

#End Region 'Method

        Friend Shared Function GetNewRec() As CBaseElm
            Return New CPosAction
        End Function

        ''------------------------------------------------------------------
        ''  説明文の定義処理
        ''　　派生先で必要な場合実装してください
        ''------------------------------------------------------------------
        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub

        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function

        ''' <summary>
        ''' Private so entries are created only through GetNewRec.
        ''' </summary>
        Private Sub New()

        End Sub
    End Class
#End Region

    Public Class CPosConnector
        Inherits CLine

#Region "Override"
        Public Overrides Sub ReflectToDispObj()
            MyBase.ReflectToDispObj()
        End Sub
#End Region 'Override
        Friend Shared Function GetNewRec() As CBaseElm
            Return New CPosConnector
        End Function
        ''------------------------------------------------------------------
        ''  説明文の定義処理
        ''　  派生先で必要な場合実装してください
        ''------------------------------------------------------------------
        Protected Overrides Sub pSetDscnTree(ByVal v_oRootNode As Util.CTreeNode)
            v_oRootNode.AddChild("", "")
            MyBase.pSetDscnTree(v_oRootNode)
        End Sub
        Protected Overrides Function pCreateClone() As CBaseElm
            Return GetNewRec()
        End Function
        ''' <summary>
        ''' Private so connectors are created only through GetNewRec; each one starts with
        ''' HasMemoAnyPos set to False.
        ''' </summary>
        Private Sub New()
            HasMemoAnyPos = False
        End Sub
    End Class
#End Region 'SubClass

End Class

End Namespace
