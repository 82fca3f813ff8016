' Models a directory in the code tree that creates and owns file and subdirectory elements. Each
' created child inherits this directory's global area and is attached through AddConts so its
' parent links point here. MakeFuncList walks the same tree recursively, asking every file to
' register its methods with the global area. Children are assumed to be blocks, since
' GetOverviewCode and MakeFuncList cast each one to CBlock.
Namespace CodeElm

''' <summary>
''' Dir要素
''' </summary>
''' <remarks></remarks>
Public Class CBlockDir
    Inherits CBlock

#Region "基本処理"
    Public Overrides Function GetOverviewCode() As String

        Dim sbuf As New Text.StringBuilder
        ' Lists each direct child's name on its own line, so an empty directory yields an empty
        ' string.
        For Each oBlock As CBlock In Me.CodeElmList
            sbuf.AppendLine(oBlock.Nm)
        Next
        Return sbuf.ToString
    End Function

    ''' <summary>
    ''' Fileエレメントの生成
    ''' </summary>
    ''' <param name="v_sNm">ファイル名</param>
    ''' <param name="v_sCode">コード内容</param>
    ''' <returns>ファイルエレメント</returns>
    ''' <remarks></remarks>
    Public Function MakeFileElm(ByVal v_sNm As String, ByVal v_sCode As String) As CBlockFile

        ' The file is built from raw source text, then named, given the shared global area, and
        ' attached as a child.
        Dim oFile As CBlockFile = CMakeFragment.MakeFileElm(v_sCode)
        oFile.Nm = v_sNm
        oFile.GlobalElm = Me.GlobalElm
        Me.AddConts(oFile)
        Return oFile
    End Function

    ''' <summary>
    ''' Fileエレメントの生成
    ''' </summary>
    ''' <param name="v_sNm">ファイル名</param>
    ''' <param name="v_oFrag">ファイルのコード切片コレクション</param>
    ''' <returns>ファイルエレメント</returns>
    ''' <remarks></remarks>
    Public Function MakeFileElm(ByVal v_sNm As String, ByVal v_oFrag As CCodeFragmentFile) As CBlockFile

        ' Same as the text overload, but the file is built from an already fragmented chain.
        Dim oFile As CBlockFile = CMakeFragment.MakeFileElmByFrag(v_oFrag)
        oFile.Nm = v_sNm
        oFile.GlobalElm = Me.GlobalElm
        Me.AddConts(oFile)
        Return oFile
    End Function

    ''' <summary>
    ''' Dirエレメントの生成
    ''' </summary>
    ''' <param name="v_sNm">Dir名</param>
    ''' <returns>dirエレメント</returns>
    ''' <remarks></remarks>
    Public Function MakeDirElm(ByVal v_sNm As String) As CBlockDir

        Dim oDir As New CBlockDir
        oDir.Nm = v_sNm
        oDir.GlobalElm = Me.GlobalElm
        Me.AddConts(oDir)
        Return oDir
    End Function

    ''' <summary>
    ''' 全ファイルのMethod登録
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeFuncList(ByVal v_oGlobal As CBlockGlobal)

        ' Subdirectories recurse and files register methods; any other child kind is skipped.
        For Each oElm As CBlock In Me.CodeElmList
            Select Case oElm.ElmKind
                Case EElmKind.DIR
                    CType(oElm, CBlockDir).MakeFuncList(v_oGlobal)

                Case EElmKind.FILE
                    CType(oElm, CBlockFile).RegistMethod(v_oGlobal)

            End Select
        Next
    End Sub

#End Region '============================================================================================================

#Region "コンストラクタ"
    Public Sub New()
        Me.ElmKind = EElmKind.DIR
    End Sub
#End Region '============================================================================================================

End Class

End Namespace
