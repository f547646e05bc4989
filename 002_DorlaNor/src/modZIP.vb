' Compresses one file into a new zip archive using System.IO.Packaging's ZipPackage, replacing any
' existing target. Returns True once the package is closed, or logs the error and returns False.
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Compression
Imports System.IO.Packaging

Module modZIP
    Private msModuleName As String = "frmServiceSelection"

    Public Function ZipMyFile(ByVal FileToZip As String, ByVal TargetZip As String) As Boolean
        ZipMyFile = False



        Try
            ' Removes any earlier archive, although FileMode.Create would also truncate it.
            Call DeleteMyFile(TargetZip)

            Dim b As Byte()
            ' Read before the package is opened, so a missing source leaves no open, partial zip.
            b = IO.File.ReadAllBytes(FileToZip)
            Dim myZipFile As ZipPackage = ZipPackage.Open(TargetZip, IO.FileMode.Create)
            ' Uses only the file name, so C:\work\job.ps is stored as the part /job.ps with no
            ' folders.
            Dim Uri As Uri = PackUriHelper.CreatePartUri(New Uri(System.IO.Path.GetFileName(FileToZip), UriKind.Relative))
            Dim part = myZipFile.CreatePart(Uri, "application/zip", CompressionOption.Maximum)
            part.GetStream().Write(b, 0, b.Length)
            ' Close writes the package to disk. It is skipped if an earlier step throws.
            myZipFile.Close()
            b = Nothing
            Uri = Nothing
            part = Nothing

            ZipMyFile = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ZipMyFile", ex.Message, Erl)
        End Try

    End Function
End Module
