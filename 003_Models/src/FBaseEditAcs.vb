' Edit form whose data is a model list, exposed through MdlAcs, with OK and Cancel buttons set
' when it is built.
Partial Public Class FBaseEditAcs
  Inherits FBaseEdit

#Region "Propertys"
  '<MdlAcs プロパティ>
  Public ReadOnly Property MdlAcs() As Mdl.CBaseList
    Get
      Return DataInfo
    End Get
  End Property
  '<MdlAcs プロパティ 終了>
#End Region

#Region "Methods"

  '<FBaseEditAcs メソッド>
  Public Sub New()
    InitializeComponent()
    BtnMode = EBtnMode.BTN_OK_CANCEL
  End Sub
#End Region
End Class
