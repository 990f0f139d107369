''' <summary>
''' Exposes the fixed command words exchanged with the server as shared read-only properties: a
''' logon command, an OK response, and GET and PUT file commands.
''' </summary>
Public Class ServerCommands
    Public Shared ReadOnly Property Logon() As String
        Get
            Return "LOGON"
        End Get
    End Property
    '
    ' 応答用の命令
    '
    Public Shared ReadOnly Property ResOK() As String
        Get
            Return "OK"
        End Get
    End Property
    '
    ' 送信用の命令
    '
    Public Shared ReadOnly Property GetFile() As String
        Get
            Return "GET"
        End Get
    End Property
    Public Shared ReadOnly Property PutFile() As String
        Get
            Return "PUT"
        End Get
    End Property
End Class
