' Wraps C1Zip to pack a folder into a zip file or unpack one into a folder, reporting failure as a
' returned message rather than an exception.
Option Explicit On
Option Strict On

Imports C1.C1Zip


Public Class clsFileArchive

    ''' <summary>
    ''' Returns an empty string on success; otherwise the caught exception's message, so callers
    ''' must test for an empty result.
    ''' </summary>
    Public Function CompressZip(ByVal strZipFilePath As String, ByVal strSrcPath As String) As String
        Dim ErrMessage = ""
        Try

            Dim c1z = New C1ZipFile(strZipFilePath)

            ' Close sits in Finally so the archive is released even when the work throws; that
            ' exception then reaches the outer handlers.
            Try
                c1z.Entries.AddFolder(strSrcPath)
            Finally
                c1z.Close()
            End Try
            c1z = Nothing

        Catch ex As ZipFileException
            ErrMessage = ex.Message
        Catch ex As Exception
            ErrMessage = ex.Message
        End Try

        Return ErrMessage
    End Function

    ''' <summary>
    ''' Uses the same error contract as CompressZip.
    ''' </summary>
    Public Function ExtractZip(ByVal strZipFilePath As String, ByVal strDistPath As String) As String
        Dim ErrMessage = ""
        Try

            Dim c1z = New C1ZipFile(strZipFilePath)

            Try
                c1z.Entries.ExtractFolder(strDistPath)
            Finally
                c1z.Close()
            End Try
            c1z = Nothing

        Catch ex As ZipFileException
            ErrMessage = ex.Message
        Catch ex As Exception
            ErrMessage = ex.Message
        End Try

        Return ErrMessage
    End Function


End Class
