' Stand-in for the EDI server, for trying and testing the client here: TLS on 127.0.0.1, one
' account, one DAT1 file. It serves LOGON, GET DAT1 and PUT DAT1 as ClientForm expects them.
' Usage: EdiServer <port> <name> <password> <DAT1 file> <certificate .pfx>
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports Misavio.EDI

Module EdiServer

    ' Advances with each upload, 1 to 9999; the client compares it to refuse stale uploads.
    Private V_nCounter As Integer = 1

    Sub Main(ByVal args As String())
        Dim cert As New X509Certificate2(args(4), "")
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("EDI server on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    M_Serve(client, cert, args(1), args(2), args(3))
                Catch ex As Exception
                    Console.WriteLine("error: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub M_Serve(ByVal client As TcpClient, ByVal cert As X509Certificate2, _
                        ByVal strName As String, ByVal strPassword As String, ByVal strDat1 As String)
        Using ssl As New SslStream(client.GetStream())
            ssl.AuthenticateAsServer(cert)
            Dim reader As New StreamReader(ssl, Text.Encoding.UTF8)
            Dim writer As New StreamWriter(ssl, New Text.UTF8Encoding(False))
            writer.AutoFlush = True
            Dim bLogon As Boolean = False
            Dim line As String = M_ReadLine(reader)
            While line IsNot Nothing
                Dim words As String() = line.Split(New Char() {" "c}, 3)
                Dim strAnswer As String = "NG"
                If words(0) = ServerCommands.Logon Then
                    bLogon = words.Length = 3 AndAlso words(1) = strName AndAlso words(2) = strPassword
                    If bLogon Then strAnswer = ServerCommands.ResOK & " " & V_nCounter
                    writer.WriteLine(strAnswer)
                ElseIf bLogon And line = ServerCommands.GetFile & " DAT1" Then
                    writer.WriteLine(ProtocolEncoder.ToBase64EncodedData(Path.GetFileName(strDat1), FileIO.ReadFile(strDat1)))
                    strAnswer = "sent " & strDat1
                ElseIf bLogon And line = ServerCommands.PutFile & " DAT1" Then
                    writer.WriteLine(ServerCommands.ResOK)
                    FileIO.WriteFile(strDat1, ProtocolEncoder.GetDataFromStreamText(M_ReadLine(reader)))
                    V_nCounter = V_nCounter Mod 9999 + 1
                    strAnswer = "stored " & strDat1 & ", counter " & V_nCounter
                Else
                    writer.WriteLine(strAnswer)
                End If
                Console.WriteLine(words(0) & " " & If(words.Length > 1, words(1), "") & ": " & strAnswer)
                line = M_ReadLine(reader)
            End While
        End Using
    End Sub

    ' The client sends a blank line after each command; those are skipped.
    Private Function M_ReadLine(ByVal reader As StreamReader) As String
        Dim line As String = reader.ReadLine()
        While line IsNot Nothing AndAlso line.Length = 0
            line = reader.ReadLine()
        End While
        Return line
    End Function

End Module
