' Compresses a string into a complete GZip byte stream and expands such a stream back into raw
' bytes, working only with System.IO.Compression and in-memory streams.
Imports System.Text

Module M3

    Public Function DecompressGZip(ByVal bytesToDecompress As Byte()) As Byte()

        Using inputStream = New IO.Compression.GZipStream(New IO.MemoryStream(bytesToDecompress), IO.Compression.CompressionMode.Decompress)
            Dim byteBuffer As Byte() = New Byte(4095) {}
            Dim bytesRead As Integer
            Using outputStream = New IO.MemoryStream()
                Do
                    ' Read can return fewer than 4096 bytes, so the loop runs until it returns
                    ' zero, which marks the end of the stream.
                    bytesRead = inputStream.Read(byteBuffer, 0, byteBuffer.Length)

                    If bytesRead > 0 Then
                        outputStream.Write(byteBuffer, 0, bytesRead)
                    End If
                Loop While bytesRead > 0
                Return outputStream.ToArray()
            End Using
        End Using
    End Function
    Public Function CompressGZip(ByVal input As String, _
                                 Optional ByVal encoding As Encoding = Nothing) As Byte()

        ' With no encoding given, the string is encoded as UTF-16 (Encoding.Unicode), two bytes
        ' per character, so the decompressed bytes must be decoded the same way.
        encoding = If(encoding, System.Text.Encoding.Unicode)
        Dim bytes As Byte() = encoding.GetBytes(input)
        Using outputStream As New IO.MemoryStream()

            ' The output is a whole GZip stream, header and trailer included, as DecompressGZip reads.
            Using compressionStream = New IO.Compression.GZipStream( _
                  outputStream, _
                  System.IO.Compression.CompressionMode.Compress)
                compressionStream.Write(bytes, 0, bytes.Length)
                ' Closing flushes the GZip trailer into outputStream; ToArray still works on the
                ' closed MemoryStream.
                compressionStream.Close()
                Return outputStream.ToArray()
            End Using
        End Using
    End Function


    Public Function FileCompressed(ByVal str As String) As String
        Return ""
    End Function

End Module
