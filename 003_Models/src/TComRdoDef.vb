''' <summary>
''' Adds only a named logger to the behaviour inherited from Util.TRdoBase.
''' </summary>
Public Class TComRdoDef
   Inherits Util.TRdoBase

#Region " Member Variables "
   ' ロガー
   Private m_oLogger As Util.CLogMgr.Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Rdo.Def")
#End Region

End Class
