' Runs one job of clsFileArchive: compress|extract <zip file> <folder>; prints OK or the message.
Module Program
    Sub Main(ByVal args As String())
        Dim archive As New clsFileArchive()
        Dim result = If(args(0) = "compress", archive.CompressZip(args(1), args(2)), archive.ExtractZip(args(1), args(2)))
        Console.WriteLine(If(result = "", "OK", result))
    End Sub
End Module
