''' <summary>
''' Tests FileUtil, ZipUtil and StreamUtil against real files and in-memory streams. The
''' FileUtilTests constructor makes a new, uniquely named temporary folder, and xUnit creates a new
''' instance for each test, so each test starts with its own empty folder. ZipAndStreamTests builds
''' archives in memory with SharpZipLib, then checks that the shared helpers read entries back,
''' compress to GZip and read whole streams.
''' </summary>
Public Class FileUtilTests
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "files" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    <Fact>
    Public Sub WritesReadsHashesAndPatchesFiles()
        Dim target As String = Path.Combine(folder, "abc.txt")
        FileUtil.WriteFile(target, New Byte() {97, 98, 99})
        ' The expected value is the 40-digit uppercase hex digest of the three bytes just written,
        ' so GetFileHash must hash the file's content.
        Assert.Equal("A9993E364706816ABA3E25717850C26C9CD0D89D", FileUtil.GetFileHash(target))
        ' Offset 1 is zero-based and replaces the second byte. Offset 3 is one past the end of the
        ' three-byte file, and the checks below show that it changes neither the content nor the
        ' size of 3.
        FileUtil.replaceByte(target, 1, 66)
        FileUtil.replaceByte(target, 3, 68)
        Assert.Equal(New Byte() {97, 66, 99}, FileUtil.ReadFile(target))
        Assert.Equal(New Byte() {97, 66, 99}, FileUtil.GetMemoryStream(target).ToArray())
        Assert.Equal(3, FileUtil.GetFileSize(target))
        Assert.Equal(0, FileUtil.GetFileSize(Path.Combine(folder, "none.txt")))
    End Sub

    <Fact>
    Public Sub TellsFilesFoldersAndLocks()
        Dim target As String = Path.Combine(folder, "a.txt")
        File.WriteAllText(target, "a")
        Assert.True(FileUtil.FileExists(target))
        Assert.False(FileUtil.FileExists(folder))
        Assert.False(FileUtil.FileExists(""))
        Assert.True(FileUtil.FolderExists(folder))
        Assert.True(FileUtil.IsFolder(folder))
        Assert.False(FileUtil.IsFolder(target))
        Assert.False(FileUtil.IsLocked(target))
        Dim missing As String = Path.Combine(folder, "none.txt")
        ' A missing file makes IsLocked throw instead of reporting it unlocked, and the probe must
        ' not create the file.
        Assert.Throws(Of FileNotFoundException)(Function() FileUtil.IsLocked(missing))
        Assert.False(File.Exists(missing))
        Using open As FileStream = File.Open(target, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.True(FileUtil.IsLocked(target))
        End Using
    End Sub

    <Fact>
    Public Sub SplitsWindowsPaths()
        Assert.Equal(".txt", FileUtil.FileExtension("a.b.txt"))
        Assert.Equal("a.b", FileUtil.StripExtension("a.b.txt"))
        Assert.Equal("y.txt", FileUtil.ExtractFileName("c:\x\y.txt"))
        Assert.Equal("\y.txt", FileUtil.ExtractFileName("\y.txt"))
        Assert.Equal("c:\x", FileUtil.ExtractFolderPath("c:\x\y.txt"))
        Assert.Equal("", FileUtil.ExtractFolderPath("y.txt"))
        Assert.Equal("b.txt", FileUtil.PathDiff("c:\a\b.txt", "c:\a\"))
    End Sub

    <Fact>
    Public Sub TrimsLongFolderPaths()
        ' With a limit of 10, "c:\a" stays whole. "beta\gamma" is exactly 10 characters, so the
        ' folders before it are cut and "..." is put in front. A last name of 17 characters is
        ' still kept whole, and the trailing backslash is dropped.
        Assert.Equal("c:\a", FileUtil.TrimFolderPath("c:\a", 10))
        Assert.Equal("...beta\gamma", FileUtil.TrimFolderPath("c:\alpha\beta\gamma", 10))
        Assert.Equal("...\averyverylongname", FileUtil.TrimFolderPath("c:\alpha\averyverylongname\", 10))
    End Sub

    <Fact>
    Public Sub FormatsSizesInWholeKilobytes()
        ' Sizes are in 1024-byte kilobytes, rounded to the nearest whole number, with 1 as the
        ' floor. 0 gives 1 KB, and 1500000/1024 = 1464.8 gives 1,465. 2560/1024 = 2.5 gives 2, so
        ' a half goes to the even neighbour.
        Assert.Equal("1 KB", FileUtil.FormatFileSize(0))
        Assert.Equal("1,465 KB", FileUtil.FormatFileSize(1500000))
        Assert.Equal("2 KB", FileUtil.FormatFileSize(2560))
    End Sub

    <Fact>
    Public Sub ListsRootAndOneFolderDownOnceForAnIgnoreTable()
        Directory.CreateDirectory(Path.Combine(folder, "sub", "deeper"))
        File.WriteAllText(Path.Combine(folder, "root.txt"), "")
        File.WriteAllText(Path.Combine(folder, "sub", "one.txt"), "")
        File.WriteAllText(Path.Combine(folder, "sub", "deeper", "two.txt"), "")
        Dim ignore As New Hashtable
        ' Files one folder down come before root files, and sub\deeper is not searched. Each
        ' returned path goes into the ignore table, so a second scan with the same table finds
        ' nothing.
        Dim found As ArrayList = FileUtil.GetFilesInFolder(folder, ignore, True)
        Assert.Equal(New Object() {Path.Combine(folder, "sub", "one.txt"), Path.Combine(folder, "root.txt")}, found.ToArray())
        Assert.Empty(FileUtil.GetFilesInFolder(folder, ignore, True))
        Assert.Single(FileUtil.GetFilesInFolder(folder, Nothing, False))
        Assert.Empty(FileUtil.GetFilesInFolder(Path.Combine(folder, "none"), Nothing, True))
    End Sub
End Class

Public Class ZipAndStreamTests
    ''' <summary>
    ''' Puts a one-byte entry first, so a lookup must skip an entry that does not match.
    ''' </summary>
    Private Shared Function Zipped(ByVal name As String, ByVal content As Byte()) As Byte()
        Dim output As New MemoryStream
        Using zip As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(output)
            zip.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry("first.txt"))
            zip.Write(New Byte() {1}, 0, 1)
            zip.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry(name))
            zip.Write(content, 0, content.Length)
        End Using
        Return output.ToArray()
    End Function

    <Fact>
    Public Sub ReadsAnEntryFromZipBytesAndFromAZipFile()
        Dim content As Byte() = Text.Encoding.ASCII.GetBytes("MSH|entry")
        Dim zip As Byte() = Zipped("adt/entry.txt", content)
        Assert.Equal(content, ZipUtil.getZipEntry(zip, "adt/entry.txt"))
        Assert.Null(ZipUtil.getZipEntry(zip, "ADT/entry.txt"))
        Dim target As String = Path.GetTempFileName()
        File.WriteAllBytes(target, zip)
        Assert.Equal(content, ZipUtil.getZipEntry(target, "adt/entry.txt"))
        Assert.Null(ZipUtil.getZipEntry(target, "none.txt"))
        Assert.False(FileUtil.IsLocked(target))
    End Sub

    <Fact>
    Public Sub CompressesToGzip()
        Dim content As Byte() = Text.Encoding.ASCII.GetBytes(New String("x"c, 5000))
        Dim unzipped As New MemoryStream
        StreamUtil.writeInToOut(New ICSharpCode.SharpZipLib.GZip.GZipInputStream(New MemoryStream(ZipUtil.compress(content))), unzipped)
        Assert.Equal(content, unzipped.ToArray())
    End Sub

    <Fact>
    Public Sub StreamToByteArrayReadsPastOneBufferAndCloses()
        ' Declares 4501 bytes and sets the last one, so a read that stops early fails the
        ' comparison.
        Dim content(4500) As Byte
        content(4500) = 9
        Dim source As Stream = New MemoryStream(content)
        Assert.Equal(content, StreamUtil.streamToByteArray(source))
        Assert.False(source.CanRead)
    End Sub
End Class
