' Stand-in for ComponentOne's C1.C1Zip (namespace C1.C1Zip, the project's root namespace): only the
' members that clsFileArchive calls, handing the zip work on to System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

''' <summary>A zip file, opened, or created where there is none, until Close.</summary>
Public Class C1ZipFile
    Private ReadOnly _archive As ZipArchive

    Public ReadOnly Property Entries As C1ZipEntryCollection

    Public Sub New(ByVal fileName As String)
        Try
            _archive = ZipFile.Open(fileName, ZipArchiveMode.Update)
        Catch ex As InvalidDataException
            Throw New ZipFileException(ex.Message, ex)
        End Try
        Entries = New C1ZipEntryCollection(_archive)
    End Sub

    ''' <summary>Writes what was added and releases the file.</summary>
    Public Sub Close()
        _archive.Dispose()
    End Sub
End Class

Public Class C1ZipEntryCollection
    Private ReadOnly _archive As ZipArchive

    Friend Sub New(ByVal archive As ZipArchive)
        _archive = archive
    End Sub

    ''' <summary>Adds every file under the folder, each named by its path relative to the folder.</summary>
    Public Sub AddFolder(ByVal path As String)
        For Each file In Directory.GetFiles(path, "*", SearchOption.AllDirectories)
            _archive.CreateEntryFromFile(file, IO.Path.GetRelativePath(path, file).Replace(IO.Path.DirectorySeparatorChar, "/"c))
        Next
    End Sub

    ''' <summary>Writes every entry into the folder, creating subfolders.</summary>
    Public Sub ExtractFolder(ByVal path As String)
        _archive.ExtractToDirectory(path, True)
    End Sub
End Class

''' <summary>Thrown where the file is not a valid zip.</summary>
Public Class ZipFileException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
