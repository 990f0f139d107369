Imports System.IO
Imports System.Text

Public Class MsgBoxFormTests

    <Fact>
    Public Sub Button_IsThePressedOne_OrZeroWhenClosed()
        ' For n = 0 Answer gets Nothing and Button must be 0. For n = 1 to 3 it gets btn1 to btn3
        ' and Button must equal n, so the three labels passed to the constructor map to buttons 1,
        ' 2 and 3 in order.
        For n As Integer = 0 To 3
            Answer(If(n = 0, Nothing, "btn" & n))
            Dim msg As New MsgBoxForm("title", "message", "1", "2", "3")
            Assert.Equal(n, msg.Button)
            msg.Dispose()
        Next
    End Sub

End Class

Public Class ConfigFormTests

    ''' <summary>
    ''' Reads each named private control and returns its Visible flags in the order of the names, so
    ''' Assert.All can check a whole group at once.
    ''' </summary>
    Private Shared Function Shown(ByVal form As ConfigForm, ByVal ParamArray names As String()) As Boolean()
        Return names.Select(Function(name) CType(GetPrivate(form, name), Control).Visible).ToArray()
    End Function

    <Fact>
    Public Sub Details_ShowSslFieldsAndPartialStart_AndHostOnlyWithCtrlAltShift()
        Dim form As New ConfigForm
        ' The form is shown because a control on a hidden form reports Visible as False whatever
        ' its own setting is.
        form.Show()
        Dim ssl As String() = {"txtCN", "txtOU", "txtO", "txtL", "txtS", "txtC", "txtIssuerCN", "btnManual"}
        Dim host As String() = {"txtHost", "udbPort"}
        Dim btnConfig As Button = GetPrivate(form, "btnConfig")
        ' The Control, Alt and Shift modifiers with ShiftKey as key code; the same event object is
        ' passed to OnKeyDown and OnKeyUp to press and release the combination.
        Dim held As New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.ShiftKey)
        ' At first nothing is shown: not the SSL group, not host and port, and not the 詳細 button
        ' itself.
        Assert.All(Shown(form, ssl.Concat(host).Concat({"btnConfig"}).ToArray()), Sub(v) Assert.False(v))

        ' A click on the background shows 詳細 only while Ctrl+Alt+Shift is held.
        CallPrivate(form, "OnClick", EventArgs.Empty)
        Assert.False(btnConfig.Visible)
        CallPrivate(form, "OnKeyDown", held)
        CallPrivate(form, "OnClick", EventArgs.Empty)
        Assert.True(btnConfig.Visible)

        ' Expanded after the keys are let go: SSL fields and 部分開始, no host or port.
        CallPrivate(form, "OnKeyUp", held)
        btnConfig.PerformClick()
        ' After the first click CfgBtn reads 1. The second click below hides the SSL group again.
        Assert.Equal(1, form.CfgBtn)
        Assert.All(Shown(form, ssl), Sub(v) Assert.True(v))
        Assert.All(Shown(form, host), Sub(v) Assert.False(v))
        btnConfig.PerformClick()
        Assert.All(Shown(form, ssl), Sub(v) Assert.False(v))

        ' Expanded while the keys are held: host and port too.
        CallPrivate(form, "OnKeyDown", held)
        btnConfig.PerformClick()
        Assert.All(Shown(form, ssl.Concat(host).ToArray()), Sub(v) Assert.True(v))
        form.Dispose()
    End Sub

End Class

Public Class ClientFormTests

    <Fact>
    Public Sub Start_ShowsTheSettingsDialog_And終了Quits()
        NewWorkFolder()
        ' Application.Run blocks until the form closes, so it runs on its own thread and the test
        ' waits with a 30-second Join. IsBackground keeps a hung form from holding the test
        ' process open.
        Dim t As New Threading.Thread(Sub() Application.Run(New ClientForm))
        t.IsBackground = True
        ' Answer is called before the thread starts. The assertion below expects the start to end
        ' with 終了(1).
        Answer("btnCancel")
        t.Start()
        Assert.True(t.Join(30000))
        Assert.Contains("クライアント処理開始:終了(1)", ReadLog())
    End Sub

    <Fact>
    Public Sub TrayDoubleClick_ShowsTheWindow_WithoutRunningTheStartAgain()
        NewWorkFolder()
        Dim client As ClientForm = Nothing
        Dim t As New Threading.Thread(
            Sub()
                client = New ClientForm
                Application.Run(client)
            End Sub)
        t.IsBackground = True
        Answer("btnManual", True) ' 詳細, then 部分開始
        t.Start()
        ' Polls every 50 ms with no time limit until the start has logged 終了(0). File.Exists is
        ' checked first, so ReadLog is only called once the log file is there.
        Do Until File.Exists(Path.Combine("log", "EDI.log")) AndAlso ReadLog().Contains("クライアント処理開始:終了(0)")
            Threading.Thread.Sleep(50)
        Loop

        client.Invoke(New MethodInvoker(AddressOf client.Close)) ' hides to the tray
        ' BeginInvoke queues the double-click handler on the form's thread without waiting, and
        ' the Invoke below is queued after it.
        client.BeginInvoke(New MethodInvoker(Sub() CallPrivate(client, "notifyICon_DoubleClick", client, EventArgs.Empty)))
        ' Runs once the handler has ended, or from the loop of a dialog it opened.
        Dim dialogs As ConfigForm() = CType(client.Invoke(Function() Application.OpenForms.OfType(Of ConfigForm).ToArray()), ConfigForm())
        client.Invoke(New MethodInvoker(
            Sub()
                ' Any dialog found is closed and 終了 is pressed on the form's thread, so the run
                ' ends and Join can succeed even when the checks below fail.
                For Each f As ConfigForm In dialogs
                    f.Close()
                Next
                CType(GetPrivate(client, "btnQuit"), Button).PerformClick()
            End Sub))
        Assert.True(t.Join(30000))
        Assert.Empty(dialogs)
        ' Splitting on vbCrLf matches the CR LF that WriteLog puts after each entry.
        ' EndsWith(">開始") picks only entries whose message after the timestamp is exactly 開始, and
        ' Single proves the start ran once.
        Assert.Single(ReadLog().Split({vbCrLf}, StringSplitOptions.None).Where(Function(line) line.EndsWith(">開始")))
    End Sub

End Class

Public Class TransferTests

    ''' <summary>
    ''' UTF-8 bytes with a Japanese header and CR LF line ends, compared byte for byte after the
    ''' download, so any re-encoding or line-ending change fails the test.
    ''' </summary>
    Private Shared ReadOnly Dat1 As Byte() = Encoding.UTF8.GetBytes("品番,数量" & vbCrLf & "A-1,3" & vbCrLf)

    <Fact>
    Public Sub Download_WritesTheServersFile_AndAWrongPasswordWritesNothing()
        NewWorkFolder()
        Using server As New StandInServer(Dat1)
            Dim client As ClientForm = NewClient(server.Port, "user", "wrong")
            ' Both clients use the same server, so the password is the only difference between the
            ' failed download and the successful one.
            Assert.NotEqual(0, CInt(CallPrivate(client, "M_DownloadFile", "data\dat1.txt")))
            Assert.False(File.Exists(Path.Combine("data", "dat1.txt")))

            client = NewClient(server.Port, "user", "pass")
            Assert.Equal(0, CInt(CallPrivate(client, "M_DownloadFile", "data\dat1.txt")))
            Assert.Equal(Dat1, File.ReadAllBytes(Path.Combine("data", "dat1.txt")))
            Assert.Equal("1", ReadSetting("Data", "OpeStatus1"))
            Assert.Equal("1", ReadSetting("Data", "dat1Counter"))
        End Using
    End Sub

    <Fact>
    Public Sub Upload_StoresTheChange_UnlessTheServerMovedOnSinceTheDownload()
        NewWorkFolder()
        Using server As New StandInServer(Dat1)
            Dim client As ClientForm = NewClient(server.Port, "user", "pass")
            Dim local As String = Path.Combine("data", "dat1.txt")
            Assert.Equal(0, CInt(CallPrivate(client, "M_DownloadFile", "data\dat1.txt")))
            File.AppendAllText(local, "B-2,5" & vbCrLf)
            Assert.Equal(0, CInt(CallPrivate(client, "M_UploadFile", "data\dat1.txt")))
            server.WaitFor("PUT")
            Dim stored As Byte() = File.ReadAllBytes(local)
            Assert.Equal(stored, File.ReadAllBytes(server.Dat1Path))
            ' OpeStatus1 moves from 1 after the download to 3 after the upload.
            Assert.Equal("3", ReadSetting("Data", "OpeStatus1"))

            ' The upload moved the server's counter past the one saved at the download.
            File.AppendAllText(local, "C-3,1" & vbCrLf)
            ' The second upload returns 4, and the server copy still equals the first stored
            ' bytes, so the C-3,1 line never reached it.
            Assert.Equal(4, CInt(CallPrivate(client, "M_UploadFile", "data\dat1.txt")))
            Assert.Equal(stored, File.ReadAllBytes(server.Dat1Path))
        End Using
    End Sub

    <Fact>
    Public Sub Connect_RefusesACertificateWhoseSubjectOrIssuerDiffersFromTheSettings()
        Using server As New StandInServer(Dat1)
            ' The certificate is OU=it, issued by CN=misavio.
            For Each setting As String() In {New String() {"OU", "sales"}, New String() {"IssuerCN", "other"}}
                NewWorkFolder()
                Misavio.EDI.IniFileBin.WriteBinIniFile("SSL", setting(0), setting(1), "data\user.dat")
                Dim client As ClientForm = NewClient(server.Port, "user", "pass")
                Assert.NotEqual(0, CInt(CallPrivate(client, "M_DownloadFile", "data\dat1.txt")))
                Assert.False(File.Exists(Path.Combine("data", "dat1.txt")))
                Assert.Contains("認証:False", ReadLog())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticRun_DownloadsEditsAndUploads()
        NewWorkFolder()
        ' Mono opens no data file in an editor, but runs an executable one: this DAT1 edits itself.
        Dim script As Byte() = Encoding.ASCII.GetBytes("#!/bin/sh" & vbLf & "echo edited >> ""$0""; exit 0" & vbLf)
        ' An empty dat1.txt is created and made executable before the run. Its content comes from
        ' the server, whose DAT1 is the script.
        File.WriteAllBytes(Path.Combine("data", "dat1.txt"), New Byte() {})
        Process.Start("chmod", "+x data/dat1.txt").WaitForExit()
        Using server As New StandInServer(script)
            Dim client As ClientForm = NewClient(server.Port, "user", "pass")
            Answer("btn1") ' 送信を完了しました → はい
            Assert.Equal(0, CInt(CallPrivate(client, "M_ReadEditWrite", ".\data\dat1.txt")))
            server.WaitFor("PUT")
            Assert.EndsWith("exit 0" & vbLf & "edited" & vbLf, File.ReadAllText(server.Dat1Path))
            Assert.Equal("3", ReadSetting("Data", "OpeStatus1"))
        End Using
    End Sub

    <Fact>
    Public Sub EditButton_RunsTheEditStep_AndDoesNotDownload()
        NewWorkFolder()
        ' No server is started in this test, so the log must show the edit step without any
        ' download.
        Dim client As ClientForm = NewClient(9, "user", "pass")
        CallPrivate(GetPrivate(client, "btnEdit"), "OnClick", EventArgs.Empty)
        ' Waits up to 200 × 50 ms, 10 seconds, for V_Thread to become Nothing, then reads the log
        ' whether or not it did.
        For i As Integer = 1 To 200
            If GetPrivate(client, "V_Thread") Is Nothing Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Dim log As String = ReadLog()
        Assert.Contains("外部アプリ実行", log)
        Assert.DoesNotContain("ダウンロード", log)
    End Sub

End Class
