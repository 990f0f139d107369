Imports Misavio.EDI


Public Class ClientForm

    ''' <summary>
    ''' Holds the logon credentials, the server address, the subject fields the server certificate
    ''' is checked against, and the progress of the data file. It is filled from the config file at
    ''' start and written back by the connect dialog and by the status and counter updates.
    ''' </summary>
    Private Structure udtUserInfo
        Public strID As String
        Public strPW As String
        Public strHost As String
        Public nPort As Integer
        Public strSslCN As String
        Public strSslOU As String
        Public strSslO As String
        Public strSslL As String
        Public strSslS As String
        Public strSslC As String
        Public strSslIssuerCN As String
        ''' <summary>
        ''' Progress marker for the data file: set to 1 after a download, 2 after the editor exits
        ''' and 3 after a successful upload. A value of 1 or 2 at start makes M_ReadEditWrite offer
        ''' to resume.
        ''' </summary>
        Public nOpeStatus1 As Integer
        Public strDat1Path As String
        ''' <summary>
        ''' Counter the server returned at logon during the last download; M_UploadFile sends only
        ''' if the logon for the upload returns this same value.
        ''' </summary>
        Public nDat1Counter As Integer
        ''' <summary>
        ''' Sets only the ID and password; the other fields keep their values.
        ''' </summary>
        Public Sub PutUserInfo(ByVal id As String, ByVal pw As String)

            strID = id
            strPW = pw

        End Sub

    End Structure

    ' 変数
    Private Shared V_udtUser As udtUserInfo
    ''' <summary>
    ''' A relative path, so it resolves against the current working directory. The same file is read
    ''' at start and rewritten by the dialog and by the status and counter updates.
    ''' </summary>
    Private Shared V_strConfigPath As String = "data" & "\" & "user.dat"
    ''' <summary>
    ''' The connection objects are shared, so only one connection exists at a time. M_Connect fills
    ''' them and M_Close drops the TCP client; each transfer creates a new TcpClient first.
    ''' </summary>
    Private Shared V_tcpClient As System.Net.Sockets.TcpClient = Nothing
    Private Shared V_sslStream As System.Net.Security.SslStream = Nothing
    Private Shared V_writer As System.IO.StreamWriter = Nothing
    Private Shared V_reader As System.IO.StreamReader = Nothing
    ''' <summary>
    ''' Carries the file path into a worker thread, because ThreadStart passes no argument; every
    ''' Start method overwrites it just before starting its thread.
    ''' </summary>
    Private Shared V_strDatPath As String = Nothing
    ''' <summary>
    ''' Non-Nothing while a worker thread runs; the button handlers test it so that only one worker
    ''' starts at a time, and each worker clears it when it finishes.
    ''' </summary>
    Private Shared V_Thread As Threading.Thread = Nothing
    ''' <summary>
    ''' Bit flags read by M_UpdateComment: 1 while receiving, 2 while the editor runs, 4 while
    ''' sending; assigning Nothing to an Integer gives 0.
    ''' </summary>
    Private Shared V_nTimer As Integer = Nothing
    ''' <summary>
    ''' 0 means automatic mode (the operation buttons are hidden and one worker runs the whole
    ''' sequence); 1 means manual mode with buttons.
    ''' </summary>
    Private Shared V_nAutoManual As Integer = Nothing
    Private Shared V_Log As New LogForm
    ''' <summary>
    ''' Guards the writer and the socket so that a write and a close do not interleave.
    ''' </summary>
    Private ReadOnly V_syncSocket As New Object

    ''' <summary>
    ''' Order matters: the config must be loaded before M_Start, because the connect dialog is
    ''' prefilled from V_udtUser, and M_Start may end the application.
    ''' </summary>
    Public Sub M_Init()

        M_GetConfig(V_strConfigPath)
        M_UpdateComment()
        M_Start(V_strConfigPath)

    End Sub

    ''' <summary>
    ''' Reads every key with a default, so a missing key still yields a value. Returns 0 on success
    ''' or -1 on any exception; fields after the failing key keep their earlier values, and M_Init
    ''' ignores the result.
    ''' </summary>
    Private Function M_GetConfig(ByVal strPath As String) As Integer

        M_GetConfig = 0

        Try
            ' One buffer is reused for every key; each read refills it before its contents are
            ' copied out.
            Dim strValue As New System.Text.StringBuilder(256)
            '--- User
            Call IniFileBin.ReadBinIniFile("User", "Name", "", strValue, strValue.Capacity, strPath)
            V_udtUser.strID = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("User", "Password", "", strValue, strValue.Capacity, strPath)
            V_udtUser.strPW = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("User", "Host", "203.0.113.10", strValue, strValue.Capacity, strPath)
            V_udtUser.strHost = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("User", "Port", "11000", strValue, strValue.Capacity, strPath)
            ' Convert.ToInt32 throws on non-numeric text, for example Port=abc. The Catch then
            ' skips every later key, including the log setup.
            V_udtUser.nPort = Convert.ToInt32(strValue.ToString())
            '--- SSL
            Call IniFileBin.ReadBinIniFile("SSL", "CN", "yume", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslCN = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "OU", "it", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslOU = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "O", "ixsatro", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslO = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "L", "Toyohashi", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslL = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "S", "Aichi", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslS = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "C", "JP", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslC = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("SSL", "IssuerCN", "misavio", strValue, strValue.Capacity, strPath)
            V_udtUser.strSslIssuerCN = strValue.ToString()
            '--- Data
            Call IniFileBin.ReadBinIniFile("Data", "OpeStatus1", "0", strValue, strValue.Capacity, strPath)
            V_udtUser.nOpeStatus1 = Convert.ToInt32(strValue.ToString())
            Call IniFileBin.ReadBinIniFile("Data", "dat1Path", ".\data\dat1.txt", strValue, strValue.Capacity, strPath)
            V_udtUser.strDat1Path = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("Data", "dat1Counter", "0", strValue, strValue.Capacity, strPath)
            V_udtUser.nDat1Counter = Convert.ToInt32(strValue.ToString())
            '--- Log 
            Call IniFileBin.ReadBinIniFile("Log", "FileName", ".\log\EDI.log", strValue, strValue.Capacity, strPath)
            Dim strFileName = strValue.ToString()
            Call IniFileBin.ReadBinIniFile("Log", "FileSize", "1400000", strValue, strValue.Capacity, strPath)
            Dim nFileSize = Convert.ToInt32(strValue.ToString())
            Call IniFileBin.ReadBinIniFile("Log", "FileNum", "999", strValue, strValue.Capacity, strPath)
            Dim nFileNum = Convert.ToInt32(strValue.ToString())
            ' The log settings are used only here; they are not kept in V_udtUser and the connect
            ' dialog never rewrites them.
            V_Log.SetInit(strFileName, nFileSize, nFileNum, 0)
            V_Log.WriteLog("開始")

        Catch
            M_GetConfig = -1
        End Try

    End Function

    ''' <summary>
    ''' A dialog result other than 0 (cancelled, or saving failed) ends the application. Otherwise
    ''' dialog button 1 selects automatic mode and starts the full download-edit-upload worker; any
    ''' other button leaves the form in manual mode.
    ''' </summary>
    Private Sub M_Start(ByVal strPath As String)

        Dim nRet As Integer = 0
        Dim btnCfg As Integer = 0

        If M_ShowConnectDialog(strPath, btnCfg) = 0 Then
            ' Worked example: btnCfg=1 gives 0 (buttons hidden, worker started); btnCfg=0 or 2
            ' gives 1 (buttons shown, nothing started).
            V_nAutoManual = CInt(IIf(btnCfg = 1, 0, 1))
            ' From here each tick refreshes the status label and, once no transfer or edit flag is
            ' set, re-enables the buttons.
            tmrInterval.Enabled = True
            SetForm(V_nAutoManual)
            If btnCfg = 1 Then M_StartReadEditWriteThread(V_udtUser.strDat1Path)
        Else
            nRet = 1
        End If

        V_Log.WriteLog("クライアント処理開始:終了(" & nRet & ")")
        ' Any nonzero Integer counts as True here.
        If nRet Then
            notifyICon.Visible = False
            Application.Exit()
        End If

    End Sub

    '********************************************************************
    ' 関  数： Sub M_StartReadEditWriteThread(strDatPath)
    '
    ' 機　能：dat取得-編集-書込 スレッドスタート
    '
    ' 引  数：In  ｽﾄﾘﾝｸﾞ    strDatPath   ファイルパス
    '
    '
    ' 補　足：
    '
    ' 戻り値：なし
    '********************************************************************
    Private Sub M_StartReadEditWriteThread(ByVal strDatPath As String)

        Dim trd As Threading.Thread = Nothing

        ' Set before the thread starts, because M_ReadEditWriteThread reads the path from this
        ' shared field.
        V_strDatPath = strDatPath
        Dim ts As New Threading.ThreadStart(AddressOf M_ReadEditWriteThread)
        trd = New Threading.Thread(ts)
        ' Assigned before Start so that the buttons already see a worker as running.
        V_Thread = trd
        trd.Start()

    End Sub

    '******************************************************************
    '* 機能：dat取得-編集-書込を実行するスレッド処理
    '******************************************************************
    Private Sub M_ReadEditWriteThread()

        ' The result is not used: in automatic mode the application ends after one pass, whatever
        ' the outcome.
        If M_ReadEditWrite(V_strDatPath) = 0 Then
        End If
        ' Cleared before shutting down so that the quit handler finds no thread to abort.
        V_Thread = Nothing
        ' Safe to repeat after the transfer methods have closed the connection, because M_Close
        ' checks for Nothing.
        M_Close()
        ' On the window's thread: from this one, hiding the tray icon deadlocks under Mono.
        Me.Invoke(New MethodInvoker(Sub()
                                        notifyICon.Visible = False
                                        Application.Exit()
                                    End Sub))
    End Sub

    '********************************************************************
    ' 関  数： M_ReadEditWrite(strDatPath)
    '
    ' 機　能：dat取得-編集-書込
    '
    ' 引  数：In  ｽﾄﾘﾝｸﾞ    strDatPath   ファイルパス
    '
    '
    ' 補　足：
    '
    ' 戻り値：0=成功、0以外=失敗
    '********************************************************************
    Private Function M_ReadEditWrite(ByVal strDatPath As String) As Integer
        ' Small state machine: nSts 1 means download next, 2 means upload next, 0 means done; nRet
        ' stays 0 while the sequence continues. It returns 0 on success, 1 if the user quits after
        ' a failed download, 3 if editing failed and 4 if the user quits after a failed upload.
        Dim nRet As Integer = 0
        Dim nSts As Integer = 0
        Dim nPrev As Integer = 0
        Dim msg As MsgBoxForm

        '--- 動作状態：（受信OK）
        If V_udtUser.nOpeStatus1 > 0 And V_udtUser.nOpeStatus1 < 3 Then
            nPrev = 1
            msg = New MsgBoxForm("galneren", "前回の処理が残っています", "最初から", "続きから")
            ' Button 2 skips only the download; the edit still runs before the upload.
            If msg.Button = 2 Then
                nSts = 2
            Else
                nSts = 1
            End If
        Else
            nSts = 1
        End If

        ' Download retry loop. Button 2 resets nRet to retry. Button 3, offered only when an
        ' earlier run exists, keeps the old file and jumps to the upload. Any other button ends
        ' with 1. Example: download fails, nPrev=1, button 3 gives nSts=2 and nRet=0, so the old
        ' file is edited and sent.
        While (nSts = 1 And nRet = 0)
            nRet = M_DownloadFile(strDatPath)
            If nRet = 0 Then
                nSts = 2
            Else
                If nPrev = 1 Then
                    msg = New MsgBoxForm("galneren", "受信に失敗しました", "終了", "再受信", "前データ編集")
                Else
                    msg = New MsgBoxForm("galneren", "受信に失敗しました", "終了", "再受信")
                End If
                V_Log.WriteLog("クライアント処理:受信失敗ボタン(" & msg.Button & ")")
                If msg.Button = 2 Then
                    nRet = 0
                ElseIf msg.Button = 3 Then
                    nSts = 2
                    nRet = 0
                Else
                    nRet = 1
                End If
                ' Each dialog is disposed within its own iteration, before a retry builds the next
                ' one.
                msg.Dispose()
            End If
        End While
        ' The edit runs on every path that reaches here with nRet 0, including the resume path. A
        ' failure sets 3, which also skips the upload loop below.
        If nRet = 0 Then
            nRet = M_EditFile(strDatPath)
            If nRet Then
                msg = New MsgBoxForm("galneren", "データ編集に失敗しました" & vbCrLf & "終了します", "はい")
                msg.Dispose()
                nRet = 3
            End If
        End If
        ' Upload retry loop: success sets nSts 0, button 2 retries and any other button ends with
        ' 4. After a failed upload the status stays 2, so the next start offers to resume.
        While (nSts = 2 And nRet = 0)
            nRet = M_UploadFile(strDatPath)
            If nRet = 0 Then
                nSts = 0
                msg = New MsgBoxForm("galneren", "送信を完了しました" & vbCrLf & "終了します", "はい")
                msg.Dispose()
            Else
                msg = New MsgBoxForm("galneren", "送信に失敗しました" & vbCrLf & "（次回、続きから実行できます）", "終了", "再送信")
                V_Log.WriteLog("クライアント処理:送信失敗ボタン(" & msg.Button & ")")
                If msg.Button = 2 Then
                    nRet = 0
                Else
                    nRet = 4
                End If
                msg.Dispose()
            End If
        End While

        V_Log.WriteLog("クライアント処理:終了(" & nRet & ")")
        M_ReadEditWrite = nRet
    End Function

    ''' <summary>
    ''' Prefills the dialog from V_udtUser. After OK it copies the edited values back and rewrites
    ''' every config key. Returns 0 on OK, 1 on any other dialog result and 2 if storing failed. btn
    ''' changes only after OK: dialog button 1 gives 1, 3 gives 2, others 0.
    ''' </summary>
    Private Function M_ShowConnectDialog(ByVal strPath As String, ByRef btn As Integer) As Integer

        M_ShowConnectDialog = 0
        Dim Config As New ConfigForm
        Config.Host = V_udtUser.strHost
        Config.Port = V_udtUser.nPort
        Config.UserName = V_udtUser.strID
        Config.Password = V_udtUser.strPW
        Config.SslCN = V_udtUser.strSslCN
        Config.SslOU = V_udtUser.strSslOU
        Config.SslO = V_udtUser.strSslO
        Config.SslL = V_udtUser.strSslL
        Config.SslS = V_udtUser.strSslS
        Config.SslC = V_udtUser.strSslC
        Config.SslIssuerCN = V_udtUser.strSslIssuerCN
        Config.CfgBtn = 0

        If Config.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Config.Button = 1 Then
                btn = 1
            ElseIf Config.Button = 3 Then
                btn = 2
            Else
                btn = 0
            End If
            Try
                V_udtUser.strHost = Config.Host
                V_udtUser.nPort = Config.Port
                V_udtUser.strID = Config.UserName
                V_udtUser.strPW = Config.Password
                V_udtUser.strSslCN = Config.SslCN
                V_udtUser.strSslOU = Config.SslOU
                V_udtUser.strSslO = Config.SslO
                V_udtUser.strSslL = Config.SslL
                V_udtUser.strSslS = Config.SslS
                V_udtUser.strSslC = Config.SslC
                V_udtUser.strSslIssuerCN = Config.SslIssuerCN
                Call IniFileBin.WriteBinIniFile("User", "Host", V_udtUser.strHost, strPath)
                Call IniFileBin.WriteBinIniFile("User", "Port", V_udtUser.nPort, strPath)
                Call IniFileBin.WriteBinIniFile("User", "Name", V_udtUser.strID, strPath)
                Call IniFileBin.WriteBinIniFile("User", "Password", V_udtUser.strPW, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "CN", V_udtUser.strSslCN, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "OU", V_udtUser.strSslOU, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "O", V_udtUser.strSslO, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "L", V_udtUser.strSslL, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "S", V_udtUser.strSslS, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "C", V_udtUser.strSslC, strPath)
                Call IniFileBin.WriteBinIniFile("SSL", "IssuerCN", V_udtUser.strSslIssuerCN, strPath)
                ' The Data keys are rewritten with their current values, so the file holds a full
                ' set of keys after each save.
                Call IniFileBin.WriteBinIniFile("Data", "OpeStatus1", V_udtUser.nOpeStatus1, strPath)
                Call IniFileBin.WriteBinIniFile("Data", "dat1Path", V_udtUser.strDat1Path, strPath)
                Call IniFileBin.WriteBinIniFile("Data", "dat1Counter", V_udtUser.nDat1Counter, strPath)

            Catch
                M_ShowConnectDialog = 2
            End Try
        Else
            M_ShowConnectDialog = 1
        End If
        ' Reached whether or not the dialog was confirmed.
        Config.Dispose()

    End Function

    '********************************************************************
    ' 関  数：Sub M_AbortThread(ByRef trd, ByVal nTime, ByVal nCount)
    '
    ' 機  能：スレッド強制中止
    '
    ' 補  足：
    '
    ' 引  数: In     Thread      trd
    '                Integer     nTime
    '                Integer     nCount
    '
    ' 戻り値: なし
    '********************************************************************
    Private Sub M_AbortThread(ByRef trd As Threading.Thread, _
                              ByVal nTime As Integer, _
                              ByVal nCount As Integer)
        ' Waits at most nCount sleeps of nTime milliseconds for the thread to stop; the quit
        ' handler's 1000 and 5 allow about five seconds.
        Dim cnt As Integer

        cnt = 0
        If Not trd Is Nothing Then trd.Abort()
        Do While ((Not trd.ThreadState = Threading.ThreadState.Stopped) And _
                  (cnt < nCount))
            System.Threading.Thread.Sleep(nTime) '中止待ち
            cnt = cnt + 1
        Loop
        ' trd is ByRef, so this clears the caller's variable, not V_Thread.
        trd = Nothing
    End Sub

    '********************************************************************
    ' 関  数： Sub M_StartDownloadThread(strDatPath)
    '
    ' 機　能：ダウンロードスレッドスタート
    '
    ' 引  数：In  ｽﾄﾘﾝｸﾞ    strDatPath   DATパス
    '
    '
    ' 補　足：
    '
    ' 戻り値：なし
    '********************************************************************
    Private Sub M_StartDownloadThread(ByVal strDatPath As String)

        Dim trd As Threading.Thread = Nothing

        ' Same pattern as the other Start methods: the shared path is set first, and V_Thread is
        ' assigned before Start.
        V_strDatPath = strDatPath
        Dim ts As New Threading.ThreadStart(AddressOf M_DownloadThread)
        trd = New Threading.Thread(ts)
        V_Thread = trd
        trd.Start()

    End Sub

    '******************************************************************
    '* 機能：ダウンロードを実行するスレッド処理
    '******************************************************************
    Private Sub M_DownloadThread()

        ' Manual-mode download; the outcome is only reported in a message box.
        If M_DownloadFile(V_strDatPath) = 0 Then
            Dim msg As New MsgBoxForm("galneren", "受信しました", "はい")
            msg.Dispose()
        Else
            Dim msg As New MsgBoxForm("galneren", "受信に失敗しました", "はい")
            msg.Dispose()
        End If
        ' Clearing this lets the buttons start another worker; they become enabled again on the
        ' next timer tick that finds no flags set.
        V_Thread = Nothing
    End Sub

    '******************************************************************
    '* 機能：ファイルのダウンロード
    '******************************************************************
    Private Function M_DownloadFile(ByVal strDatPath As String) As Integer
        ' Connects and logs on, which yields the server counter, then requests DAT1 and reads the
        ' whole reply as one text line. The decoded bytes go to strDatPath, after which the status
        ' is 1 and the counter is stored. Returns 0 on success, 2 if connecting or logon failed, 1
        ' on an exception; the Finally always closes the connection and clears the receive flag.
        M_DownloadFile = 0
        Dim nCounter As Integer = 0

        Try
            M_SetRcvTimer(True)
            ' A fresh client is needed each time: M_Close sets the field to Nothing, and M_Connect
            ' throws on Nothing or on an already connected client.
            V_tcpClient = New System.Net.Sockets.TcpClient
            If M_Connect(V_udtUser.strHost, V_udtUser.nPort, nCounter) = 0 Then
                M_Write(ServerCommands.GetFile & " " & "DAT1" & vbCrLf)
                Dim strStream As String = V_reader.ReadLine()
                ' The name decoded from the reply is not used; the data always goes to the
                ' configured path.
                Dim strFileName As String = ProtocolEncoder.GetFileNameFromStreamText(strStream)
                Dim buff As Byte() = ProtocolEncoder.GetDataFromStreamText(strStream)
                ' ダウンロードしたファイルの書込
                FileIO.WriteFile(strDatPath, buff)
                ' Persisted at once, so that if the application stops before uploading, the next
                ' start offers to resume.
                M_SetOpeStatus1(1)
                ' M_UploadFile later requires the logon to return this same counter.
                V_udtUser.nDat1Counter = nCounter
                Call IniFileBin.WriteBinIniFile("Data", "dat1Counter", V_udtUser.nDat1Counter, V_strConfigPath)
            Else
                M_DownloadFile = 2
            End If
            V_Log.WriteLog("ダウンロード:" & M_DownloadFile)
        Catch ex As Exception
            M_DownloadFile = 1
            V_Log.WriteLog("ダウンロード:例外(" & ex.Message & ")")
        Finally
            M_Close()
            M_SetRcvTimer(False)
        End Try

    End Function
    '******************************************************************
    '* 機能：dat編集スレッドスタート
    '******************************************************************
    Private Sub M_StartEditFileThread(ByVal strDatPath As String)

        Dim trd As Threading.Thread = Nothing

        ' Same pattern as the other Start methods: the shared path is set before the thread
        ' starts.
        V_strDatPath = strDatPath
        Dim ts As New Threading.ThreadStart(AddressOf M_EditFileThread)
        trd = New Threading.Thread(ts)
        V_Thread = trd
        trd.Start()
    End Sub

    '******************************************************************
    '* 機能：dat編集を実行するスレッド処理
    '******************************************************************
    Private Sub M_EditFileThread()

        ' The result is unused; the visible effect is the edit flag shown by the timer.
        If M_EditFile(V_strDatPath) Then
        End If
        V_Thread = Nothing
    End Sub

    '******************************************************************
    '* 機能：DAT編集アプリの実行
    '******************************************************************
    Private Function M_EditFile(ByVal strDatPath As String) As Integer
        ' Starts a process for the data file path and blocks until it exits; the status becomes 2
        ' only after that. Returns 0, or 1 on any exception. Process.Start can return Nothing when
        ' no new process is started, and WaitForExit then throws into the Catch.
        M_EditFile = 0
        Dim pAccess As Process = Nothing

        Try
            M_SetEditTimer(True)
            pAccess = System.Diagnostics.Process.Start(strDatPath)
            pAccess.WaitForExit()

            M_SetOpeStatus1(2)

        Catch
            M_EditFile = 1

        Finally
            ' Nested Try so that Dispose still runs when Close throws.
            If Not pAccess Is Nothing Then
                Try
                    pAccess.Close()
                Finally
                    pAccess.Dispose()
                End Try
            End If
            V_Log.WriteLog("外部アプリ実行：" & M_EditFile)
            ' Cleared in Finally so that the label stops showing the edit state on every path.
            M_SetEditTimer(False)
        End Try

    End Function
    Private Sub M_pAccess_Exited(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim pAccess As Process = sender

        M_SetOpeStatus1(2)
        If MsgBox("変更内容を反映しますか？" & vbCrLf & "（アップロードしますか？）", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "galneren") = MsgBoxResult.Yes Then
            M_UploadFile(V_udtUser.strDat1Path)
        End If

    End Sub

    '********************************************************************
    ' 関  数： Sub M_StartUploadThread(strDatPath)
    '
    ' 機　能：アップロードスレッドスタート
    '
    ' 引  数：In  ｽﾄﾘﾝｸﾞ    strDatPath   DATパス
    '
    '
    ' 補　足：
    '
    ' 戻り値：なし
    '********************************************************************
    Private Sub M_StartUploadThread(ByVal strDatPath As String)

        Dim trd As Threading.Thread = Nothing

        ' Same pattern as the other Start methods: the shared path is set before the thread
        ' starts.
        V_strDatPath = strDatPath
        Dim ts As New Threading.ThreadStart(AddressOf M_UploadThread)
        trd = New Threading.Thread(ts)
        V_Thread = trd
        trd.Start()

    End Sub

    '******************************************************************
    '* 機能：アップロードを実行するスレッド処理
    '******************************************************************
    Private Sub M_UploadThread()

        ' Manual-mode upload; the outcome is only reported in a message box.
        If M_UploadFile(V_strDatPath) = 0 Then
            Dim msg As New MsgBoxForm("galneren", "送信しました", "はい")
            msg.Dispose()
        Else
            Dim msg As New MsgBoxForm("galneren", "送信に失敗しました", "はい")
            msg.Dispose()
        End If
        V_Thread = Nothing
    End Sub

    '******************************************************************
    '* 機能：アップロード
    '******************************************************************
    Private Function M_UploadFile(ByVal strDatPath As String) As Integer
        ' Returns 0 on success, 1 if connecting failed or an exception occurred, 4 if the logon
        ' counter differs from the stored one, 3 if the server does not answer PutFile with ResOK,
        ' and 2 if sending the file failed. The send flag is cleared and the connection closed on
        ' every path.
        Dim nCounter As Integer = 0
        M_UploadFile = 0

        Try
            M_SetSndTimer(True)
            V_tcpClient = New System.Net.Sockets.TcpClient
            If M_Connect(V_udtUser.strHost, V_udtUser.nPort, nCounter) = 0 Then
                ' Example: the last download stored 42; if this logon returns 43, nothing is sent
                ' and the result is 4.
                If nCounter = V_udtUser.nDat1Counter Then
                    M_Write(ServerCommands.PutFile & " " & "DAT1" & vbCrLf)
                    Dim result As String = V_reader.ReadLine
                    If result = ServerCommands.ResOK Then
                        ' M_WriteFile returns 0 or 1; 1 becomes 2 here, and 0 marks the data as
                        ' uploaded.
                        M_UploadFile = M_WriteFile(strDatPath)
                        If M_UploadFile Then
                            M_UploadFile = 2
                        Else
                            ' Status 3 is outside the 1–2 resume range, so the next start does not
                            ' offer to resume.
                            M_SetOpeStatus1(3)
                        End If
                    Else
                        M_UploadFile = 3
                    End If
                Else
                    M_UploadFile = 4
                End If
            Else
                M_UploadFile = 1
            End If
            V_Log.WriteLog("アップロード:" & M_UploadFile)
        Catch ex As Exception
            M_UploadFile = 1
            V_Log.WriteLog("アップロード:例外(" & ex.Message & ")")
        Finally
            M_Close()
            M_SetSndTimer(False)
        End Try

    End Function

    '******************************************************************
    '* 機能：接続処理
    '******************************************************************
    Private Function M_Connect(ByVal host As String, _
                             ByVal port As Integer, ByRef nCounter As Integer) As Integer
        ' Connects, wraps the socket in TLS, sends the logon line and parses the reply "ResOK
        ' counter ...". Returns 0 with nCounter set, 2 when the first field is not ResOK, 3 when
        ' the counter is outside 1..9999 and 1 on any exception. The two state checks throw before
        ' the Try, so their exceptions reach the caller's Catch.
        M_Connect = 0

        ' 状態チェック
        If V_tcpClient Is Nothing Then
            Throw New ApplicationException("接続:閉じています")
        End If
        If V_tcpClient.Connected Then
            Throw New ApplicationException("接続:すでに接続されています")
        End If

        '以下処理：
        Try
            'サーバに接続する
            Dim ep As New Net.IPEndPoint(Net.Dns.GetHostEntry(host).AddressList(0), port)
            ' Uses the first address the resolver returns for the host.
            V_tcpClient.Connect(ep)
            ' SslStreamを作成する
            V_sslStream = New Net.Security.SslStream(V_tcpClient.GetStream, _
                    False, _
                    New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate), _
                    Nothing)


            Try
                ' The configured certificate CN, not the host, is the name given for
                ' authentication, so the host setting may be a bare IP address.
                V_sslStream.AuthenticateAsClient(V_udtUser.strSslCN)
            Catch ex As System.Security.Authentication.AuthenticationException
                Dim msg As String = ex.Message
                If ex.InnerException IsNot Nothing Then
                    msg = msg & ", 内部例外" + ex.InnerException.Message
                End If
                ' Rethrown as ApplicationException, with the inner message appended; the outer
                ' Catch below turns it into result 1.
                Throw New ApplicationException("接続:認証失敗(" & msg & ")")
            Finally
            End Try

            ' Writer&Readerを作成する
            V_writer = New System.IO.StreamWriter(V_sslStream, System.Text.Encoding.UTF8)
            ' Writer and reader share one SslStream; both are replaced on the next connect.
            V_reader = New System.IO.StreamReader(V_sslStream, System.Text.Encoding.UTF8)

            'ログイン処理
            Dim cmd As String = ServerCommands.Logon + " " + V_udtUser.strID + " " + V_udtUser.strPW + vbCrLf
            ' コマンド送信
            M_Write(cmd)

            ' Set after the logon is sent and kept for later reads on this connection, including
            ' the file reply; a timeout surfaces as an exception in the callers.
            V_sslStream.ReadTimeout = 30 * 1000 '30秒でタイムアウト
            Dim response As String = V_reader.ReadLine
            ' レスポンスチェック
            ' 受信データをパースする
            Dim responseStr() As String
            ' スペースで分割
            responseStr = response.Split(New Char() {" "c}, 3)
            If responseStr(0) = ServerCommands.ResOK Then
                ' Val reads a leading number and gives 0 for text. Example: "OK 42 msg" splits
                ' into three parts and gives 42; "OK x" gives 0 and result 3; a bare "OK" has no
                ' second part and the index error becomes result 1.
                Dim cnt As Integer = CInt(Val(responseStr(1)))
                If (0 < cnt) And (cnt < 10000) Then
                    nCounter = cnt
                Else
                    M_Connect = 3
                End If
            Else
                'エラー処理
                M_Connect = 2
            End If
            V_Log.WriteLog("接続:" & M_Connect)
        Catch ex As Exception
            M_Connect = 1
            V_Log.WriteLog("接続:" & M_Connect & "(" & ex.Message & ")")
        Finally
        End Try

    End Function

    ' サーバー証明書を検証する
    Private Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        ' Returns True when there are no policy errors. When the only error is a chain error, it
        ' logs each chain element and accepts if any element has exactly the configured subject
        ' and issuer and is within its dates. Any other error combination, or any exception, gives
        ' False. It is Shared to serve as the delegate and uses the shared settings and log.
        ValidateServerCertificate = False
        Try
            ValidateServerCertificate = sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
            ' An equality test, so chain errors combined with another flag, such as a name
            ' mismatch, skip the manual check.
            If sslPolicyErrors = System.Net.Security.SslPolicyErrors.RemoteCertificateChainErrors Then
                ' 証明書チェーンのエラー
                ' 全てのエレメントのエラー状態をチェックする
                For Each element As System.Security.Cryptography.X509Certificates.X509ChainElement In chain.ChainElements
                    ' エラー内容を出力する
                    V_Log.WriteLog(String.Format("発行先: {0}", element.Certificate.Subject))
                    V_Log.WriteLog(String.Format("発行者: {0}", element.Certificate.Issuer))
                    V_Log.WriteLog(String.Format("有効期間: {0} から {1}", element.Certificate.GetEffectiveDateString(), element.Certificate.GetExpirationDateString()))
                    ' Mono hands in chain elements whose ChainElementStatus is Nothing.
                    For i As Integer = 0 To If(element.ChainElementStatus, New System.Security.Cryptography.X509Certificates.X509ChainStatus() {}).Length - 1
                        V_Log.WriteLog(String.Format("Status: {0}", element.ChainElementStatus(i).Status))
                        V_Log.WriteLog(String.Format("StatusInformation: {0}", element.ChainElementStatus(i).StatusInformation))
                    Next
                    'チェック処理
                    Dim strSsl As String = "CN=" & V_udtUser.strSslCN & ", " _
                                                           & "OU=" & V_udtUser.strSslOU & ", " _
                                                           & "O=" & V_udtUser.strSslO & ", " _
                                                           & "L=" & V_udtUser.strSslL & ", " _
                                                           & "S=" & V_udtUser.strSslS & ", " _
                                                           & "C=" & V_udtUser.strSslC
                    Dim issuerCn As String = "CN=" & V_udtUser.strSslIssuerCN

                    ' Parsed with the current culture; text it cannot parse throws, and the Catch
                    ' returns False.
                    Dim valDate As DateTime = DateTime.Parse(element.Certificate.GetEffectiveDateString)
                    Dim expDate As DateTime = DateTime.Parse(element.Certificate.GetExpirationDateString)
                    ' Both dates are compared with today's midnight. A certificate that became
                    ' valid earlier today, or that expires today, fails here.
                    If ((element.Certificate.Subject = strSsl) And _
                        (element.Certificate.Issuer = issuerCn)) AndAlso _
                        ((valDate.CompareTo(DateTime.Today) < 0) And _
                        (expDate.CompareTo(DateTime.Today) > 0)) Then
                        ' One matching element is enough; later elements never reset True.
                        ValidateServerCertificate = True
                    End If
                Next
            End If

        Catch
            ValidateServerCertificate = False
        Finally
            V_Log.WriteLog("認証:" & ValidateServerCertificate)
        End Try

    End Function
    ''' <summary>
    ''' Throws if there is no client. The line is written and flushed under the socket lock, and any
    ''' write failure is rethrown as ApplicationException, which the caller catches.
    ''' </summary>
    Private Sub M_Write(ByVal strDat As String)

        ' 状態チェック
        If V_tcpClient Is Nothing Then
            Throw New ApplicationException("書込処理:閉じています")
        End If

        Try
            SyncLock (V_syncSocket)
                V_writer.WriteLine(strDat) ' 書込処理
                V_writer.Flush()
            End SyncLock
        Catch ex As Exception
            Throw New ApplicationException("書込処理:例外(" & ex.Message & ")")
        Finally
            V_Log.WriteLog("書込処理:OK")
        End Try

    End Sub

    ''' <summary>
    ''' Shutdown errors, such as on a socket that never connected, are ignored. Close and the reset
    ''' to Nothing always run under the same lock M_Write uses.
    ''' </summary>
    Private Sub M_Close()

        '状態チェック
        SyncLock V_syncSocket
            If Not V_tcpClient Is Nothing Then
                Try
                    V_tcpClient.Client.Shutdown(System.Net.Sockets.SocketShutdown.Both)
                Catch
                Finally
                    V_tcpClient.Close()
                    V_tcpClient = Nothing
                End Try
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Sends the file's name and bytes as one encoded line, mirroring the single-line reply
    ''' M_DownloadFile reads. It writes to the writer directly, without M_Write or the lock. Returns
    ''' 0, or 1 on any exception.
    ''' </summary>
    Private Function M_WriteFile(ByVal strFilePath As String) As Integer

        M_WriteFile = 0
        Try
            Dim fileName As String = System.IO.Path.GetFileName(strFilePath)
            Dim buff As Byte() = FileIO.ReadFile(strFilePath)
            V_writer.WriteLine(ProtocolEncoder.ToBase64EncodedData(fileName, buff))
            V_writer.Flush()
            V_Log.WriteLog("ファイル送信:OK")
        Catch ex As Exception
            M_WriteFile = 1
            V_Log.WriteLog("ファイル送信:" & M_WriteFile & "(" & ex.Message & ")")
        Finally
        End Try

    End Function

    <STAThread()> _
    Public Shared Sub Main()
        ' Example: a startup path of C:\My App becomes "CMyApp" followed by the product name and
        ' "C", giving one instance per install folder. Removing backslashes also keeps the name
        ' from being read as a kernel namespace prefix.
        Dim strAppName As String = Application.StartupPath.Replace(" ", "").Replace(":", "").Replace("\", "") & Application.ProductName & "C"
        Dim m As Threading.Mutex
        m = New Threading.Mutex(False, strAppName)

        ' A zero timeout makes this a try-acquire: a second instance gets False and returns
        ' without opening a window.
        If m.WaitOne(0, False) = True Then
            Call System.Windows.Forms.Application.Run(New ClientForm)
        End If
        ' Keeps the mutex object reachable until Run has returned.
        GC.KeepAlive(m)
        m.Close()
    End Sub

    Private Sub frmClient_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The start runs once: Mono raises Load again each time it makes the window handle anew.
        RemoveHandler MyBase.Load, AddressOf frmClient_Load
        ' Runs the config load, connect dialog and mode choice while the form is loading.
        M_Init()
    End Sub

    Private Sub frmClient_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        V_Log.WriteLog("終了")
    End Sub

    Private Sub frmClient_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '--- 最小化ボタンだけでウィンドウを閉じる(タスクトレイにだけアイコンを表示する）;
        ' Application.Exit (終了) passes: it raises this too, with ApplicationExitCall.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True ' 閉じるボタンなどによる終了をキャンセルする
            Me.Visible = False ' フォームを見えなくする
        End If
    End Sub

    ''' <summary>
    ''' Shows the form again in the mode chosen at start.
    ''' </summary>
    Private Sub notifyICon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles notifyICon.DoubleClick
        SetForm(V_nAutoManual)

    End Sub
    ''' <summary>
    ''' Mode 0 hides the three operation buttons, moves the quit button 3 px below the label and
    ''' fits the form 39 px below it. Example: label top 10 and height 20 give quit top 33; with
    ''' quit height 25 the form height becomes 97. Mode 1 does not restore this layout.
    ''' </summary>
    Private Sub SetForm(ByVal nSts As Integer)

        If nSts = 0 Then
            btnDownload.Visible = False
            btnEdit.Visible = False
            btnUpload.Visible = False
            btnQuit.Top = lblComment.Top + lblComment.Height + 3
            Me.Height = btnQuit.Top + btnQuit.Height + 39
        Else
            btnDownload.Visible = True
            btnEdit.Visible = True
            btnUpload.Visible = True
        End If
        SetFormVisible(True)

    End Sub

    ''' <summary>
    ''' Taskbar presence follows visibility; showing also restores a minimized window and brings it
    ''' to the front.
    ''' </summary>
    Private Sub SetFormVisible(ByVal bSts As Boolean)

        Me.Visible = bSts
        Me.ShowInTaskbar = bSts
        If bSts = True Then
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.Activate()
        End If

    End Sub

    ''' <summary>
    ''' Ignored while a worker runs; the buttons stay disabled until a tick of M_UpdateComment finds
    ''' no flags set.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        If V_Thread Is Nothing Then
            M_UpdateButton(False)
            M_StartDownloadThread(V_udtUser.strDat1Path)
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If V_Thread Is Nothing Then
            M_UpdateButton(False)
            M_StartEditFileThread(V_udtUser.strDat1Path)
        End If

    End Sub

    Private Sub btnUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        If V_Thread Is Nothing Then
            M_UpdateButton(False)
            M_StartUploadThread(V_udtUser.strDat1Path)
        End If

    End Sub

    ''' <summary>
    ''' Shared by the tray menu and the quit button: aborts a running worker, waiting up to about
    ''' five seconds, then hides the tray icon and exits.
    ''' </summary>
    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click, btnQuit.Click

        Dim trd As Threading.Thread = V_Thread ' the worker may clear V_Thread meanwhile
        If Not trd Is Nothing Then
            M_AbortThread(trd, 1000, 5)
        End If
        notifyICon.Visible = False
        Application.Exit()
    End Sub

    Private Sub mnuContext_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles mnuContext.PreviewKeyDown
        ' Shift+D while the context menu has focus shows the log window.
        If e.KeyCode = Keys.D And e.Shift = True Then
            V_Log.SetShow(1)
            V_Log.WriteLog("画面表示")
        End If
    End Sub

    Private Sub tmrInterval_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInterval.Tick
        ' Each tick redraws the status, so the label blinks and the buttons come back once all
        ' flags are clear.
        M_UpdateComment()

    End Sub

#Region "状態変更"
    ''' <summary>
    ''' Updates memory and the config file together, so a restart sees the same progress.
    ''' </summary>
    Private Sub M_SetOpeStatus1(ByVal nVal As Integer)

        V_udtUser.nOpeStatus1 = nVal
        Call IniFileBin.WriteBinIniFile("Data", "OpeStatus1", nVal, V_strConfigPath)

    End Sub

    Private Sub M_SetRcvTimer(ByVal flg As Boolean)

        If flg = True Then
            V_nTimer = V_nTimer Or 1
        Else
            ' Clears only the receive bit; the edit and send bits keep their values.
            V_nTimer = V_nTimer And &HFFFFFFFE
        End If
    End Sub

    Private Sub M_SetEditTimer(ByVal flg As Boolean)

        If flg = True Then
            V_nTimer = V_nTimer Or 2
        Else
            ' Clears only the edit bit (value 2).
            V_nTimer = V_nTimer And &HFFFFFFFD
        End If
    End Sub

    Private Sub M_SetSndTimer(ByVal flg As Boolean)

        If flg = True Then
            V_nTimer = V_nTimer Or 4
        Else
            ' Clears only the send bit (value 4).
            V_nTimer = V_nTimer And &HFFFFFFFB
        End If

    End Sub

    Private Sub M_UpdateButton(ByVal flg As Boolean)

        ' Skips any control property that fails to set and continues with the rest.
        On Error Resume Next
        btnDownload.Enabled = flg
        btnDownload.TabStop = flg
        btnEdit.Enabled = flg
        btnEdit.TabStop = flg
        btnUpload.Enabled = flg
        btnUpload.TabStop = flg

    End Sub

    ''' <summary>
    ''' Priority is receiving, then editing, then sending. Example: V_nTimer = 6 shows the editing
    ''' state. The active label alternates black and gray on each tick. Only when no flag is set
    ''' does it clear the text and re-enable the buttons.
    ''' </summary>
    Private Sub M_UpdateComment()

        If (V_nTimer And 1) = 1 Then
            lblComment.Text = "受信中"
            notifyICon.Text = "galneren - 受信中"
            If lblComment.ForeColor <> Color.Black Then
                lblComment.ForeColor = Color.Black
            Else
                lblComment.ForeColor = Color.Gray
            End If
        ElseIf (V_nTimer And 2) = 2 Then
            lblComment.Text = "編集中"
            notifyICon.Text = "galneren - 編集中"
            If lblComment.ForeColor <> Color.Black Then
                lblComment.ForeColor = Color.Black
            Else
                lblComment.ForeColor = Color.Gray
            End If
        ElseIf (V_nTimer And 4) = 4 Then
            lblComment.Text = "送信中"
            notifyICon.Text = "galneren - 送信中"
            If lblComment.ForeColor <> Color.Black Then
                lblComment.ForeColor = Color.Black
            Else
                lblComment.ForeColor = Color.Gray
            End If
        Else
            lblComment.Text = ""
            notifyICon.Text = "galneren"
            M_UpdateButton(True)
        End If

    End Sub
#End Region

End Class
