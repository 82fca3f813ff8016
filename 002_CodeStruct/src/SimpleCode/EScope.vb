' Visibility levels; CFile emits header externs only for SC_PUBLIC functions.
Namespace SimpleCode
Public Enum EScope
    SC_PUBLIC = 0
    SC_PROTECTED = 1
    SC_PRIVATE = 2
    SC_FRIEND = 3
End Enum
End Namespace
