Imports Util
Partial Public Class TComGrpDef
    Inherits Util.TGrpBase


    '*******************************************************************************
    '
    '   Field / Private Param
    '
    '*******************************************************************************
    Private m_oLogger As CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Grp.Def")


End Class
