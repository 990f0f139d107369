Option Explicit On

Imports System.IO

Public Class FileIO

    ' Reads a file into an array of System.Byte and returns the array.
    Public Shared Function ReadFile (ByVal FileName As String) As Byte()
        Dim file As FileStream = New FileStream (filename, FileMode.Open, FileAccess.Read)
        Dim bytes (file.Length - 1) As Byte
        Dim Numread As Integer = 0
        Dim NumToRead As Integer = bytes.Length

        While NumToRead > 0
            ' Read may return anything from 0 to NumBytesToRead.
            Dim n As Integer = file.Read (bytes, Numread, NumToRead)

            ' Keep track of the total number of bytes read
            ' so far, and the total left to read.
            NumToRead -= n
            Numread += n
        End While

        file.Close ()

        Return bytes
    End Function


    ' Writes the System.Byte array content into the specified file.
    Public Shared sub WriteFile (ByVal FileName As String, ByVal Data() As Byte)
        Dim file As FileStream = New FileStream (filename, FileMode.create, FileAccess.write)

        file.write (data, 0, data.Length)
        file.flush ()
        file.Close ()
    End Sub

End Class
'  Namespace Misavio.EDI
