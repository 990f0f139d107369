' Provides a log window that appends timestamped messages to a Shift-JIS text file and can echo
' them into its text box. Settings live in shared fields, so SetInit or the parameterized
' constructor configures every instance, and WriteLog then passes each line to M_WriteFile under a
' shared lock. M_WriteFile measures the current file and the encoded message, rotates numbered
' backups when the size limit would be passed, then appends. Display goes through M_ShowMessage,
' which moves the call to the window's thread before M_ShowText trims old text and appends the new
' line.
Imports System.IO

''' <summary>
''' Closing only hides the form, so one instance can stay alive for the whole run; all settings are
''' Shared, so the latest M_init call applies to every instance.
''' </summary>
Public Class LogForm

#Region " 宣言 "

    'ログファイル名
    Private Shared V_strLogFileName As String = "C:\EDI.log"
    'ログファイルの容量
    Private Shared V_nLogFileSizeMax As Long = 1400000
    'ログのバックアップファイル数
    Private Shared V_nLogFileBackupNum As Integer = 999
    'ログ表示フラグ
    Private Shared V_nShowFlg As Integer
    'ログファイル書込みの排他（全インスタンス共通）
    Private Shared ReadOnly V_syncLog As New Object

#End Region

    Public Sub New()

        ' この呼び出しは デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加してください。

    End Sub

    ''' <summary>
    ''' The optional defaults match the shared field initializers; the False default of nShowFlg
    ''' converts to 0, so the window starts without echoing.
    ''' </summary>
    Public Sub New(ByVal strFileName As String, _
                   Optional ByVal nLogFileSizeMax As Integer = 1400000, _
                   Optional ByVal nLogFileBackupNum As Integer = 999, _
                   Optional ByVal nShowFlg As Integer = False)

        ' この呼び出しは デザイナに必要です。
        InitializeComponent()

        M_init(strFileName, nLogFileSizeMax, nLogFileBackupNum, nShowFlg)

    End Sub


    'Initの共通処理
    Private Sub M_init(ByVal strFileName As String, _
                       ByVal nLogFileSizeMax As Integer, _
                       ByVal nLogFileBackupNum As Integer, _
                       ByVal nShowFlg As Integer)
        On Error Resume Next
        ' Names that do not end in ".log" get it appended, so "C:\EDI" becomes "C:\EDI.log".
        If strFileName.Length < 5 Or strFileName.Length > 4 And strFileName.Substring(strFileName.Length - 4, 4) <> ".log" Then
            strFileName = strFileName + ".log"
        End If

        V_strLogFileName = strFileName
        V_nLogFileSizeMax = nLogFileSizeMax
        V_nLogFileBackupNum = nLogFileBackupNum
        V_nShowFlg = nShowFlg

        Me.Text = Me.Text + " - " + V_strLogFileName

    End Sub 'M_init

    ''' <summary>ログ画面を初期化します。</summary>
    ''' <param name="strFileName">ログファイル名</param>
    ''' <param name="nLogFileSizeMax">ログファイルの最大値</param>
    ''' <param name="nLogFileBackupNum">バックアップするログファイル数</param>
    ''' <param name="nShowFlg">ログを表示するかの制御フラグ（0=非表示,!0=表示）</param>
    ''' <remarks>初期化時に指定する値は、ログファイル書込み時とログ取得要求時に利用されます。</remarks>
    Public Sub SetInit(ByVal strFileName As String, _
                       ByVal nLogFileSizeMax As Integer, _
                       ByVal nLogFileBackupNum As Integer, _
                       ByVal nShowFlg As Integer)

        M_init(strFileName, nLogFileSizeMax, nLogFileBackupNum, nShowFlg)

    End Sub 'SetInit 

    ''' <summary>ログ画面の表示･非表示を切り替えます。</summary>
    ''' <param name="nShowFlg">ログを表示するかの制御フラグ（0=非表示,!0=表示）</param>
    Public Sub SetShow(ByVal nShowFlg As Integer)
        On Error Resume Next
        ' The flag also controls echoing in WriteLog.
        V_nShowFlg = nShowFlg
        ' Zero hides the window; any other value shows it only when it is hidden, so an already
        ' visible window is left as it is.
        If nShowFlg = 0 Then
            Me.Hide()
        ElseIf Not (Me.Visible) Then
            Me.Show()
        End If
    End Sub 'SetShow

    ''' <summary>ログ画面をログファイルへの書込みを行い、表示にも使用します。</summary>
    ''' <param name="strMsg">書込み対象文字列</param>
    ''' <returns>0=成功、!0=失敗</returns>
    ''' <remarks>Shift-JISのバイト数でログファイルへの書込みを行います。</remarks>
    Public Function WriteLog(ByVal strMsg As String) As Integer
        Dim nRet As Integer = 0
        Try
            ' Each line has the form yyyyMMddHHmmss>message followed by CR LF; the trailing LF
            ' lets M_ShowText cut old text at whole lines.
            Dim strOutputMsg As String
            ' The lock makes the size check, rotation and append one step across all instances, so
            ' two threads cannot both rotate or interleave their writes.
            SyncLock V_syncLog
                'タイムスタンプとシステム区分を付ける
                strOutputMsg = Format(DateTime.Now, "yyyyMMddHHmmss") & ">" & strMsg & Chr(&HD) & Chr(&HA)
                'ログファイル書込み
                nRet = M_WriteFile(V_strLogFileName, strOutputMsg)
            End SyncLock
            ' Any non-zero flag echoes the message to the screen, outside the lock: M_ShowMessage
            ' waits for the window's thread, which may itself be waiting to log.
            If V_nShowFlg Then
                'ログを表示
                M_ShowMessage(strOutputMsg)
            End If
        Catch
            '例外発生
            nRet = 1
        Finally
        End Try
        ' Returns 0 after a write, and 1 when writing or displaying threw.
        Return nRet
    End Function 'WriteLog

    ''' <summary>ファイルへ書込みます。</summary>
    ''' <param name="strFileName">ログファイル名</param>
    ''' <param name="strDat">書込み対象文字列</param>
    ''' <returns>0=成功、!0=失敗</returns>
    ''' <remarks>strDatのバイト数がlogファイルの設定値を超えた場合、ログファイルをバックアップします。
    ''' バックアップファイルの数が指定値を超えた場合、最大番号のファイルは削除され残りのファイルはひとつずつ
    ''' ファイル名の番号を繰り上げます。log.log->log.001.logに変更します。
    ''' ※logの場合、ログファイルは <Log name>.logとして扱います。
    ''' 当メソッドによりバックアップされるファイルは「<Log name>.nnn.log」 形式となります。</remarks>
    Private Function M_WriteFile(ByVal strFileName As String, ByVal strDat As String) As Integer

        Dim nRet As Integer     '関数の戻り値
        Dim encShiftJIS As System.Text.Encoding     '文字のエンコーディング
        Dim nFileSize As Long   '現在のファイルサイズ
        Dim nDatSize As Integer 'strDatのサイズ

        ' A missing file counts as 0 bytes, so a new file is only rotated if the message alone
        ' exceeds the limit.
        nFileSize = M_GetFileByteSize(strFileName)
        nDatSize = M_GetStringByteSize(strDat)

        'ログファイルのバックアップが必要かを判断する
        If (nFileSize + nDatSize) > V_nLogFileSizeMax Then
            Dim i As Integer
            Dim sBackupFileName As String ' バックアップファイル名
            Dim sNewFileName As String
            Dim sBaseName As String       ' 拡張子を除いたログファイル名

            ' Rotation runs only when current size plus encoded message would pass the limit, e.g.
            ' 1,399,990 + 20 = 1,400,010 > 1,400,000. With a backup count of 3, EDI.003.log is
            ' deleted, 002 moves to 003, 001 moves to 002, and EDI.log becomes EDI.001.log.
            i = V_nLogFileBackupNum
            ' Backup names come from the configured log name, not from the strFileName parameter;
            ' WriteLog passes the same value for both.
            sBaseName = M_GetFileNameWithoutExtension(V_strLogFileName)

            sBackupFileName = sBaseName & "." & Format(i, "000") & ".log"
            If M_IsFileExist(sBackupFileName) = True Then
                '最大数なら古いログファイルを削除する
                File.Delete(sBackupFileName)
            End If

            '番号を繰り上げる
            For i = V_nLogFileBackupNum - 1 To 1 Step -1
                sBackupFileName = sBaseName & "." & Format(i, "000") & ".log"
                sNewFileName = sBaseName & "." & Format(i + 1, "000") & ".log"
                ' Moving from the highest number down keeps each target free, because the slot
                ' above was emptied by the delete or by the previous move. After the loop,
                ' sBackupFileName names slot 001, which receives the current log.
                If M_IsFileExist(sBackupFileName) = True Then
                    File.Move(sBackupFileName, sNewFileName)
                End If
            Next

            'ログファイルのバックアップ
            File.Move(V_strLogFileName, sBackupFileName)
        End If


        '対象文字列の書込み
        Dim sDirName As String  'ログファイルのディレクトリ名

        ' The directory is created on demand, so the first write into a new folder succeeds.
        sDirName = Path.GetDirectoryName(strFileName)
        If Directory.Exists(sDirName) = False Then
            'ディレクトリがない場合は作成
            Directory.CreateDirectory(sDirName)
        End If

        ' Code page 932 is Shift-JIS, the same encoding M_GetStringByteSize measures with, so the
        ' size check matches the bytes actually written.
        encShiftJIS = System.Text.Encoding.GetEncoding(932)
        File.AppendAllText(strFileName, strDat, encShiftJIS)

        ' nRet is never set here, so a completed write returns 0; any exception from deleting,
        ' moving or appending propagates to WriteLog's Catch.
        Return nRet
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'ディスクの空き容量をバイト数で取得します。
    '引数：ディスク名を含むパス
    '戻値：空き容量
    '他：-1...エラー
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function M_GetFreeSpaceByteSize(ByVal strFileName As String) As Long
        Dim nValue As Long      '戻り値

        nValue = 0
        Try
            Dim driveInfo As DriveInfo  'ディスク名に対するドライブ情報
            Dim sDriveName As String    'ディスク名を含むパス

            'ディレクトリ名部分を取得する
            sDriveName = System.IO.Path.GetPathRoot(strFileName)
            'ドライブ情報の取得
            driveInfo = New DriveInfo(sDriveName)
            ' A drive that is not ready yields 0, which differs from the -1 returned when an
            ' exception is thrown.
            If driveInfo.IsReady Then
                '読み込み可能なドライブ
                nValue = driveInfo.AvailableFreeSpace
            End If

        Catch
            '例外発生
            '-1を返す
            nValue = -1
        Finally
        End Try

        Return nValue
    End Function 'M_GetFreeSpaceByteSize


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'ファイル名の妥当性チェック
    '引数：ディレクトリ名を含むファイル名
    '戻値：True...ファイル名は有効
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function M_IsFileName(ByVal strFileName As String) As Boolean
        Dim blnRet As Boolean   '関数の戻り値

        blnRet = False
        Try
            Dim aryInvalidFileNameChars As Char()   'ファイル名で利用できない文字

            aryInvalidFileNameChars = System.IO.Path.GetInvalidFileNameChars()
            ' The whole string is tested against file-name characters, so a path separator such as
            ' \ also makes the result False.
            If strFileName.IndexOfAny(aryInvalidFileNameChars) < 0 Then
                blnRet = True
            Else
                blnRet = False
            End If

        Catch
            '例外発生
            blnRet = False
        Finally
        End Try

        Return blnRet
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'ファイルのバイト数を取得します。
    '引数：取得対象のファイル名
    '戻値：ファイルのバイト数
    '他：取得に失敗した場合、-1を返します。
    '   ファイルがない場合、0を返します。
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function M_GetFileByteSize(ByVal strFileName As String) As Long
        Dim nValue As Long  'サイズ

        nValue = 0
        Try
            ' Missing files give 0 rather than -1, so M_WriteFile treats them as empty.
            If M_IsFileExist(strFileName) Then
                Dim fInfo As FileInfo   'ファイル情報

                fInfo = New FileInfo(strFileName)
                nValue = fInfo.Length
            Else
                nValue = 0
            End If
        Catch
            '例外発生
            'サイズ
            nValue = -1
        Finally
        End Try

        Return nValue
    End Function
    ''' <summary>
    ''' ファイル，フォルダが存在するかどうか調べます。
    ''' </summary>
    ''' <param name="strFileName">調べる対象のパス</param>
    ''' <returns>存在する時、True</returns>
    Private Function M_IsFileExist(ByVal strFileName As String) As Boolean
        M_IsFileExist = False
        Try
            ' File.Exists returns False for a directory path, so only files count as existing
            ' here.
            If System.IO.File.Exists(strFileName) Then
                M_IsFileExist = True
            Else
                M_IsFileExist = False
            End If

        Catch
            '例外発生
            M_IsFileExist = False
        Finally
        End Try
    End Function 'M_IsFileExist    

    ''' <summary>文字列をShift-JISでエンコードした場合のバイト数を取得します。</summary>
    ''' <param name="strDat">バイト数を取得する文字列</param>
    ''' <returns>Shift-JISでエンコードした場合のバイト数</returns>
    ''' <remarks>失敗した場合は、-1を返します。</remarks>
    Private Function M_GetStringByteSize(ByVal strDat As String) As Integer
        Dim nValue As Integer       '戻り値


        nValue = 0
        Try
            Dim aryUnicodeBytes As Byte()   'Unicodeに変換されたstrDatをバイト表現したもの 
            Dim aryShiftJISBytes As Byte()  'ShiftJIS文字のバイト表現

            'Unicodeに変換する
            aryUnicodeBytes = System.Text.Encoding.Unicode.GetBytes(strDat)

            Dim encShiftJIS As System.Text.Encoding     '文字のエンコーディング
            encShiftJIS = System.Text.Encoding.GetEncoding(932)
            'Shift-JISに変換する
            aryShiftJISBytes = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, encShiftJIS, aryUnicodeBytes)
            'バイト数を返す
            nValue = aryShiftJISBytes.Length

        Catch
            '例外発生
            '-1を返す
            nValue = -1
        Finally
        End Try

        Return nValue
    End Function

    ''' <summary>ディレクトリを含んだファイル名から拡張子を除いたファイル名を返します。</summary>
    ''' <param name="strFileName">ディレクトリを含んだファイル名</param>
    ''' <returns>ディレクトリを含んだファイル名から拡張子を除いたファイル名</returns>
    Private Function M_GetFileNameWithoutExtension(ByVal strFileName As String) As String
        Dim strValue As String
        strValue = ""
        Try
            Dim strDir As String
            Dim strFile As String

            'ディレクトリ部分の取り出し
            strDir = System.IO.Path.GetDirectoryName(strFileName)

            '拡張子を除いたファイル名の取り出し	
            strFile = System.IO.Path.GetFileNameWithoutExtension(strFileName)

            'ファイル名の連結
            strValue = System.IO.Path.Combine(strDir, strFile)
        Catch
            '例外発生
            '空文字を返す
            strValue = ""
        Finally
        End Try

        Return strValue
    End Function

    ''' <summary>ログ画面にメッセージを加えます。</summary>
    ''' <param name="strMsg">メッセージ</param>
    Public Sub M_ShowMessage(ByVal strMsg As String)
        ' WriteLog may run on worker threads; Invoke blocks until the window's thread has run
        ' M_ShowText.
        If Me.InvokeRequired Then
            Dim d As New M_ShowMessageInvoker(AddressOf M_ShowText)
            Me.Invoke(d, New Object() {strMsg})
        Else
            M_ShowText(strMsg)
        End If
    End Sub
    Private Delegate Sub M_ShowMessageInvoker(ByVal str As String)
    ' 指定されたcontrolに指定されたstrを代入する
    Private Sub M_ShowText(ByVal strMsg As String)
        Try
            ' When the box would overflow, old text is cut at a line boundary. With MaxLength 100,
            ' TextLength 95 and a 20-character message, the excess is 15; if the next LF at or
            ' after index 15 is at 30, characters 0 to 30 are removed. If no LF follows, IndexOf
            ' gives -1 and nothing is removed.
            If txtLog.TextLength + strMsg.Length > txtLog.MaxLength Then
                Dim i As Integer = txtLog.TextLength + strMsg.Length - txtLog.MaxLength
                i = txtLog.Text.IndexOf(ControlChars.Lf, i) + 1
                txtLog.Select(0, i)
                txtLog.SelectedText = ""
            End If
            ' The caret is moved to the end both before and after appending, so ScrollToCaret
            ' keeps the newest line visible.
            txtLog.SelectionStart = txtLog.TextLength
            txtLog.SelectionLength = 0
            txtLog.AppendText(strMsg)
            txtLog.SelectionStart = txtLog.TextLength
            txtLog.Focus()
            txtLog.ScrollToCaret()
        Catch
        Finally
        End Try
    End Sub


    Private Sub Log_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    Private Sub Log_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close and hiding the form keeps the instance and its text box alive, so
        ' later WriteLog calls can still display text and SetShow can reopen the window.
        e.Cancel = True
        Me.Visible = False
    End Sub

    Private Sub Log_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Minimized states are skipped; otherwise the text box follows the form size with fixed
        ' offsets.
        If Me.WindowState = FormWindowState.Normal Or Me.WindowState = FormWindowState.Maximized Then
            Me.txtLog.Width = Me.Width - 32
            Me.txtLog.Height = Me.Height - 51
        End If
    End Sub
End Class
