' Copies stream contents in 2048-byte reads until Read returns 0. streamToByteArray gathers
' everything into a byte array and closes the source. writeInToOut copies into another stream,
' flushes it and leaves both streams open.
Imports System.IO

Public Class StreamUtil
    Public Sub New()
    End Sub

    Public Shared Function streamToByteArray(ByRef stream As Stream) As Byte()
        Const chunk As Integer = 2048

        Dim myData(chunk) As Byte
        Dim myLen As Integer = 0
        Dim myTotal As New MemoryStream()

        myLen = stream.Read(myData, 0, chunk)
        While myLen > 0
            myTotal.Write(myData, 0, myLen)
            myLen = stream.Read(myData, 0, chunk)
        End While
        stream.Close()
        myTotal.Close()

        ' MemoryStream.ToArray still returns the buffered bytes after Close.
        Return myTotal.ToArray()
    End Function

    Public Shared Sub writeInToOut(ByRef instream As Stream, ByRef outstream As Stream)
        Const chunk As Integer = 2048

        Dim myData(chunk) As Byte
        Dim myLen As Integer = 0

        myLen = instream.Read(myData, 0, chunk)
        While myLen > 0
            outstream.Write(myData, 0, myLen)
            myLen = instream.Read(myData, 0, chunk)
        End While
        outstream.Flush()
    End Sub
End Class
