''' <summary>
''' Derives from TComLblDef and adds only a logger, obtained from CMainCtrl under its own name.
''' </summary>
Public Class TComLblDef2
    Inherits TComLblDef
    '------------------------------------------------------------------
    '   ログ
    '------------------------------------------------------------------
    Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Lbl.Def2")


End Class
