' Writes timestamped, thread-tagged lines to a text log and can trim the log to its last 30000
' bytes. logEvent is the only writer: under a lock on the instance it checks the level, opens the
' file for append, writes one line and closes the file again. Clean renames the log to a .archive
' file beside it, copies the archive's tail into a new log and deletes the archive, moving the
' archive back when a middle step fails. Failures while logging or cleaning appear as message
' boxes, not exceptions, while Delete rethrows its failure wrapped with a message.
Imports System.IO
Imports System.Threading

Public Class LogFile
    Private _fileLoc As String
    Private _autoClean As Boolean
    Private _logLevel As LogLevel
    Private _writer As StreamWriter
    ''' <summary>
    ''' Serves both as the size below which Clean leaves the log alone and as the number of bytes
    ''' Clean keeps.
    ''' </summary>
    Private _minFileSize As Integer = 30000

#Region "Ctor"
    Public Sub New(ByVal filePath As String)
        'Create necessary directories.
        'If the necessary folders don't exist we have to create them.  This is an artifact from the config issue.  
        If Not FileUtil.FolderExists(FileUtil.ExtractFolderPath(filePath)) Then
            Directory.CreateDirectory(FileUtil.ExtractFolderPath(filePath))
        End If

        _fileLoc = filePath
        _autoClean = False
        ' Starting at Essential means Verbose entries are dropped until Level is raised.
        _logLevel = LogLevel.Essential
    End Sub
#End Region

#Region "Properties"
    Private Sub showError(ByVal message As String)
        MsgBox(message, MsgBoxStyle.Exclamation, "Log File Error")
    End Sub

    Public Sub Delete()
        Try
            File.Delete(_fileLoc)
        Catch ex As Exception
            Throw New Exception("Unable to delete log file. " & ex.Message, ex)
        End Try
    End Sub

    Public Sub Clean()
        Dim fileSize As Integer

        Try
            fileSize = FileUtil.GetFileSize(_fileLoc)
            If fileSize < _minFileSize Then
                Exit Sub
            End If
        Catch ex As Exception
            showError("Unable to determine the size of the current log file. " & ex.Message & vbNewLine & "Log file was not cleaned.")
            Exit Sub
        End Try

        'Must drop into archive file first.  If previous archive exists than delete it first.
        Try
            ' File.Move throws when the destination exists, so an archive left over from an
            ' earlier run is removed first.
            If FileUtil.FileExists(_fileLoc & ".archive") Then
                File.Delete(_fileLoc & ".archive")
            End If
            File.Move(_fileLoc, _fileLoc & ".archive")
        Catch ex As Exception
            showError("Unable to archive of the current log file. " & ex.Message & vbNewLine & "Log file was not cleaned.")
            Exit Sub
        End Try

        'Next we shorten the current file.

        'Get portion of the archive file to write.
        Dim archiveFileStream As FileStream
        Dim oldFileBinReader As BinaryReader
        Dim oldLogFileBytes() As Byte
        Try
            archiveFileStream = New FileStream(_fileLoc & ".archive", FileMode.Open)
            ' The offset 0 is SeekOrigin.Begin, and fileSize is at least 30000 here. For a
            ' 45000-byte log the read starts at byte 15000 and keeps bytes 15000 to 44999. The cut
            ' is made by bytes, so the kept part can start mid-line.
            archiveFileStream.Seek(fileSize - _minFileSize, 0)
            oldFileBinReader = New BinaryReader(archiveFileStream)
            oldLogFileBytes = oldFileBinReader.ReadBytes(_minFileSize)
        Catch ex As Exception
            Try
                ' The archive goes back under the log name only while it still exists and no log
                ' file has been created in its place.
                If (FileUtil.FileExists(_fileLoc & ".archive") And (Not FileUtil.FileExists(_fileLoc))) Then
                    File.Move(_fileLoc & ".archive", _fileLoc)
                End If
            Catch ex2 As Exception
                showError("Unable to recover archived log file. The archived log file might have been lost. " & ex2.Message & vbNewLine & vbNewLine & "This will not affect your use of TouchType. A new log file will be created for you.")
                Exit Sub
            End Try
            showError("Error while archiving log file. " & ex.Message & vbNewLine & "The log file was not modified.")
            Exit Sub
        Finally
            If Not (IsNothing(archiveFileStream)) Then
                archiveFileStream.Close()
            End If

            If Not (IsNothing(oldFileBinReader)) Then
                oldFileBinReader.Close()
            End If
        End Try

        'Trying write the end part of the archive file back to the new file.
        Dim newFileStream As FileStream
        Dim newFileBinWriter As BinaryWriter
        Try
            newFileStream = New FileStream(_fileLoc, FileMode.Create, FileAccess.Write)
            newFileBinWriter = New BinaryWriter(newFileStream)
            newFileBinWriter.Seek(0, SeekOrigin.Begin)
            newFileBinWriter.Write(oldLogFileBytes)

            'Delete archive file now because we no longer need it.
            If (FileUtil.FileExists(_fileLoc & ".archive")) Then
                File.Delete(_fileLoc & ".archive")
            End If
        Catch ex As Exception
            'Try to undo things and show error.
            Try
                If (FileUtil.FileExists(_fileLoc & ".archive") And (Not FileUtil.FileExists(_fileLoc))) Then
                    File.Move(_fileLoc & ".archive", _fileLoc)
                End If
            Catch ex2 As Exception
                showError("Unable to recover archived log file. The archived log file might have been lost. " & ex2.Message & vbNewLine & vbNewLine & "This will not affect your use of TouchType. A new log file will be created for you.")
                Exit Sub
            End Try
            showError("Unable to save the last few entries of the archived log file into the new log file. " & ex.Message & vbNewLine & vbNewLine & "This will not affect your use of TouchType.")
        Finally
            If Not (IsNothing(newFileStream)) Then
                newFileStream.Close()
            End If
            If Not (IsNothing(newFileBinWriter)) Then
                newFileBinWriter.Close()
            End If
        End Try
    End Sub

    Enum LogLevel
        Essential = 0
        Verbose = 1
    End Enum

    Public Property Level() As LogLevel
        Get
            Return _logLevel
        End Get
        Set(ByVal value As LogLevel)
            ' A change of level is logged at Essential before the new value is stored, so the
            ' notice is written whichever way the level moves. Setting the current level again
            ' logs nothing.
            Select Case value
                Case LogLevel.Essential
                    If _logLevel = LogLevel.Verbose Then
                        logEvent("LOG MODE CHANCED TO ESSENTIAL", LogLevel.Essential)
                    End If
                Case LogLevel.Verbose
                    If _logLevel = LogLevel.Essential Then
                        logEvent("LOG MODE CHANCED TO VERBOSE", LogLevel.Essential)
                    End If
            End Select
            _logLevel = value
        End Set
    End Property

    Public Property autoClean() As Boolean
        Get
            Return _autoClean
        End Get
        Set(ByVal value As Boolean)
            _autoClean = value
        End Set
    End Property

    Public Property path() As String
        Get
            Return _fileLoc
        End Get
        Set(ByVal value As String)
            _fileLoc = value
        End Set
    End Property

    Public Sub logEvent(ByVal text As String, ByVal requiredLevel As LogLevel)
        SyncLock Me
            Dim addLog As Boolean
            addLog = False
            ' Essential entries are always written, and Verbose entries only while Level is
            ' Verbose.
            If requiredLevel = LogLevel.Verbose And _logLevel = LogLevel.Verbose Then
                addLog = True
            ElseIf requiredLevel = LogLevel.Essential Then
                addLog = True
            End If

            If addLog = True Then
                Dim threadName As Object
                threadName = Thread.CurrentThread.Name
                ' VB string comparison treats Nothing as equal to an empty string, so an unnamed
                ' thread, whose Name is Nothing, is tagged NoName.
                If threadName = "" Then
                    threadName = "NoName"
                End If

                Try
                    ' The file is opened and closed for each entry, so no handle stays open
                    ' between entries while Clean renames the file.
                    _writer = File.AppendText(_fileLoc)
                    ' Argument 0 is the current time, printed twice: as a right-aligned 10-wide
                    ' date and as a 12-wide 12-hour time with AM/PM. The thread tag and the text
                    ' follow.
                    _writer.WriteLine("{0,10:MM/dd/yyyy}{0,12:hh:mm:ss tt}{1,1}", Now(), " [" & threadName & "] - " & text)
                Catch ex As Exception
                    showError("Unable to add entry to log file. " & ex.Message)
                Finally
                    If Not _writer Is Nothing Then
                        _writer.Close()
                        ' The debug echo carries only the long time, not the date.
                        Debug.WriteLine(Now.ToLongTimeString & " [" & threadName & "] - " & text)
                    End If
                End Try
            End If
        End SyncLock
    End Sub

#End Region

End Class
