' Groups output folders and files into a tree. GenSrc creates this folder's directory, then
' generates each subfolder recursively and then each file, stopping with False at the first
' failure; anything written earlier stays. Each child uses its own OutputPath as set, and nothing
' here joins paths.
Namespace SimpleCode
Public Class CFolder
    Inherits CBase

    Private m_lstFolderList As New Util.CList
    Private m_lstFileList As New Util.CList
    Private m_sOutputPath As String = ""

    Public Function GenSrc(ByVal v_oFileIo As Util.CFileIo) As Boolean
        v_oFileIo.MakeDir(OutputPath)

        For Each oFolder As CFolder In FolderList
            If oFolder.GenSrc(v_oFileIo) = False Then
                Return False
            End If
        Next

        For Each oFile As CFile In FileList
            If oFile.GenSrc(v_oFileIo) = False Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Property OutputPath() As String
        Get
            Return m_sOutputPath
        End Get
        Set(ByVal value As String)
            m_sOutputPath = value
        End Set
    End Property

    Public ReadOnly Property FolderList() As Util.CList
        Get
            Return m_lstFolderList
        End Get
    End Property

    Public ReadOnly Property FileList() As Util.CList
        Get
            Return m_lstFileList
        End Get
    End Property
End Class
End Namespace
