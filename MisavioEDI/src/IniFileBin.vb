Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

Public Class IniFileBin
    ' **************************************************************************************************************************************************************
    '
    ' Function Name   :
    '   WriteBinIniFile
    '
    ' Description     :
    '   Equivalent in Visual Basic to API(WritePrivateProfileString)
    '
    ' Parameters:
    '   Input:   
    '       strSectionName  - Section to write within the INI file (A.K.A.-Application Name)
    '       strKeyName      - Key Name of entry to write within the INI file (or, Entry Name)
    '                         If a key name is not specified or found, a new key name is created and written
    '                         this new key is written at the end of the Section
    '       strString       - Key value to be written to the INT file. (or the NEW value assigned to the key)
    '       strFileName     - Full Path/Filename of the INI file
    '   Output:
    '       Nothing
    '   Return:
    '       0               - OK
    '       Other Values    - Not OK
    '
    ' **************************************************************************************************************************************************************
    Public Shared Function WriteBinIniFile(strSectionName As String, _
                                           strKeyName As String, _
                                           strString As String, _
                                           strFileName As String) As Integer
        Dim nReturnCode As Integer = 0
        Dim nIndex As Integer = 0
        Dim strValue As String = ""
        Dim strData As String = ""
        Dim nSectionFound As Object = 0     ' 1 once the section's header is found
        Dim nDone As Object = 0             ' 1 once the entry is handled
        Dim strNewData As String = ""

        On Error Resume Next

        ' READ DATA FROM BINARY INI FILE (AN EXISTING FILE THAT CAN'T BE READ IS NOT OVERWRITTEN)
        If GetFromBinIniFileToString(strData, strFileName) <> 0 And File.Exists(strFileName) Then
            Return 1
        End If

        ' Split the Binary Data if exists or Null
        Dim arrstrLines As String() = Nothing
        arrstrLines = strData.Split(vbCrLf)

        ' PARSE DATA AND ASSIGN VALUE TO VARIABLE
        For nIndex = 0 To UBound(arrstrLines)
            strValue = arrstrLines(nIndex)
            strValue = strValue.Trim(vbCrLf)
            strValue = strValue.Trim(vbLf)

            If nDone = 0 Then ' ONLY IF WE NOT REPLACED THE ENTRY THEN WE CONTINUE WITH THE WORK.
                If Not String.IsNullOrEmpty(strValue) Then
                    If Not (strValue.Replace(" ", "") = "" And strValue(0) = ";" And strValue(0) = "#" And strValue(0) = "=") Then ' Ignore Comments 
                        If strValue(0) = "[" And strValue(strValue.Length - 1) = "]" Then
                            If strSectionName = strValue.Substring(1, strValue.Length - 2) Then
                                nSectionFound = 1
                            ElseIf nSectionFound <> 0 And nDone = 0 Then
                                strNewData = strNewData & vbCrLf & strKeyName & "=" & strString
                                nDone = 1
                            End If
                        Else
                            If nSectionFound <> 0 Then
                                If strValue.IndexOf("=") > 0 Then
                                    If strKeyName = strValue.Substring(0, strValue.IndexOf("=")) Then
                                        strValue = strValue.Substring(0, strValue.IndexOf("=") + 1) & strString
                                        nDone = 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            strNewData = strNewData & IIf(nIndex = 0, "", vbCrLf) & strValue
        Next nIndex

        ' NOW WE WRITE THE FILE
        If nDone = 0 Then  'WE STILL NOT HAVE THE SECTION AND THE RECORD TO INSERT. IT WILL APPEND AT THE FINAL OF FILE
            If nSectionFound = 0 Then
                strNewData = strNewData & IIf(String.IsNullOrEmpty(strNewData), "", vbCrLf) & "[" & strSectionName & "]"
            End If
            strNewData = strNewData & vbCrLf & strKeyName & "=" & strString
        End If

        nReturnCode = PutToIniFileBinFromString(strNewData, strFileName)

        Return (nReturnCode)
    End Function

    ' **************************************************************************************************************************************************************
    '
    ' Function Name   : 
    '   ReadBinIniFile
    '
    ' Description     :
    '   Equivalent in Visual Basic to API(GetPrivateProfileString)
    '
    ' Parameters:
    '   Input:   
    '       strSectionName  - Section to return within the INI file (A.K.A.-Application Name)
    '       strKeyName      - Key Name of entry to return within the INI file (or, Entry Name)
    '       strDefault      - Default return value (normally NULL) 
    '       sbReturnedString - Buffer that receives the value found.
    '       nSize           - Not used.
    '       strFileName     - Full Path/Filename of the INI file
    '   Output:
    '       sbReturnedString - Holds the value of the key, or strDefault if the key was not found.
    '   Return:
    '       0               - OK
    '       Other Values    - Not OK
    '
    ' **************************************************************************************************************************************************************
    Public Shared Function ReadBinIniFile(strSectionName As String, _
                                          strKeyName As String, _
                                          strDefault As String, _
                                          sbReturnedString As StringBuilder, _
                                          nSize As Integer, _
                                          strFileName As String) As Integer
        Dim nReturnCode As Integer = 0
        Dim nIndex As Integer = 0
        Dim strValue As String = ""
        Dim strData As String = ""
        Dim nSectionFound As Object = 0     ' 1 once the section's header is found
        Dim nDone As Object = 0             ' 1 once the entry is handled

        On Error Resume Next

        ' READ DATA FROM BINARY INI FILE
        GetFromBinIniFileToString(strData, strFileName)

        ' Split the Binary Data if exists or Null
        Dim arrstrLines As String() = Nothing
        arrstrLines = strData.Split(vbCrLf)

        ' PARSE DATA AND ASSIGN VALUE TO VARIABLE
        For nIndex = 0 To UBound(arrstrLines)
            strValue = arrstrLines(nIndex)
            strValue = strValue.Trim(vbCrLf)
            strValue = strValue.Trim(vbLf)

            If Not String.IsNullOrEmpty(strValue) Then
                If Not (strValue.Replace(" ", "") = "" And strValue(0) = ";" And strValue(0) = "#" And strValue(0) = "=") Then ' Ignore Comments 
                    If strValue(0) = "[" And strValue(strValue.Length - 1) = "]" Then
                        If strSectionName = strValue.Substring(1, strValue.Length - 2) Then
                            nSectionFound = 1
                        ElseIf nSectionFound <> 0 And nDone = 0 Then
                            nDone = 1
                            Exit For
                        End If
                    Else
                        If nSectionFound <> 0 Then
                            If strValue.IndexOf("=") > 0 Then
                                If strKeyName = strValue.Substring(0, strValue.IndexOf("=")) Then
                                    strDefault = strValue.Substring(strValue.IndexOf("=") + 1)
                                    nDone = 1
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next nIndex

        ' RETURN STRING BACK
        sbReturnedString.Remove(0, sbReturnedString.Length)
        sbReturnedString.Append(strDefault)

        Return (nReturnCode)
    End Function

#Region "Environmental Variables - GENERAL FUNCTIONS"

    Public Shared Function GetFromBinIniFileToString(ByRef strData As String, ByVal strPath As String) As Integer
        Dim nReturnCode As Integer = 0
        Dim fs As FileStream = Nothing
        Dim strDataDepured As String = ""
        Dim obj As Object = Nothing

        Try
            fs = New FileStream(strPath, FileMode.Open, FileAccess.Read)
            Dim bf As New BinaryFormatter
            bf.Binder = New StringOnlyBinder()
            obj = bf.Deserialize(fs)
            If Not obj Is Nothing Then
                strDataDepured = CStr(obj)
                strData = DecryptString(strDataDepured, "INI_FILE_KEY_PLACEHOLDER")
            End If
        Catch
            strData = ""
            nReturnCode = 1
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try

        Return nReturnCode
    End Function

    Public Shared Function PutToIniFileBinFromString(ByVal strData As Object, ByVal strPath As String) As Integer
        Dim nReturnCode As Integer = 0
        Dim strDataEncrypted As String = ""
        Dim fs As FileStream = Nothing

        Try
            strDataEncrypted = EncryptString(strData, "INI_FILE_KEY_PLACEHOLDER")
            fs = New FileStream(strPath, FileMode.Create, FileAccess.Write)
            Dim bf As New BinaryFormatter
            bf.Serialize(fs, strDataEncrypted)
        Catch
            strData = ""
            nReturnCode = 1
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try

        Return nReturnCode
    End Function

    Public Shared Function EncryptString(ByVal str As String, ByVal key As String) As String
        Dim inputByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        Dim byteKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        Dim outputByteArray As Byte()
        Dim cs As CryptoStream
        Dim ms As New MemoryStream
        ' Create the Provider and the Transform
        Dim des As New DESCryptoServiceProvider
        des.Key = ResizeBytesArray(byteKey, des.Key.Length)
        des.IV = ResizeBytesArray(byteKey, des.IV.Length)
        Dim desEncrypt As ICryptoTransform = des.CreateEncryptor()
        cs = New CryptoStream(ms, desEncrypt, CryptoStreamMode.Write)
        ' Use the Transform to encrypt
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        ' Return an encrypted string
        outputByteArray = ms.ToArray()
        cs.Close()
        ms.Close()
        Return Convert.ToBase64String(outputByteArray)
    End Function

    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
        Dim inputByteArray As Byte()
        Dim byteKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        Dim outputString As String
        Dim cs As CryptoStream
        ' Create the Provider and the Transform
        Dim des As New DESCryptoServiceProvider
        des.Key = ResizeBytesArray(byteKey, des.Key.Length)
        des.IV = ResizeBytesArray(byteKey, des.IV.Length)
        ' Disk to memory
        inputByteArray = Convert.FromBase64String(str)
        Dim ms As New MemoryStream(inputByteArray)
        Dim desDecrypt As ICryptoTransform = des.CreateDecryptor()
        cs = New CryptoStream(ms, desDecrypt, CryptoStreamMode.Read)
        ' Disk from memory
        Dim sr As New StreamReader(cs, System.Text.Encoding.UTF8)
        outputString = sr.ReadToEnd()
        sr.Close()
        cs.Close()
        ms.Close()
        Return outputString
    End Function

    Private Shared Function ResizeBytesArray(ByVal Bytes() As Byte, ByVal NewSize As Integer) As Byte()
        Dim newBytes(NewSize - 1) As [Byte]
        Dim I As Integer

        ' Copy the bytes [From the Key or Init. Vector]
        If Bytes.Length <= NewSize Then
            ' If the Length of the Key or Init. Vector are smaller than
            ' the required Key or Init. Vector, Iterate through the
            ' Bytes and assign them to the byte array
            For I = 0 To Bytes.Length - 1
                newBytes(I) = Bytes(I)
            Next
        Else
            ' If the Length of the Key or Init. Vector are longer than
            ' the required Key or Init. Vector, Iterate through all of 
            ' the bytes and XOR the extra bytes with the Byte Array
            Dim J As Integer
            J = 0
            For I = 0 To Bytes.Length - 1
                newBytes(J) = newBytes(J) Xor Bytes(I)
                J += 1
                If J >= newBytes.Length Then J = 0
            Next
        End If

        Return newBytes

    End Function

    ' The settings file holds a single serialized string; any other type is refused.
    Private NotInheritable Class StringOnlyBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Throw New SerializationException("Unexpected type in settings file: " & typeName)
        End Function
    End Class

#End Region

End Class
