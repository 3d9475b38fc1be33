Imports System.IO
Imports System.IO.Compression
Imports Xunit

''' <summary>
''' Each test gets a fresh temporary folder from the field initializer, and Dispose deletes it with
''' everything under it, so tests never see each other's files.
''' </summary>
Public Class clsFileArchiveTests
    Implements IDisposable

    Private ReadOnly _dir As String = Directory.CreateTempSubdirectory().FullName

    ''' <summary>
    ''' Gives src two top-level files and one nested file, so both flat and subfolder entry names
    ''' are exercised.
    ''' </summary>
    Private Function MakeFolder() As String
        Dim src = Path.Combine(_dir, "src")
        Directory.CreateDirectory(Path.Combine(src, "sub"))
        File.WriteAllText(Path.Combine(src, "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(src, "b.txt"), "beta")
        File.WriteAllText(Path.Combine(src, "sub", "c.txt"), "gamma")
        Return src
    End Function

    <Fact>
    Public Sub CompressZip_AddsEveryFileByItsRelativePath()
        Dim zip = Path.Combine(_dir, "out.zip")
        Assert.Equal("", New clsFileArchive().CompressZip(zip, MakeFolder()))
        Using archive = ZipFile.OpenRead(zip)
            ' Entry names are compared with forward slashes on every platform, and Order keeps the
            ' check independent of the order the files were added.
            Assert.Equal({"a.txt", "b.txt", "sub/c.txt"}, archive.Entries.Select(Function(e) e.FullName).Order())
        End Using
    End Sub

    <Fact>
    Public Sub ExtractZip_WritesTheFilesBack()
        Dim zip = Path.Combine(_dir, "in.zip")
        ZipFile.CreateFromDirectory(MakeFolder(), zip)
        Dim dest = Path.Combine(_dir, "dest")
        Assert.Equal("", New clsFileArchive().ExtractZip(zip, dest))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(dest, "a.txt")))
        Assert.Equal("beta", File.ReadAllText(Path.Combine(dest, "b.txt")))
        Assert.Equal("gamma", File.ReadAllText(Path.Combine(dest, "sub", "c.txt")))
    End Sub

    <Fact>
    Public Sub Failures_ReturnTheMessageInsteadOfThrowing()
        Dim archive As New clsFileArchive()
        ' Each failure also releases the zip, else opening it again fails.
        Dim zip = Path.Combine(_dir, "x.zip")
        Assert.NotEqual("", archive.CompressZip(zip, Path.Combine(_dir, "missing")))
        ' The zip must still exist and open after the failed compression, because the missing
        ' source folder is only reached once the zip file has been opened.
        ZipFile.OpenRead(zip).Dispose()
        Dim notZip = Path.Combine(_dir, "not.zip")
        File.WriteAllText(notZip, "plain text")
        Assert.NotEqual("", archive.ExtractZip(notZip, Path.Combine(_dir, "dest")))
        Dim goodZip = Path.Combine(_dir, "good.zip")
        ZipFile.CreateFromDirectory(MakeFolder(), goodZip)
        ' notZip is an existing plain file, so extracting a valid zip into it as a folder fails.
        Assert.NotEqual("", archive.ExtractZip(goodZip, notZip)) ' the destination is a file
        ZipFile.OpenRead(goodZip).Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub
End Class
