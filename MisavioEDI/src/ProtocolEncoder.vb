Option Explicit On

''' <summary>
''' One line of the file transfer: the file name and the Base64 text of the data, joined by a
''' separator that neither a Windows file name nor Base64 holds.
''' </summary>
Public Class ProtocolEncoder

    Private Const Separator As String = ":"

    Public Shared Function ToBase64EncodedData(ByVal fileName As String, ByVal data As Byte()) As String
        Return fileName & Separator & Convert.ToBase64String(data)
    End Function

    ' A line without the separator (an error word, or Nothing) throws here.
    Public Shared Function GetFileNameFromStreamText(ByVal line As String) As String
        Return line.Substring(0, line.IndexOf(Separator))
    End Function

    Public Shared Function GetDataFromStreamText(ByVal line As String) As Byte()
        Return Convert.FromBase64String(line.Substring(line.IndexOf(Separator) + 1))
    End Function

End Class
