' Writes diagnostic lines to a shared ASCII text file, but only while m_bDmp is True; when it is
' False, every method returns at once. Init must run before Dmp or DmpWithStackTrace, and Term
' closes the file.
Imports System.Text

Public Class CBlkchrtLog
    Private Shared m_bDmp As Boolean = False
    Private Shared m_oWriter As System.IO.StreamWriter = Nothing

    Public Shared Sub Init()
        If m_bDmp = False Then Return

        Dim sLogPath As String = "./CBlkchrtLog.txt"

        If IsNothing(m_oWriter) Then
            ' Passing False as the second argument overwrites any earlier log instead of appending
            ' to it.
            m_oWriter = New System.IO.StreamWriter(sLogPath, False, Encoding.ASCII)
        End If
    End Sub

    Public Shared Sub Dmp(ByVal v_sMsg As String)
        If m_bDmp = False Then Return

        m_oWriter.WriteLine(v_sMsg)
    End Sub

    Public Shared Sub DmpWithStackTrace(ByVal v_sMsg As String)
        If m_bDmp = False Then Return

        m_oWriter.WriteLine(v_sMsg & Environment.StackTrace)
    End Sub

    Public Shared Sub Term()
        If m_bDmp = False Then Return

        m_oWriter.Close()
        m_oWriter = Nothing
    End Sub

End Class
