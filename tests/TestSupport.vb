Imports System.IO
Imports System.Reflection
Imports Misavio.EDI

' The client keeps its state in Shared fields and the working folder, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestSupport

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls a member the program keeps private.</summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>Reads a private field, or a Friend control (a property in Visual Basic).</summary>
    Public Function GetPrivate(ByVal target As Object, ByVal name As String) As Object
        Dim f As FieldInfo = target.GetType().GetField(name, Flags)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Flags).GetValue(target, Nothing)
    End Function

    ''' <summary>A new working folder with an empty data folder, made the current directory.</summary>
    Public Function NewWorkFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "edi-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "data"))
        Directory.SetCurrentDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' A ClientForm whose settings (written to data\user.dat as the program keeps them) point at
    ''' the stand-in server on this machine.
    ''' </summary>
    Public Function NewClient(ByVal nPort As Integer, ByVal strName As String, ByVal strPassword As String) As ClientForm
        Dim strPath As String = "data\user.dat"
        IniFileBin.WriteBinIniFile("User", "Host", "127.0.0.1", strPath)
        IniFileBin.WriteBinIniFile("User", "Port", nPort, strPath)
        IniFileBin.WriteBinIniFile("User", "Name", strName, strPath)
        IniFileBin.WriteBinIniFile("User", "Password", strPassword, strPath)
        Dim client As New ClientForm
        CallPrivate(client, "M_GetConfig", strPath)
        Return client
    End Function

    Public Function ReadSetting(ByVal strSection As String, ByVal strKey As String) As String
        Dim sb As New Text.StringBuilder
        IniFileBin.ReadBinIniFile(strSection, strKey, "", sb, 0, "data\user.dat")
        Return sb.ToString()
    End Function

    Public Function ReadLog() As String
        Return File.ReadAllText(Path.Combine("log", "EDI.log"), Text.Encoding.GetEncoding(932))
    End Function

    ''' <summary>
    ''' Waits on another thread for the next MsgBoxForm or ConfigForm and presses the button with
    ''' that field name (Nothing closes the form), after showing the settings dialog's details if asked.
    ''' </summary>
    Public Sub Answer(ByVal strButton As String, Optional ByVal bDetails As Boolean = False)
        Dim t As New Threading.Thread(
            Sub()
                For i As Integer = 1 To 600
                    Threading.Thread.Sleep(50)
                    Try
                        For Each f As Form In Application.OpenForms
                            If (TypeOf f Is MsgBoxForm Or TypeOf f Is ConfigForm) AndAlso f.IsHandleCreated AndAlso f.Visible Then
                                f.Invoke(New MethodInvoker(
                                    Sub()
                                        If bDetails Then CallPrivate(f, "M_SetCfgBtn", 1)
                                        If strButton Is Nothing Then f.Close() Else CType(GetPrivate(f, strButton), Button).PerformClick()
                                    End Sub))
                                Return
                            End If
                        Next
                    Catch ex As InvalidOperationException
                        ' The list of open forms changed while it was read; look again.
                    End Try
                Next
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

End Module

''' <summary>
''' The stand-in EDI server from stubs/, run as its own process on a free port of 127.0.0.1.
''' </summary>
Friend Class StandInServer
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Dat1Path As String
    Private ReadOnly V_process As Process

    Public Sub New(ByVal dat1 As Byte())
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dat1Path = Path.Combine(Path.GetTempPath(), "edi-server-" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllBytes(Dat1Path, dat1)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "stubs", "server.pfx"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" {1} user pass ""{2}"" ""{3}""",
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EdiServer.exe"), Port, Dat1Path, Path.Combine(dir, "stubs", "server.pfx")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        V_process = Process.Start(info)
        V_process.StandardOutput.ReadLine() ' the server says where it listens once it does
    End Sub

    ''' <summary>Waits until the server says it handled a command that starts with word.</summary>
    Public Sub WaitFor(ByVal word As String)
        Do Until V_process.StandardOutput.ReadLine().StartsWith(word)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        V_process.Kill()
        V_process.WaitForExit()
        File.Delete(Dat1Path)
    End Sub

End Class
