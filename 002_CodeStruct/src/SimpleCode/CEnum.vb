' Member whose constructor only marks its kind as ENUM_MEMBER.
Namespace SimpleCode
Public Class CEnum
    Inherits CMember

    Public Sub New()
        m_eKind = CMember.EMemberKind.ENUM_MEMBER
    End Sub

End Class
End Namespace
