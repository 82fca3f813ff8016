' Holds two shared routines taking a project: a check that returns False for any project, and a
' conversion routine with an empty body.
Imports Util.CCnvConf
Imports Util.CInOut
Imports Util.CLogMgr
Imports Util.CMsgMgr
Imports Util.CApp
Imports Util.CFileIo
Imports Util.CCode
Imports Util.CCmd
Imports Util.CStrTmpConv
Imports Util.CListStr
Imports CodeStruct.CParam
Imports Models.Project
Imports Models.Mdl
Imports Util.CCommon

Public Class CMainMdlConvert

    ''' <summary>
    ''' OLD model convert runner
    ''' </summary>
    Public Shared Function ConverChk(ByVal v_oPrj As CPrjInfo) As Boolean
        ' The result ignores v_oPrj, so callers get False even for Nothing.
        Return False
    End Function

    Public Shared Sub ConverIfOldMdl(ByVal v_oPrj As CPrjInfo)
    End Sub

End Class
