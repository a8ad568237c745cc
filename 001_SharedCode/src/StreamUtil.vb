Imports System.IO

Public Class StreamUtil

    Public Shared Function streamToByteArray(ByRef stream As Stream) As Byte()
        ' New Byte(2000) has 2001 elements because VB gives the upper bound, and each read asks
        ' for at most 2000.
        Dim bufferSize As Integer = 2000
        Dim buffer As Byte() = New Byte(bufferSize) {}
        Dim bytesRead As Integer = 0

        Dim memstream As MemoryStream = New MemoryStream
        bytesRead = stream.Read(buffer, 0, bufferSize)

        ' Stay in the loop while there are still bytes to read.

        While bytesRead <> 0

            ' Write the data to the Memorystream.
            memstream.Write(buffer, 0, bytesRead)
            bytesRead = stream.Read(buffer, 0, bufferSize)
        End While

        ' Closes the source stream, so the caller cannot reuse it. ToArray still works on the
        ' closed MemoryStream.
        stream.Close()
        memstream.Close()
        Return memstream.ToArray
    End Function

    Public Shared Function writeInToOut(ByRef instream As Stream, ByRef outstream As Stream) As Byte()
        Dim bufferSize As Integer = 2000
        Dim buffer As Byte() = New Byte(bufferSize) {}
        Dim bytesRead As Integer = 0
        bytesRead = instream.Read(buffer, 0, bufferSize)

        ' Stay in the loop while there are still bytes to read.

        While bytesRead <> 0

            ' Write the data to the output stream.
            outstream.Write(buffer, 0, bytesRead)
            bytesRead = instream.Read(buffer, 0, bufferSize)
        End While

        ' Neither stream is closed here. The caller owns both.
        outstream.Flush()
    End Function

End Class
