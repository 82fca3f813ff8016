'*******************************************************************************
'
'       This is the code in relation to the functionality of Check-Box column.
'
'*******************************************************************************
Public Class TComGrdDefCheckColumn
    Inherits DataGridViewCheckBoxColumn

End Class
