' Models the root of the code tree, which owns the directories and the lookup tables used to
' resolve function calls. Init must run after all files are built, and its order matters: parent
' links are set first, then declaration lists are built, which class-name rewriting needs, and
' finally the function and class tables are filled. SetAllFuncLink and ClearAllFuncLink toggle a
' flag recording whether calls are linked, and SearchFuncElm answers lookups from the two hash
' tables.
Namespace CodeElm

''' <summary>
''' グローバル領域
''' </summary>
''' <remarks></remarks>
Public Class CBlockGlobal
    Inherits CBlock

#Region "メンバ変数"

    ''' <summary>
    ''' Maps a function name to its function block; filled by RegistFuncHash and read by
    ''' SearchFuncElm for calls that are not class methods.
    ''' </summary>
    Private m_lstFuncHashList As New Util.CHash     'このブロックに含まれるFUNCリストのハッシュ
    ''' <summary>
    ''' Maps a class name to a hash of that class's methods, giving a two-step lookup for
    ''' class-method calls.
    ''' </summary>
    Private m_lstClassList As New Util.CHash        'このブロックに含まれるクラスリスト
    Private m_bFuncLinked As Boolean = False        'FuncLink済かのフラグ
#End Region

    ''' <summary>
    ''' Dirブロックを作成する
    ''' </summary>
    ''' <param name="v_sNm">Dirパス</param>
    ''' <returns>dirブロック</returns>
    ''' <remarks></remarks>
    Public Function MakeDirElm(ByVal v_sNm As String) As CBlockDir

        Dim oDir As New CBlockDir
        oDir.Nm = v_sNm
        oDir.GlobalElm = Me
        Me.AddConts(oDir)
        Return oDir
    End Function

    ''' <summary>
    ''' 自分自身と全ての子エレメントの親ブロックをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetAllParentBlock()
        For Each oElm As CBlock In Me.CodeElmList
            ' Each top-level child gets the global area as both parents, and its own override then
            ' pushes the links down the whole tree.
            oElm.SetParentBlock(Me, Me)
        Next
    End Sub

    ''' <summary>
    ''' ファイル群生成後に実行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        Me.SetAllParentBlock()
        Me.MakeVarList()
        Me.SetClassNmToMethodCall()
        Me.pMakeFuncList()
    End Sub

    ''' <summary>
    ''' 関数呼び出しの先はリンク設定済みかどうか
    ''' </summary>
    ''' <returns>結果:リンク済:true 未リンク:false</returns>
    ''' <remarks></remarks>
    Public Function IsFuncLinked() As Boolean
        Return m_bFuncLinked
    End Function

    ''' <summary>
    ''' 全てのエレメントから関数のデータを削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearAllFuncLink()
        For Each oElm As CBlock In CodeElmList
            ' Only two levels are visited: each top-level block's direct children, which are
            ' treated as files.
            For Each oTmpElm As CBlockFile In oElm.CodeElmList
                oTmpElm.ClearCallingUnitList()
            Next
        Next
        m_bFuncLinked = False
    End Sub

    ''' <summary>
    ''' 関数呼び出し要素を列挙する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetAllFuncLink()
        For Each oElm As CBlock In Me.CodeElmList
            oElm.SetFuncLink(Me)
        Next
        m_bFuncLinked = True
    End Sub

    ''' <summary>
    ''' 関数定義オブジェクトの取得
    ''' </summary>
    ''' <param name="v_oFuncCall">関数呼び出しオブジェクト</param>
    ''' <returns>関数オブジェクト（無い場合はNothing）</returns>
    ''' <remarks></remarks>
    Public Function SearchFuncElm(ByVal v_oFuncCall As CUnitCall) As CBlockFunc

        ' Class-method calls resolve by class name and then by method name; a missing class gives
        ' Nothing before the inner lookup.
        If v_oFuncCall.IsClassMethod = True Then
            With Me.m_lstClassList
                If .Contains(v_oFuncCall.ClassNm) = True Then
                    Return CType(.Item(v_oFuncCall.ClassNm), Util.CHash).Item(v_oFuncCall.FuncNm)
                Else
                    Return Nothing
                End If
            End With
        Else

            Dim oElm As CBlockFunc = Me.m_lstFuncHashList.Item(v_oFuncCall.FuncNm)
            Return oElm
        End If
    End Function

    ''' <summary>
    ''' FuncをListに追加
    ''' </summary>
    ''' <param name="v_oFunc">対象のNEWするFunc</param>
    ''' <remarks></remarks>
    Public Sub RegistFuncHash(ByVal v_oFunc As CBlockFunc)
        Me.m_lstFuncHashList.AddWithKeychk(v_oFunc, v_oFunc.Nm)
    End Sub

    Public Sub RegistClassHash(ByVal v_lstClassMethod As Util.CHash, ByVal v_oClass As CBlockClass)
        Me.m_lstClassList.AddWithKeychk(v_lstClassMethod, v_oClass.Nm)
    End Sub
    ''' <summary>
    ''' 全てのFuncのリストを作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pMakeFuncList()
        ' Every top-level child is cast to a directory, so only directories are expected directly
        ' under the global area.
        For Each oElm As CBlockDir In CodeElmList
            oElm.MakeFuncList(Me)
        Next
    End Sub

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.GLOBAL_AREA
    End Sub
#End Region '============================================================================================================

End Class

End Namespace
