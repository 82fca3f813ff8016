' Adds a CTblSize table-size record to an action element and extends the base copy, difference
' check and node-tree save and load so the size is handled with the rest of the element. Each
' override calls the base member first and then works on m_oTblSize. On save the size goes into a
' TBL_SIZE group, and on load that group is read only if it is present.
Option Strict On

Imports System.Drawing
Imports BoxView
Imports Models.CodeGen
Imports Models.Mdl
Imports Models.Mdl.CBaseElm
Imports Models.Mdl.Sb
Imports Models.Mdl.Worker.Dt
Imports Util
Imports Util.CXml
Imports Util.CCommon

Namespace Logics.Exp
''' ************************************************************************************************
'''   One of general proc of action
''' ************************************************************************************************
Public MustInherit Class CActionGeneralProc
   Inherits CActionBase


   '''=============================================================================================
   '''   table size information
   '''=============================================================================================
   Private m_oTblSize As CTblSize
   Protected Sub New()
      ' Created in the constructor so TblSize, Copy, HasDiff and the node methods can use the
      ' table size without a null check.
      m_oTblSize = New CTblSize
   End Sub
   Public ReadOnly Property TblSize() As CTblSize
      Get
         Return m_oTblSize
      End Get
   End Property


   '''=============================================================================================
   '''   Remote copy or diff check
   '''=============================================================================================
   Public Overrides Sub Copy(v_mdlData As CBaseElm)
      MyBase.Copy(v_mdlData)

      ' DirectCast throws InvalidCastException if the argument is not a CActionGeneralProc. The
      ' table size is passed through CTblSize.Copy; the reference is not replaced.
      Dim sndData As CActionGeneralProc = DirectCast(v_mdlData, CActionGeneralProc)
      m_oTblSize.Copy(sndData.m_oTblSize)
      sndData = Nothing
   End Sub
   Public Overrides Function HasDiff( _
         v_mdlData As CBaseElm _
         ) As Boolean

      If MyBase.HasDiff(v_mdlData) = True Then Return True

      Dim sndData As CActionGeneralProc = DirectCast(v_mdlData, CActionGeneralProc)
      ' Reached only when the base finds no difference, so any base difference returns True
      ' without the sizes being compared.
      If m_oTblSize.HasDiff(sndData.m_oTblSize) = True Then Return True
      sndData = Nothing

      Return False
   End Function

   '''=============================================================================================
   '''    save and read by NodeTree module
   '''=============================================================================================
   Public Overrides Sub SetInfoToNode(v_ndGroup As NodeGroup)
      MyBase.SetInfoToNode(v_ndGroup)

      m_oTblSize.SetInfoToNode(v_ndGroup.AddGroup("TBL_SIZE"))
   End Sub

   Public Overrides Sub GetInfoByNode(v_ndGroup As NodeTree)
      MyBase.GetInfoByNode(v_ndGroup)

      ' Data saved without a TBL_SIZE group still loads, and the table size then keeps its
      ' constructor or earlier value.
      If v_ndGroup.ChildExists("TBL_SIZE") = True Then
         m_oTblSize.GetInfoByNode( _
               DirectCast(v_ndGroup.GetChild("TBL_SIZE"), NodeTree) _
               )
      End If
   End Sub
   
End Class
End Namespace
