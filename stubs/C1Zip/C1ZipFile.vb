' Stand-in for the commercial zip library that GSTPrint.exe loads by reflection: only C1ZipFile
' with Open, Entries, and each entry's FileName and Extract, over System.IO.Compression.
Imports System.IO.Compression

Public Class C1ZipFile
    Private VarEntries As New List(Of ZipFileEntry)

    Public Sub Open(ByVal paraFileName As String)
        VarEntries.Clear()
        Using VarZip As ZipArchive = ZipFile.OpenRead(paraFileName)
            For Each VarEntry As ZipArchiveEntry In VarZip.Entries
                VarEntries.Add(New ZipFileEntry(paraFileName, VarEntry.FullName))
            Next
        End Using
    End Sub

    Public ReadOnly Property Entries As List(Of ZipFileEntry)
        Get
            Return VarEntries
        End Get
    End Property
End Class

Public Class ZipFileEntry
    Private VarZipFileName As String
    Public ReadOnly Property FileName As String

    Friend Sub New(ByVal paraZipFileName As String, ByVal paraFileName As String)
        VarZipFileName = paraZipFileName
        FileName = paraFileName
    End Sub

    Public Sub Extract(ByVal paraDestination As String)
        Using VarZip As ZipArchive = ZipFile.OpenRead(VarZipFileName)
            VarZip.GetEntry(FileName).ExtractToFile(paraDestination, True)
        End Using
    End Sub
End Class
