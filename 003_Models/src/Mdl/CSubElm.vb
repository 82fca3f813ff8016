' Serves as the base for elements held in a CSubElmList, storing a link to the parent record and
' to the owning list. It also exposes a number kept in the Key string. The list sets these links
' when it adds, creates or moves elements. Name duplicate checks go through the owning list so
' that they cover all siblings.
Imports Util.CLogMgr
Imports CodeStruct
Namespace Mdl
    ''' <summary>
    ''' 内部構造要素
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class CSubElm
        Inherits CBaseElm

        Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlAcs.Com.InnerRec.Data.Rec")

        ''' <summary>親オブジェクト</summary>
        Private m_recParent As CBaseElm

        ''' <summary>親リストオブジェクト</summary>
        Private m_acsParentList As CSubElmList

        Protected Sub New()
        End Sub

        Public Property ParentRec() As CBaseElm
            Get
                Return m_recParent
            End Get
            Set(ByVal recParent As CBaseElm)
                m_recParent = recParent
            End Set
        End Property

        Public Property ParentList() As CSubElmList
            Get
                Return m_acsParentList
            End Get
            Set(value As CSubElmList)
                m_acsParentList = value
            End Set
        End Property

        ''' <summary>
        ''' No is a view of Key: an empty Key reads as -1, and writing a negative value empties Key.
        ''' For example, No = 7 stores "7". A non-numeric Key makes CInt throw.
        ''' </summary>
        Public Property No() As Integer
            Get
                If Key.Length > 0 Then
                    Return CInt(Key)
                End If
                Return -1
            End Get
            Set(value As Integer)
                If value < 0 Then
                    Key = ""
                    Return
                End If
                Key = value.ToString()
            End Set
        End Property

        ''' <summary>
        ''' The copy goes into v_mdlData: after the base copy, the target takes this element's
        ''' parent record and parent list, so it is attached where the source is.
        ''' </summary>
        Public Overrides Sub Copy(v_mdlData As CBaseElm)
            m_oLogger.DmpTrace(ETraceIO.TRACE_IN, Me)
            MyBase.Copy(v_mdlData)
            Dim recElm As CSubElm = CType(v_mdlData, CSubElm)
            recElm.ParentRec = Me.ParentRec
            recElm.ParentList = Me.ParentList
            m_oLogger.DmpTrace(ETraceIO.TRACE_OUT, Me)
        End Sub

        ''' <summary>
        ''' ParentList must be set, because the check is delegated to the list and covers all
        ''' siblings.
        ''' </summary>
        Public Overrides Function ChkNmDup(ByVal v_sNm As String) As Boolean
            Return Me.ParentList.ChkNmDup(v_sNm)
        End Function

        ''' <summary>
        ''' The default does nothing; CSubElmList.SetDataLink calls this for each element, and
        ''' subclasses override it to resolve their links.
        ''' </summary>
        Public Overridable Sub SetDataLinkByCtrl(v_oMdlCtrl As CCtlr)
        End Sub
    End Class
End Namespace
