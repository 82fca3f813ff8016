' Records reachable through a controller: element flag, owning controller, XML export and relation
' registration.
Imports Util

Namespace Mdl

Public Interface IRecAcsCom
    ReadOnly Property IsElm() As Boolean
    Property MyCtrl() As CCtlr

    Function MakeXmlNode(ByVal v_TblNm As String) As CXml.NodeTree
    Sub AddRelInfo(ByVal v_oCtrl As CCtlr)
End Interface
End Namespace
