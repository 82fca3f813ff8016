''' <summary>
''' ビヘイビアのリソースメッセージ
''' 
''' </summary>
Public Class CMsgResBehavior
    Inherits CComResBase

    ''' <summary>
    ''' The single instance of this class. The constructor is private, so only InitRes creates it,
    ''' and Inst calls InitRes while this field is still Nothing.
    ''' </summary>
    Private Shared m_oRes As CMsgResBehavior

    Public Shared ReadOnly Property Inst() As CMsgResBehavior
        Get
            ' Creation goes through InitRes, so Inst and a direct InitRes call share one path.
            ' InitRes checks for Nothing again, so calling them in either order yields one
            ' instance.
            If IsNothing( m_oRes ) Then
                InitRes()
            End If
            Return m_oRes
        End Get
    End Property

    Public ReadOnly Property CHANGE_TO_GRP_DT() As String
        Get
            ' Reads through the shared m_oRes rather than Me and indexes the two-element array
            ' with pLang from the base class. Element 0 is the Japanese text and element 1 the
            ' English, so pLang 1 returns "Change to Group Data". Any other index throws
            ' IndexOutOfRangeException.
            Return m_oRes.m_saChangeToGrpDt( m_oRes.pLang )
        End Get
    End Property
    ''' <summary>
    ''' Each message is a two-element array in Japanese, English order. Every array must keep that
    ''' same order, because one pLang index serves them all.
    ''' </summary>
    Private m_saChangeToGrpDt As String() = New String() { _
        "グループデータに変換", _
        "Change to Group Data" _
    }

    Public ReadOnly Property ADD_TO_GRP_DT() As String
        Get
            Return m_oRes.m_saAddToGrpDt( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddToGrpDt As String() = New String() { _
        "グループデータに追加", _
        "Add to Group Data" _
    }

    Public ReadOnly Property DIVIDE_TO_GRP_DT() As String
        Get
            Return m_oRes.m_saDivideToGrpDt( m_oRes.pLang )
        End Get
    End Property
    Private m_saDivideToGrpDt As String() = New String() { _
        "グループデータを解除", _
        "Divide Group Data" _
    }
    Public ReadOnly Property ADD_PRC() As String
        Get
            Return m_oRes.m_saAddPrc( m_oRes.pLang )
        End Get
    End Property

    Private m_saAddPrc As String() = New String() { _
        "プロセス追加", _
        "Add Process" _
    }

    Public ReadOnly Property ADD_DT() As String
        Get
            Return m_oRes.m_saAddDt( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddDt As String() = New String() { _
        "データ追加", "Add Data" _
    }

    Public ReadOnly Property ADD_DT_STORE() As String
        Get
            Return m_oRes.m_saAddDtStore( m_oRes.pLang )
        End Get
    End Property

    Private m_saAddDtStore As String() = New String() { _
        "データストア追加", _
        "Add Data Store" _
    }

    Public ReadOnly Property CHANGE_EDIT_MODE() As String
        Get
            Return m_oRes.m_saChangeEditMode( m_oRes.pLang )
        End Get
    End Property
    Private m_saChangeEditMode As String() = New String() { _
        "編集モード変更", _
        "Change Edit Mode" _
    }

    Public ReadOnly Property ADD_STATE() As String
        Get
            Return m_oRes.m_saAddState( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddState As String() = New String() { _
        "状態の追加", _
        "Add State" _
    }

    Public ReadOnly Property ADD_STATE_TRANSITION() As String
        Get
            Return m_oRes.m_saAddStateTransition( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddStateTransition As String() = New String() { _
        "状態遷移の追加", _
        "Add State Transition" _
    }

    Public ReadOnly Property ADD_ORIGIN_AND_END_PNT() As String
        Get
            Return m_oRes.m_saAddOriginAndEndPnt( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddOriginAndEndPnt As String() = New String() { _
        "始点/終点の追加", _
        "Add Origin/End Point" _
    }

    Public ReadOnly Property ADD_ACTION() As String
        Get
            ' The property and field names differ here: ADD_ACTION reads m_saAddExpElm, and
            ' ADD_CONNECTOR below reads m_saAddExpFlw.
            Return m_oRes.m_saAddExpElm( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddExpElm As String() = New String() { _
        "アクションエレメントの追加", _
        "Add Action element" _
    }

    Public ReadOnly Property ADD_CONNECTOR() As String
        Get
            Return m_oRes.m_saAddExpFlw( m_oRes.pLang )
        End Get
    End Property
    Private m_saAddExpFlw As String() = New String() { _
        "コネクタの追加", _
        "Add Connector" _
    }

    Public ReadOnly Property COND_ITEM() As String
        Get
            Return m_oRes.m_saCondItem( m_oRes.pLang )
        End Get
    End Property
    Private m_saCondItem As String() = New String() { _
        "条件項目", _
        "Condition Item" _
    }

    Public ReadOnly Property LOGIC_UNDEFINITION() As String
        Get
            Return m_oRes.m_saLogicUndefinition( m_oRes.pLang )
        End Get
    End Property
    Private m_saLogicUndefinition As String() = New String() { _
        "ロジック未定義", _
        "Logic is not defined" _
    }

    ''' <summary>
    ''' Creates the instance and runs the base class's Init on it once. Further calls do nothing
    ''' while m_oRes is set.
    ''' </summary>
    Public Shared Sub InitRes()
        If IsNothing( m_oRes ) Then
            m_oRes = New CMsgResBehavior()
            m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' Private, so the only instance comes from InitRes. The properties are instance members, so
    ''' callers reach them as CMsgResBehavior.Inst.ADD_PRC and so on.
    ''' </summary>
    Private Sub New()

    End Sub
End Class
