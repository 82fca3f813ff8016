' Fills the combo from one of the project's selection tables, picked by EEnumKind, and reads and
' writes its value as the selected key string. SetSelectData maps each local kind to a
' CComEnumValue kind and builds a list of keys to leave out. It then clears the list, adds an
' optional blank item and adds the remaining entries as key plus title. Several local kinds share
' one table and differ only in their excluded keys.
Imports Util
Imports Util.CLogMgr

Partial Public Class TComCmbEnum

    Private m_oLogger As Logger = CMainCtrl.GetLogger("MdlMake.Com.WinCtl.Cmb.Enum")

#Region "パブリックフィールド"
    Public Enum EEnumKind
        IO_KIND_NO_IO = 0
        IO_KIND
        ACCESS_MODE
        DATA_TYPE
        DATA_TYPE_NO_ENUM
        DATA_TYPE_NO_BOOL
        DATA_TYPE2
        TIME_UNIT
        LEVEL_KIND
        INPUT_MODE
        TASK_EXEC_MODE
        OUTER_DT_DEF_MODE
        PLATFORM
    End Enum

    'オーバーライド
    Public Overrides Property Val() As String
        Get
            ' Val works with the key string of the selected entry, not the data object used by the
            ' base class.
            Return SelectedKey
        End Get
        Set(ByVal value As String)
            SelectedKey = value
        End Set
    End Property

    Public Sub SetSelectData(ByVal v_eEnumKind As EEnumKind)
        ' Every named member of the local enum is matched below, so -1 is replaced before the
        ' table is read.
        Dim eCurKind As CComEnumValue.EEnumKind = -1
        Dim asExcludeKey() As String = New String() {}
        Select Case v_eEnumKind
          Case EEnumKind.IO_KIND_NO_IO, EEnumKind.IO_KIND
            eCurKind = CComEnumValue.EEnumKind.IO_KIND
            If v_eEnumKind = EEnumKind.IO_KIND_NO_IO Then
              ' An upper bound of 0 makes a one-element array for the single excluded key.
              ReDim Preserve asExcludeKey(0)
              asExcludeKey(0) = CComEnumValue.IoKind.IO
            End If

          Case EEnumKind.ACCESS_MODE
            eCurKind = CComEnumValue.EEnumKind.ACCESS_MODE

          Case EEnumKind.DATA_TYPE, EEnumKind.DATA_TYPE_NO_ENUM, EEnumKind.DATA_TYPE_NO_BOOL
            eCurKind = CComEnumValue.EEnumKind.DATA_TYPE
            Select Case v_eEnumKind
              Case EEnumKind.DATA_TYPE_NO_ENUM
                ReDim Preserve asExcludeKey(0)
                asExcludeKey(0) = CComEnumValue.DataType.Enm
              Case EEnumKind.DATA_TYPE_NO_BOOL
                ReDim Preserve asExcludeKey(0)
                asExcludeKey(0) = CComEnumValue.DataType.Bool
            End Select
            With CMainCtrl.CurPrj
                If Not .UseS8U8 Then
                    ' An upper bound of Length+1 adds two slots at the end. For DATA_TYPE_NO_BOOL
                    ' with S8/U8 and DBL both off, {Bool} grows to {Bool, S8, U8}, then to length
                    ' 4 with DBL at index 3.
                    ReDim Preserve asExcludeKey(asExcludeKey.Length + 1)
                    asExcludeKey(asExcludeKey.Length - 2) = CComEnumValue.DataType.S8
                    asExcludeKey(asExcludeKey.Length - 1) = CComEnumValue.DataType.U8
                End If
                If Not .UseDBL Then
                    ' An upper bound equal to the current Length adds exactly one slot.
                    ReDim Preserve asExcludeKey(asExcludeKey.Length)
                    asExcludeKey(asExcludeKey.Length - 1) = CComEnumValue.DataType.DBL
                End If
                If Not .UseChar Then
                    ReDim Preserve asExcludeKey(asExcludeKey.Length)
                    asExcludeKey(asExcludeKey.Length - 1) = CComEnumValue.DataType.CH
                End If
            End With

        Case EEnumKind.DATA_TYPE2
            eCurKind = CComEnumValue.EEnumKind.DATA_TYPE2

        Case EEnumKind.TIME_UNIT
            eCurKind = CComEnumValue.EEnumKind.TIME_UNIT

        Case EEnumKind.LEVEL_KIND
            eCurKind = CComEnumValue.EEnumKind.LEVEL_KIND

        Case EEnumKind.INPUT_MODE
            eCurKind = CComEnumValue.EEnumKind.INPUT_MODE

        Case EEnumKind.TASK_EXEC_MODE
            eCurKind = CComEnumValue.EEnumKind.TASK_EXEC_MODE

        Case EEnumKind.OUTER_DT_DEF_MODE
            eCurKind = CComEnumValue.EEnumKind.OUTER_DT_DEF_MODE

        Case EEnumKind.PLATFORM
            eCurKind = CComEnumValue.EEnumKind.PLATFORM
        End Select
        Dim lstEnum As CList = CMainCtrl.GetSelectionDt(eCurKind)
        Clear()
        ' The blank item, keyed with an empty string, is added only when HasBlankItem is on and
        ' the table is not empty.
        If lstEnum.Count > 0 Then
            If HasBlankItem Then
                AddData("", "")
            End If
        End If
        For ii As Integer = 0 To lstEnum.Count - 1
            Dim oEnumVal As CComEnumValue.EnumVal = lstEnum(ii)
            ' Each entry is compared by exact key with every excluded key; matches are skipped and
            ' the rest keep table order.
            If asExcludeKey.Length > 0 Then
                Dim bIsExc As Boolean = False
                For jj As Integer = 0 To asExcludeKey.Length - 1
                    If oEnumVal.Key = asExcludeKey(jj) Then
                        bIsExc = True
                        Exit For
                    End If
                Next
                If Not bIsExc Then
                    AddData(oEnumVal.Key, oEnumVal.Title)
                End If
            Else
                AddData(oEnumVal.Key, oEnumVal.Title)
            End If
        Next
    End Sub

#End Region

End Class
