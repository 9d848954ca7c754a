Imports System.Configuration
Imports System.Reflection
Imports Microsoft.Win32

' The tests share one registry, one config file and one program folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the registry, the config file that OpenExeConfiguration opens and the program's folder
''' in a known state before each test, and opens Form1 as the program does.
''' </summary>
Public MustInherit Class TestEnvironment
    Protected Const cRegistryKeyPath As String = "Software\TorriTix\Clinic"
    Protected Const cUninstallKeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"

    Protected Sub New()
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\TorriTix", False)
        My.Computer.Registry.LocalMachine.DeleteSubKeyTree("Software\TorriTix", False)
        My.Computer.Registry.LocalMachine.DeleteSubKeyTree(cUninstallKeyPath, False)
        For Each lPackage As String In IO.Directory.GetFiles(Application.StartupPath, "*.msi")
            IO.File.Delete(lPackage)
        Next
        WriteConfig("Data Source=clinic", "", False)
    End Sub

    Protected Shared Function ReadConfig() As Configuration
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
    End Function

    Protected Shared Sub WriteConfig(ByVal pClinic As String, ByVal pBinaries As String, ByVal pAutomaticallySave As Boolean)
        Dim lConfig As New XElement("configuration",
            New XElement("connectionStrings",
                New XElement("add", New XAttribute("name", "ClinicConnectionString"), New XAttribute("connectionString", pClinic)),
                New XElement("add", New XAttribute("name", "BinariesConnectionString"), New XAttribute("connectionString", pBinaries))),
            New XElement("appSettings",
                New XElement("add", New XAttribute("key", "AutomaticallySave"), New XAttribute("value", CStr(pAutomaticallySave)))))
        lConfig.Save(ReadConfig().FilePath)
    End Sub

    Protected Shared Sub WriteRegistry(ByVal pRoot As RegistryKey, ByVal pName As String, ByVal pConnectionString As String, ByVal pVersion As Date)
        Dim lKey As RegistryKey = pRoot.CreateSubKey(cRegistryKeyPath)
        lKey.SetValue(pName, ConnectionHelper.EncryptConnectionString(pConnectionString))
        lKey.SetValue(pName & "Version", pVersion.ToString())
    End Sub

    Protected Shared Sub RegisterProduct(ByVal pProductCode As String, ByVal pDisplayName As String, ByVal pDisplayVersion As String)
        Dim lKey As RegistryKey = My.Computer.Registry.LocalMachine.CreateSubKey(cUninstallKeyPath & "\" & pProductCode)
        lKey.SetValue("DisplayName", pDisplayName)
        lKey.SetValue("DisplayVersion", pDisplayVersion)
        lKey.SetValue("UninstallString", "MsiExec.exe /I" & pProductCode)
        ' MsiExec.exe, another process, reads the registry from the disk.
        lKey.Flush()
    End Sub

    ''' <summary>Makes a package with msibuild beside the program, with these properties.</summary>
    Protected Shared Sub MakePackage(ByVal pFileName As String, ByVal pProductCode As String, ByVal pProductVersion As String)
        Dim lArguments As String = String.Format("""{0}"" -q ""CREATE TABLE `Property` (`Property` CHAR(72) NOT NULL, `Value` LONGCHAR NOT NULL PRIMARY KEY `Property`)""",
                                                 IO.Path.Combine(Application.StartupPath, pFileName))
        For Each lProperty As String() In {({"ProductCode", pProductCode}), ({"ProductName", "Clinic"}), ({"ProductVersion", pProductVersion})}
            lArguments &= String.Format(" -q ""INSERT INTO `Property` (`Property`, `Value`) VALUES ('{0}', '{1}')""", lProperty(0), lProperty(1))
        Next
        Using lProcess As Process = Process.Start(New ProcessStartInfo("msibuild", lArguments) With {.UseShellExecute = False})
            lProcess.WaitForExit()
            Assert.Equal(0, lProcess.ExitCode)
        End Using
    End Sub

    ''' <summary>Shows a new Form1, which runs Form1_Load.</summary>
    Protected Shared Function OpenForm() As Form1
        Dim lForm As New Form1()
        lForm.Show()
        Return lForm
    End Function

    ''' <summary>Runs a private method of the form, such as an event handler or what a confirmed Yes runs.</summary>
    Protected Shared Sub Run(ByVal pForm As Form1, ByVal pMethod As String, ByVal ParamArray pArguments As Object())
        GetType(Form1).GetMethod(pMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pForm, pArguments)
    End Sub

End Class
