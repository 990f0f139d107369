Imports System.IO
Imports System.Text
Imports Misavio.EDI

Public Class LogFormTests

    <Fact>
    Public Sub WriteLog_AppendsShiftJisLines_AndRotatesPastTheLimit()
        Dim dir As String = NewWorkFolder()
        Dim sjis As Encoding = Encoding.GetEncoding(932)
        ' Each line "yyyyMMddHHmmss>ログn" + CR LF is 22 Shift-JIS bytes: two fit in 44.
        Dim log As New LogForm(Path.Combine(dir, "test"), 44, 2, 0)
        For i As Integer = 1 To 7
            Assert.Equal(0, log.WriteLog("ログ" & i))
        Next
        Dim current As String = File.ReadAllText(Path.Combine(dir, "test.log"), sjis)
        Assert.Matches("^\d{14}>ログ7\r\n$", current)
        Assert.Matches("^\d{14}>ログ5\r\n\d{14}>ログ6\r\n$", File.ReadAllText(Path.Combine(dir, "test.001.log"), sjis))
        Assert.Matches("^\d{14}>ログ3\r\n\d{14}>ログ4\r\n$", File.ReadAllText(Path.Combine(dir, "test.002.log"), sjis))
        Assert.False(File.Exists(Path.Combine(dir, "test.003.log")))

        ' Two threads logging at once near the limit: no line is lost, every call succeeds.
        log = New LogForm(Path.Combine(dir, "race"), 100, 500, 0)
        Dim results As New Concurrent.ConcurrentBag(Of Integer)
        Dim writers As Threading.Thread() = {1, 2}.Select(Function(t) New Threading.Thread(
            Sub()
                For i As Integer = 1 To 200
                    results.Add(log.WriteLog("t" & t & "-" & i))
                Next
            End Sub)).ToArray()
        Array.ForEach(writers, Sub(w) w.Start())
        Array.ForEach(writers, Sub(w) w.Join())
        Assert.All(results, Sub(r) Assert.Equal(0, r))
        ' race*.log matches race.log and every race.nnn.log, so the sum covers the live file and
        ' all backups.
        Assert.Equal(400, Directory.GetFiles(dir, "race*.log").Sum(Function(f) File.ReadAllLines(f).Length))
    End Sub

End Class

Public Class IniFileBinTests

    <Fact>
    Public Sub WriteThenRead_ReplacesKeysInTheirSection_AndAppendsNewSections()
        Dim strPath As String = Path.Combine(NewWorkFolder(), "data", "user.dat")
        IniFileBin.WriteBinIniFile("User", "Name", "山田", strPath)
        IniFileBin.WriteBinIniFile("User", "Port", "11000", strPath)
        IniFileBin.WriteBinIniFile("SSL", "Name", "yume", strPath)
        ' Writing Name again after [SSL] was added replaces it inside [User]. Port stays after it
        ' and [SSL] stays last.
        IniFileBin.WriteBinIniFile("User", "Name", "tanaka", strPath)

        Dim strData As String = Nothing
        IniFileBin.GetFromBinIniFileToString(strData, strPath)
        Assert.Equal("[User]" & vbCrLf & "Name=tanaka" & vbCrLf & "Port=11000" & vbCrLf & "[SSL]" & vbCrLf & "Name=yume", strData)

        Dim sb As New StringBuilder
        IniFileBin.ReadBinIniFile("SSL", "Name", "", sb, 0, strPath)
        Assert.Equal("yume", sb.ToString())
        ' A key missing from its section gives the default, and so does a missing file.
        IniFileBin.ReadBinIniFile("SSL", "Port", "443", sb, 0, strPath)
        Assert.Equal("443", sb.ToString())
        IniFileBin.ReadBinIniFile("User", "Name", "none", sb, 0, strPath & ".missing")
        Assert.Equal("none", sb.ToString())

        ' A settings file that can't be read is left as it is, and the write reports the failure.
        File.WriteAllText(strPath, "[User]" & vbCrLf & "Name=tanaka")
        Assert.NotEqual(0, IniFileBin.WriteBinIniFile("User", "Port", "11000", strPath))
        Assert.Equal("[User]" & vbCrLf & "Name=tanaka", File.ReadAllText(strPath))
    End Sub

End Class

Public Class ProtocolEncoderTests

    <Fact>
    Public Sub Line_KeepsNameAndBytes_AndALineWithoutSeparatorThrows()
        Dim data As Byte() = {0, 1, 255, 10, 13, 58}
        ' The name holds a space and Japanese characters but no separator, so it comes back whole.
        ' The Base64 part holds no line break, whatever the bytes are.
        Dim line As String = ProtocolEncoder.ToBase64EncodedData("受信 データ.txt", data)
        Assert.DoesNotContain(vbLf, line)
        Assert.Equal("受信 データ.txt", ProtocolEncoder.GetFileNameFromStreamText(line))
        Assert.Equal(data, ProtocolEncoder.GetDataFromStreamText(line))

        ' Empty data gives an empty Base64 part, so the line ends at the separator and decodes to
        ' an empty array.
        line = ProtocolEncoder.ToBase64EncodedData("empty.txt", New Byte() {})
        Assert.Equal("empty.txt", ProtocolEncoder.GetFileNameFromStreamText(line))
        Assert.Empty(ProtocolEncoder.GetDataFromStreamText(line))

        ' Without a separator, IndexOf gives -1 and Substring(0, -1) throws. With Nothing, the
        ' IndexOf call itself throws.
        Assert.ThrowsAny(Of Exception)(Function() ProtocolEncoder.GetFileNameFromStreamText("NG"))
        Assert.ThrowsAny(Of Exception)(Function() ProtocolEncoder.GetFileNameFromStreamText(Nothing))
    End Sub

End Class
