' Stand-in for Windows Installer's MsiExec.exe: "/i package.msi" registers the package's product
' as installed, where Windows Installer keeps it, and "/x{ProductCode}" removes it again. Nothing
' is copied or run.
Imports Microsoft.Win32

Module Program
    Private Const cUninstallKeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const cSuccess As Integer = 0
    Private Const cUnknownProduct As Integer = 1605
    Private Const cPackageOpenFailed As Integer = 1619
    Private Const cPackageInvalid As Integer = 1620
    Private Const cInvalidCommandLine As Integer = 1639

    ''' <summary>Takes "/i package.msi" or "/x{ProductCode}"; the value may also follow as its own argument.</summary>
    Function Main(ByVal pArguments As String()) As Integer
        If pArguments.Length = 0 OrElse pArguments(0).Length < 2 OrElse Not pArguments(0).StartsWith("/") Then
            Return cInvalidCommandLine
        End If
        Dim lValue As String = pArguments(0).Substring(2)
        If lValue = "" AndAlso pArguments.Length > 1 Then
            lValue = pArguments(1)
        End If
        ' Only the option letter of the first argument is read, and /x takes only a product code.
        ' Other options such as /qn give 1639 here, and "/x package.msi" gives 1605, whereas the
        ' real MsiExec.exe accepts both.
        Select Case Char.ToLowerInvariant(pArguments(0)(1))
            Case "i"c : Return Install(lValue)
            Case "x"c : Return Uninstall(lValue)
            Case Else : Return cInvalidCommandLine
        End Select
    End Function

    Private Function Install(ByVal pPackage As String) As Integer
        Dim lProductCode, lProductName, lProductVersion As String
        Try
            Dim lDatabase As Database = New Installer().OpenDatabase(IO.Path.GetFullPath(pPackage), 0)
            lProductCode = ReadProperty(lDatabase, "ProductCode")
            lProductName = ReadProperty(lDatabase, "ProductName")
            lProductVersion = ReadProperty(lDatabase, "ProductVersion")
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return cPackageOpenFailed
        End Try
        If lProductCode = "" Then
            Return cPackageInvalid
        End If
        Using lProductKey As RegistryKey = Registry.LocalMachine.CreateSubKey(cUninstallKeyPath & "\" & lProductCode)
            lProductKey.SetValue("DisplayName", lProductName)
            lProductKey.SetValue("DisplayVersion", lProductVersion)
            lProductKey.SetValue("UninstallString", "MsiExec.exe /I" & lProductCode)
        End Using
        Return cSuccess
    End Function

    Private Function Uninstall(ByVal pProductCode As String) As Integer
        Using lUninstallKey As RegistryKey = Registry.LocalMachine.OpenSubKey(cUninstallKeyPath, True)
            If pProductCode = "" OrElse lUninstallKey Is Nothing OrElse lUninstallKey.OpenSubKey(pProductCode) Is Nothing Then
                Return cUnknownProduct
            End If
            lUninstallKey.DeleteSubKeyTree(pProductCode)
        End Using
        Return cSuccess
    End Function

    Private Function ReadProperty(ByVal pDatabase As Database, ByVal pName As String) As String
        Dim lView As View = pDatabase.OpenView("SELECT `Value` FROM `Property` WHERE `Property` = ?")
        Dim lParameters As Record = New Installer().CreateRecord(1)
        lParameters.StringData(1) = pName
        lView.Execute(lParameters)
        Dim lRecord As Record = lView.Fetch()
        lView.Close()
        Return If(lRecord Is Nothing, String.Empty, lRecord.StringData(1))
    End Function

End Module
