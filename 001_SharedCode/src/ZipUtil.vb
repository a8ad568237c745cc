' Reads single entries out of zip archives and gzips byte arrays with SharpZipLib. The byte-array
' getZipEntry walks the archive's entries in order, while the file-name overload looks the entry
' up directly. compress feeds the bytes through a GZipOutputStream with StreamUtil.writeInToOut.
Imports System.IO

Public Class ZipUtil

    Public Shared Function getZipEntry(ByRef zipBytes As Byte(), ByVal entryName As String) As Byte()
        Dim ZipStream As ICSharpCode.SharpZipLib.Zip.ZipInputStream
        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim stillReading As Boolean
        Dim foundEntry As Boolean

        ZipStream = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(New MemoryStream(zipBytes))
        entry = ZipStream.GetNextEntry()

        stillReading = True
        foundEntry = False
        ' The scan stops at the first entry whose name matches exactly, case included, leaving the
        ' stream positioned on that entry's data.
        While stillReading
            If (entry Is Nothing) Then
                stillReading = False
            Else
                If (entry.Name.Equals(entryName)) Then
                    stillReading = False
                    foundEntry = True
                Else
                    entry = ZipStream.GetNextEntry()
                End If
            End If
        End While

        If foundEntry = False Then
            Return Nothing
        End If

        ' streamToByteArray reads the rest of the current entry and closes the zip stream.
        Return StreamUtil.streamToByteArray(ZipStream)
    End Function

    Public Shared Function getZipEntry(ByVal filename As String, ByVal entryName As String) As Byte()
        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim fileStream As Stream
        Dim reader As BinaryReader
        Dim fileBytes As Byte()
        Dim zipFile As ICSharpCode.SharpZipLib.Zip.ZipFile

        zipFile = New ICSharpCode.SharpZipLib.Zip.ZipFile(filename)
        ' The Finally runs on every exit, including the early Return Nothing for a missing entry.
        Try
            entry = zipFile.GetEntry(entryName)

            If entry Is Nothing Then
                Return Nothing
            End If

            fileStream = zipFile.GetInputStream(entry)
            reader = New BinaryReader(fileStream)
            fileBytes = reader.ReadBytes(CInt(entry.Size))
            reader.Close()
        Finally
            ' Closing the archive releases the file.
            zipFile.Close()
        End Try

        Return fileBytes
    End Function

    Public Shared Function compress(ByVal bytes As Byte()) As Byte()
        Dim outStream As MemoryStream
        Dim zipStream As ICSharpCode.SharpZipLib.GZip.GZipOutputStream
        Dim inStream As MemoryStream

        outStream = New MemoryStream()
        zipStream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(outStream)
        inStream = New MemoryStream(bytes)
        StreamUtil.writeInToOut(inStream, zipStream)
        ' Closing the gzip stream writes its trailer, so it has to happen before ToArray, which
        ' still works on the closed MemoryStream.
        zipStream.Close()

        Return outStream.ToArray()
    End Function

End Class
