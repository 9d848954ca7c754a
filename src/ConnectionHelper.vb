Imports Microsoft.Win32
''' <summary>
''' Keeps the clinic and binaries connection strings in the registry under one subkey, encrypted
''' with the MelrevoRijndael algorithm of Encryption. Reads may take the value from either the
''' current-user or the local-machine hive. Saves write only to the current-user hive, together with
''' a time stamp that the reader uses to decide which hive wins.
''' </summary>
Public Class ConnectionHelper
    Private Const cRegistryKeyPath As String = "Software\TorriTix\Clinic"
    Private Const cClinicConnectionStringKey As String = "ClinicConnectionString"
    ''' <summary>
    ''' Each connection value has a companion version value holding the save time as text, and the
    ''' two names are always passed together to LoadConnectionStringFromCurrentUserOrLocalMachine.
    ''' </summary>
    Private Const cClinicConnectionStringVersionKey As String = "ClinicConnectionStringVersion"
    Private Const cBinariesConnectionStringKey As String = "BinariesConnectionString"
    Private Const cBinariesConnectionStringVersionKey As String = "BinariesConnectionStringVersion"

    ''' <summary>
    ''' Returns an empty string when neither subkey exists or neither hive holds the value. A stored
    ''' value that fails to decrypt comes back unchanged through DecryptConnectionString, and
    ''' registry errors raised by the lookup happen outside the Try and reach the caller.
    ''' </summary>
    Public Shared Function GetClinicConnectionString() As String
        Dim connection As String = LoadConnectionStringFromCurrentUserOrLocalMachine(cClinicConnectionStringKey, cClinicConnectionStringVersionKey)
        GetClinicConnectionString = String.Empty
        Try
            If connection IsNot Nothing Then
                GetClinicConnectionString = DecryptConnectionString(connection)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetClinicConnectionString, using the binaries value and version names.
    ''' </summary>
    Public Shared Function LoadBinariesConnectionString() As String
        Dim connection As String = LoadConnectionStringFromCurrentUserOrLocalMachine(cBinariesConnectionStringKey, cBinariesConnectionStringVersionKey)
        LoadBinariesConnectionString = String.Empty
        Try
            If connection IsNot Nothing Then
                LoadBinariesConnectionString = DecryptConnectionString(connection)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' When only one hive holds the value, that hive's value is returned. When both hold it, the
    ''' hive with the later version stamp wins. Nothing is returned when neither hive holds the
    ''' value but at least one subkey exists, and String.Empty is returned only when both subkeys
    ''' are absent.
    ''' </summary>
    Public Shared Function LoadConnectionStringFromCurrentUserOrLocalMachine(ByVal pConnectionValueKey As String, ByVal pVersionValueKey As String) As String
        ' OpenSubKey returns Nothing for an absent subkey, and the local-machine subkey is opened
        ' with ExecuteKey rights, which are enough to read values.
        Using lCurrentUserRegSubKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(cRegistryKeyPath, False), _
                lLocalMachineRegistrySubKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(cRegistryKeyPath, RegistryKeyPermissionCheck.Default, Security.AccessControl.RegistryRights.ExecuteKey)

            If lCurrentUserRegSubKey Is Nothing OrElse lCurrentUserRegSubKey.GetValue(pConnectionValueKey) Is Nothing Then
                If lLocalMachineRegistrySubKey IsNot Nothing Then
                    Return CStr(lLocalMachineRegistrySubKey.GetValue(pConnectionValueKey))
                End If
            End If
            If lCurrentUserRegSubKey IsNot Nothing Then
                If lLocalMachineRegistrySubKey Is Nothing OrElse lLocalMachineRegistrySubKey.GetValue(pConnectionValueKey) Is Nothing Then
                    Return CStr(lCurrentUserRegSubKey.GetValue(pConnectionValueKey))
                End If
            End If
            If lCurrentUserRegSubKey Is Nothing AndAlso lLocalMachineRegistrySubKey Is Nothing Then
                Return String.Empty
            End If

            ' Reaching this point means both subkeys exist and both hold the connection value, so
            ' these GetValue calls never run on a missing key. The version text comes from
            ' Date.Now.ToString() in the save methods.
            Dim currentUserVersion As Date = Parser.TryParseDate(CStr(lCurrentUserRegSubKey.GetValue(pVersionValueKey)), Nothing)
            Dim LocalMachineVersion As Date = Parser.TryParseDate(CStr(lLocalMachineRegistrySubKey.GetValue(pVersionValueKey)), Nothing)
            ' The comparison is strict, so equal stamps favour the current-user value.
            If LocalMachineVersion > currentUserVersion Then
                Return CStr(lLocalMachineRegistrySubKey.GetValue(pConnectionValueKey))
            Else
                Return CStr(lCurrentUserRegSubKey.GetValue(pConnectionValueKey))
            End If
        End Using
    End Function

    ''' <summary>
    ''' Any exception from decryption, such as input that is not base64 or has bad padding, is
    ''' swallowed and the input is returned as-is, so a value stored without encryption still reads
    ''' back.
    ''' </summary>
    Public Shared Function DecryptConnectionString(ByVal pConnectionString As String) As String
        DecryptConnectionString = pConnectionString
        Try
            DecryptConnectionString = Encryption.Decrypt(pConnectionString, Encryption.Algorithm.MelrevoRijndael)
        Catch
        End Try
    End Function


    Public Shared Sub SaveClinicConnectionString(ByVal pConnectionString As String, Optional ByVal pIsEncrypted As Boolean = False)
        SaveClinicConnectionStringWithoutUsingIt(pConnectionString, pIsEncrypted)
    End Sub

    ''' <summary>
    ''' When pIsEncrypted is True, pConnectionString is stored as given; otherwise it is encrypted
    ''' first. CreateSubKey opens or creates the subkey for writing, and the fresh version stamp
    ''' lets this value win over a local-machine value with an older stamp on the next read.
    ''' </summary>
    Public Shared Sub SaveClinicConnectionStringWithoutUsingIt(ByVal pConnectionString As String, Optional ByVal pIsEncrypted As Boolean = False)
        Dim connectionString As String = pConnectionString
        If Not pIsEncrypted Then
            connectionString = EncryptConnectionString(pConnectionString)
        End If
        Dim User = My.Computer.Registry.CurrentUser.CreateSubKey(cRegistryKeyPath)
        User.SetValue(cClinicConnectionStringKey, connectionString, RegistryValueKind.String)
        User.SetValue(cClinicConnectionStringVersionKey, Date.Now.ToString(), RegistryValueKind.String)
        User.Close()
    End Sub

    ''' <summary>
    ''' Mirrors DecryptConnectionString: if encryption throws, the plain text is returned and stored
    ''' unencrypted, which the reading side then passes through unchanged.
    ''' </summary>
    Public Shared Function EncryptConnectionString(ByVal pConnectionString As String) As String
        EncryptConnectionString = pConnectionString
        Try
            EncryptConnectionString = Encryption.Encrypt(pConnectionString, Encryption.Algorithm.MelrevoRijndael)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Binaries counterpart of SaveClinicConnectionStringWithoutUsingIt, writing the binaries value
    ''' and version names in the current-user hive.
    ''' </summary>
    Public Shared Sub SaveBinariesConnectionStringWithoutUsingIt(ByVal pConnectionString As String, Optional ByVal pIsEncrypted As Boolean = False)
        Dim connectionString As String = pConnectionString
        If Not pIsEncrypted Then
            connectionString = EncryptConnectionString(pConnectionString)
        End If
        Dim User = My.Computer.Registry.CurrentUser.CreateSubKey(cRegistryKeyPath)
        User.SetValue(cBinariesConnectionStringKey, connectionString, RegistryValueKind.String)
        User.SetValue(cBinariesConnectionStringVersionKey, Date.Now.ToString(), RegistryValueKind.String)
        User.Close()
    End Sub

End Class
