''' <summary>
''' Drives Excel through late-bound COM: Init creates one shared Excel.Application, Term shuts it
''' down, and the shared helpers open and save workbooks through it. Init must run before OpenFile
''' or SaveFile, because both use the shared application object directly. Each opened workbook is
''' wrapped in a CBook, which looks up or selects worksheets by name or index and saves under a new
''' path. COM objects are released with Marshal.FinalReleaseComObject.
''' </summary>
Public Class CXls

    Private Shared ms_appApp As Object 'Excel.Application 
    Private Shared m_oXls As CXls

    ''' <summary>
    ''' Created on first access; the constructor is private, so this property is the only way to get
    ''' a CXls.
    ''' </summary>
    Public Shared ReadOnly Property Inst As CXls
        Get
            If IsNothing(m_oXls) = True Then
                m_oXls = New CXls()
            End If
            Return m_oXls
        End Get
    End Property

    ''' <summary>
    ''' Returns False instead of throwing when Excel cannot be started; the shared application
    ''' reference is then left as it was.
    ''' </summary>
    Public Shared Function Init() As Boolean
        Try
            ms_appApp = CreateObject("Excel.Application") 'New Excel.Application
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Releases the Workbooks collection, quits, then releases the application itself; it needs a
    ''' successful Init first, or the calls fail on a Nothing reference.
    ''' </summary>
    Public Shared Sub Term()
        ReleaseObj(ms_appApp.Workbooks)
        ms_appApp.Quit()
        ReleaseObj(ms_appApp)
        ms_appApp = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing when the open fails or yields no workbook; the application is hidden only
    ''' after a successful open.
    ''' </summary>
    Public Shared Function OpenFile(ByVal sTemplNm As String) As CXls.CBook
        Dim bkBook As New CXls.CBook
        Dim xls As CXls

        Try
            xls = CXls.Inst
            Dim xlsBook As Object = ms_appApp.Workbooks.Open(sTemplNm)
            If IsNothing(xlsBook) = True Then Return Nothing
            bkBook.Init(xlsBook)

        Catch
            Return Nothing
        End Try

        ms_appApp.Visible = False

        Return bkBook
    End Function

    ''' <summary>
    ''' Alerts are turned off around the save so that Excel shows no prompt during it; the result is
    ''' the success flag from CBook.SaveAs.
    ''' </summary>
    Public Shared Function SaveFile(ByVal v_oBook As CXls.CBook, ByVal v_sFilePath As String) As Boolean
        ms_appApp.DisplayAlerts = False '警告無効
        SaveFile = v_oBook.SaveAs(v_sFilePath)
        ms_appApp.DisplayAlerts = True '警告有効

    End Function

    Public Shared Sub ReleaseObj(ByVal v_oObj As Object)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(v_oObj)
    End Sub

    Private Sub pDebug(ByVal oComObj As Object, ByVal sXlObjNm As String)
    End Sub

    Private Sub New()

    End Sub

    Public Class CBook

        Private m_bkBook As Object 'Excel.Workbook
        Private m_shsSheets As Object 'Excel.Sheets

        Public Sub New()

        End Sub

        Public Sub Init(ByVal v_oXlsBook As Object)
            m_bkBook = v_oXlsBook
        End Sub

        ''' <summary>
        ''' Closes without saving changes and ignores any close error, then releases the workbook
        ''' COM object in either case.
        ''' </summary>
        Public Sub Term()
            Try
                m_bkBook.Close(False)
            Catch ex As Exception
            End Try
            ReleaseObj(m_bkBook)
        End Sub

        ''' <summary>
        ''' Returns Nothing if the named sheet is missing or the lookup fails; the Worksheet object
        ''' is handed to CXlsSheet, not released here.
        ''' </summary>
        Public Function GetSheet(ByVal v_sSheetNm As String) As CXlsSheet
            Dim oXlsSheet As CXlsSheet
            Dim xlsSheet As Object 'Excel.Worksheet

            Try
                oXlsSheet = New CXlsSheet
                xlsSheet = m_bkBook.Worksheets.Item(v_sSheetNm)
                oXlsSheet.Init(xlsSheet)
                Return oXlsSheet

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Sub SelectSheet(ByVal v_sSheetNm As String)
            Try
                Dim xlsSheet As Object 'Excel.Worksheet
                xlsSheet = m_bkBook.Worksheets.Item(v_sSheetNm)
                xlsSheet.Select()
                ReleaseObj(xlsSheet)

            Catch ex As Exception

            End Try
        End Sub
        Public Sub SelectSheet(ByVal v_iNo As Integer)
            Try
                Dim xlsSheet As Object 'Excel.Worksheet
                xlsSheet = m_bkBook.Worksheets.Item(v_iNo)
                xlsSheet.Select()
                ReleaseObj(xlsSheet)

            Catch ex As Exception
            End Try
        End Sub

        Public Function SaveAs(ByVal v_sFilePath As String) As Boolean
            Try
                m_bkBook.SaveAs(v_sFilePath)
            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

    End Class

End Class
