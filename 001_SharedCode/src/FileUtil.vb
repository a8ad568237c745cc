' Static helpers for reading, writing, hashing and testing files and for cutting up path strings.
' ReadFile is the common entry point: GetFileHash, GetMemoryStream and replaceByte all load the
' whole file into memory through it, and replaceByte writes the changed bytes back through
' WriteFile. The path helpers work only on backslash and dot positions in the string and never
' touch the disk. GetFilesInFolder holds a shared lock for its whole run and uses the caller's
' hashtable as a running set of paths it has already returned.
Imports System.IO

Public Class FileUtil
    ''' <summary>
    ''' Public and shared, so other code can lock on it too. It is held for the whole of
    ''' GetFilesInFolder, so concurrent calls that share one ignore table do not interleave their
    ''' checks and adds.
    ''' </summary>
    Public Shared _getFilesInFolderLock As New Object

    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, so byte 10 gives "0A" and the output is twice
    ''' the input length.
    ''' </summary>
    Private Shared Function ByteArrayToString(arrInput() As Byte) As String
        Dim output As New System.Text.StringBuilder(arrInput.Length)
        For i As Integer = 0 To arrInput.Length - 1
            output.Append(arrInput(i).ToString("X2"))
        Next
        Return output.ToString
    End Function

    ''' <summary>
    ''' Hashes the entire file content with SHA-1 and returns 40 uppercase hex characters; files
    ''' with identical bytes give identical strings whatever their names.
    ''' </summary>
    Public Shared Function GetFileHash(ByVal filename As String) As String
        Dim b() As Byte
        Dim oSHA1Hasher As New System.Security.Cryptography.SHA1CryptoServiceProvider
        b = oSHA1Hasher.ComputeHash(FileUtil.ReadFile(filename))
        Return FileUtil.ByteArrayToString(b)
    End Function

    ''' <summary>
    ''' The whole file is read and rewritten even for one byte. An index at or past the end leaves
    ''' the file untouched, and newValue must fit in 0 to 255 for the byte assignment to succeed.
    ''' </summary>
    Public Shared Sub replaceByte(ByVal filename As String, ByVal index As Short, ByVal newValue As Short)
        Dim bytes() As Byte = ReadFile(filename)
        If bytes.Length <= index Then Return
        bytes(index) = newValue
        WriteFile(filename, bytes)
    End Sub

    ''' <summary>
    ''' Writes each file in one fixed folder, with its hash, to the debug output and returns
    ''' nothing.
    ''' </summary>
    Public Shared Function testFileHash()
        Dim folder As String = "d:\temp"
        Dim files() As String = Directory.GetFiles(folder, "*.*")

        For Each filepath As String In files
            Debug.WriteLine("File: " & filepath & vbTab & GetFileHash(filepath))
        Next
    End Function

    ''' <summary>
    ''' The filename must be an absolute URI; timeout is in milliseconds, 30 seconds by default.
    ''' </summary>
    Public Shared Function GetFileFromWeb(ByVal filename As String, Optional ByVal timeout As Integer = 30000) As Byte()
        Dim uri As New Uri(filename)
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(uri)
        request.Timeout = timeout
        Using response As System.Net.WebResponse = request.GetResponse()
            Dim s As Stream = response.GetResponseStream()
            ' The response is accepted only if it carries a header named "valid"; without it this
            ' throws and the body is never read.
            If response.Headers.Get("valid") Is Nothing Then
                Throw New Exception("Unable to retrieve file: " & filename)
            End If
            Return StreamUtil.streamToByteArray(s)
        End Using
    End Function

    Public Shared Function GetMemoryStream(ByVal filename As String) As MemoryStream
        Dim bytes() As Byte = ReadFile(filename)
        Return New MemoryStream(bytes)
    End Function

    ''' <summary>
    ''' Reads the full length of the file in one call, then closes reader and stream before
    ''' returning.
    ''' </summary>
    Public Shared Function ReadFile(ByVal filename As String) As Byte()
        Dim filestream As FileStream = File.OpenRead(filename)
        Dim reader As New BinaryReader(filestream)
        Dim bytes() As Byte = reader.ReadBytes(filestream.Length)
        reader.Close()
        filestream.Close()
        Return bytes
    End Function

    Public Shared Sub WriteFile(ByRef filename As String, ByRef bytes() As Byte)
        ' Resetting the attributes to Archive alone clears read-only or hidden flags so that
        ' File.Create can truncate and overwrite an existing file.
        If File.Exists(filename) Then File.SetAttributes(filename, FileAttributes.Archive)
        Dim filestream As FileStream = File.Create(filename)
        Dim writer As New BinaryWriter(filestream)
        ' Closing the writer also closes the underlying file stream.
        writer.Write(bytes)
        writer.Close()

    End Sub

    ''' <summary>
    ''' An empty path short-circuits to False; a path naming a directory also gives False because
    ''' FileInfo only reports files.
    ''' </summary>
    Public Shared Function FileExists(ByVal FileFullPath As String) As Boolean
        If FileFullPath = "" Then Return False
        Dim fiFileInfo As New FileInfo(FileFullPath)

        Return fiFileInfo.Exists
    End Function

    Public Shared Function FolderExists(ByVal FolderPath As String) As Boolean
        If FolderPath = "" Then Return False
        Dim diDirInfo As New DirectoryInfo(FolderPath)

        Return diDirInfo.Exists
    End Function

    Public Shared Function IsLocked(ByVal filepath As String) As Boolean
        ' If the file can be opened for exclusive access it means that the file
        ' is no longer locked by another process.
        Try
            ' Open with write access leaves existing content untouched and fails for a missing file.
            ' FileShare.None fails if any other handle is open.
            Dim stream As FileStream = File.Open(filepath, FileMode.Open, FileAccess.Write, FileShare.None)
            stream.Close()
            Return False
        Catch ioex As FileNotFoundException
            Throw New FileNotFoundException("Unable to check whether file " & filepath & " is locked because it does not exist.", ioex)
        Catch e As Exception
            Return True
        End Try
    End Function

    Public Shared Function FileExtension(ByVal filepath As String) As String
        ' The result keeps the dot and uses only the last one: "C:\a\f.tar.gz" gives ".gz". With
        ' no dot, LastIndexOf returns -1 and Substring throws.
        Return filepath.Substring(filepath.LastIndexOf(".")) 'filter by extension
    End Function

    Public Shared Function StripExtension(ByVal fileName As String) As String
        ' Keeps everything before the last dot: "report.v2.txt" gives "report.v2".
        Return fileName.Substring(0, fileName.LastIndexOf(".")) 'filter by extension
    End Function

    Public Shared Function ExtractFileName(ByVal PathFileName As String) As String
        If PathFileName = "" Then Return ""
        Dim nLastSlash As Integer = PathFileName.LastIndexOf("\")
        ' A backslash at position 0 is not treated as a separator, so "\f.txt" comes back
        ' unchanged; "C:\a\f.txt" gives "f.txt".
        If nLastSlash > 0 Then
            ExtractFileName = PathFileName.Substring(nLastSlash + 1)
        Else
            ExtractFileName = PathFileName
        End If
    End Function

    Public Shared Function ExtractFolderPath(ByVal FilePath As String) As String
        Dim nLastSlash As Integer = FilePath.LastIndexOf("\")
        ' Same rule as ExtractFileName: "C:\a\f.txt" gives "C:\a", and a path with no backslash,
        ' or only a leading one, gives "".
        If nLastSlash > 0 Then
            ExtractFolderPath = FilePath.Substring(0, nLastSlash)
        Else
            ExtractFolderPath = ""
        End If
    End Function

    Public Shared Function GetParentFolder(ByVal filepath As String) As String
        Try
            Dim fi As New IO.FileInfo(filepath)
            ' Only the name of the containing folder is returned, not its full path:
            ' "C:\a\b\f.txt" gives "b".
            Return fi.Directory.Name 'parent folder of passed file or folder path
        Catch ex As FileNotFoundException
            Return ""
        End Try
    End Function

    Public Shared Function TrimFolderPath(ByVal folderpath As String, ByVal maxlength As Integer) As String
        'if the length of the passed path is longer than the maximum length 
        'remove all subfolders beginning with the base
        'until the length is shorter than the maximum length
        If folderpath.Length <= maxlength Then Return folderpath
        ' The trailing backslash is dropped so that the last segment is the folder name rather
        ' than an empty string.
        If folderpath.EndsWith("\") Then folderpath = folderpath.Substring(0, folderpath.Length - 1)
        Dim lastFolderInPath As String = folderpath.Substring(folderpath.LastIndexOf("\") + 1)
        Debug.WriteLine("lastFolderInPath = " & lastFolderInPath)
        ' A single folder name longer than maxlength is kept whole, so the result can exceed
        ' maxlength.
        If lastFolderInPath.Length > maxlength Then Return "..." & "\" & lastFolderInPath

        ' Keeps the last maxlength characters: "C:\a\bbbb\cccc" with maxlength 8 gives
        ' "...bbb\cccc", which is three characters longer than maxlength.
        Return "..." & folderpath.Substring(folderpath.Length - maxlength)
    End Function

    Public Shared Function GetFileSize(ByVal Name As String) As Integer
        If Name = "" Then Return 0

        Try
            Dim fiFileInfo As New FileInfo(Name)
            ' For a missing file, reading Length throws FileNotFoundException, which is caught
            ' below and returns 0.
            Return fiFileInfo.Length
        Catch ex As FileNotFoundException
            Return 0
        End Try
    End Function

    Public Shared Function GetFileDate(ByVal Name As String) As Date
        Try
            Dim fiFileInfo As New FileInfo(Name)
            ' A missing file yields the current time instead of an error; an existing one yields
            ' its creation time, not its last write time.
            If Not fiFileInfo.Exists Then Return Now
            Return fiFileInfo.CreationTime
        Catch ex As FileNotFoundException
            Return Now
        End Try
    End Function

    Public Shared Function IsFolder(ByVal filePath As String) As Boolean
        Try
            If filePath = "" Then Return False
            Dim fiFileInfo As New FileInfo(filePath)
            'check file system for the path
            Return IO.Directory.Exists(filePath)
        Catch ex As FileNotFoundException
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Collects files from the immediate subfolders and, optionally, the root. Paths already in
    ''' ignoreFilePaths are skipped, and new ones are added to it, so a table reused across calls
    ''' returns each path at most once.
    ''' </summary>
    Public Shared Function GetFilesInFolder(ByVal folder As String, ByVal ignoreFilePaths As Hashtable, ByVal includeRootFiles As Boolean) As ArrayList
        SyncLock _getFilesInFolderLock

            Dim files As New ArrayList

            If Not Directory.Exists(folder) Then
                Return files
            End If
            'get all the folders within the path
            For Each subfolder As String In Directory.GetDirectories(folder) 'pass each folder below the submission folder path
                For Each filepath As String In Directory.GetFiles(subfolder)
                    If ignoreFilePaths Is Nothing Then
                        files.Add(filepath)
                    ElseIf Not ignoreFilePaths.Contains(filepath) Then
                        files.Add(filepath)
                        ' Adding to the caller's table is what suppresses repeats, here and in the
                        ' root pass below; with no table, nothing is filtered.
                        ignoreFilePaths.Add(filepath, Nothing) 'add the namepart to the ignoreFiles to avoid dupes
                    End If

                Next
            Next
            ' Root files are appended after all subfolder files.
            If includeRootFiles Then
                For Each filepath As String In Directory.GetFiles(folder)
                    If ignoreFilePaths Is Nothing Then
                        files.Add(filepath)
                    ElseIf Not ignoreFilePaths.Contains(filepath) Then
                        files.Add(filepath)
                        ignoreFilePaths.Add(filepath, Nothing) 'add the namepart to the ignoreFiles to avoid dupes
                    End If
                Next
            End If
            Return files
        End SyncLock

    End Function

    Public Shared Function FormatFileSize(ByVal size As Integer) As String
        ' Every size under 1024, including 0, is shown as "1 KB".
        If size < 1024 Then
            Return "1 KB"
        End If
        ' Math.Round on a Double rounds halves to even: 1536 gives 1.5 and then "2 KB", and 2560
        ' gives 2.5 and also "2 KB". 5242880 gives "5,120 KB".
        size = Math.Round(size / 1024)
        Return Format(size, "#,##0") & " KB"
    End Function

    Public Shared Function PathDiff(ByVal filepath As String, ByVal mask As String) As String
        ' Removes every occurrence of mask, not only a leading one: "C:\data\x.txt" with mask
        ' "C:\data\" gives "x.txt".
        Return filepath.Replace(mask, "")
    End Function
End Class
