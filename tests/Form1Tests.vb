''' <summary>
''' Drives Form1 by showing it and calling its private handlers by name, against the registry,
''' config file and program folder that TestEnvironment resets before each test. Registry strings
''' are written encrypted under both CurrentUser and LocalMachine, and for each name the one with
''' the later Version date must show: machine clinic (1 February) beats user clinic (1 January), and
''' user binaries (1 March) beats machine binaries (1 February). Detection tests register products
''' under the Uninstall key or build .msi packages beside the program, and two packages leave the
''' button disabled. Uninstalling runs MsiExec.exe, so a later detection finds nothing.
''' </summary>
Public Class Form1Tests
    Inherits TestEnvironment

    <Fact>
    Public Sub StartShowsStoredStringsAndDisablesSavingWhenOneIsEmpty()
        Using lForm As Form1 = OpenForm()
            Assert.Equal("Clinic Setup Helper", lForm.Text)
            Assert.Equal("Data Source=clinic", lForm.TextBoxStoredClinicConnectionString.Text)
            Assert.Equal("", lForm.TextBoxStoredBinariesConnectionString.Text)
            Assert.False(lForm.ButtonSaveStoredToRegistry.Enabled)
            Assert.False(lForm.CheckBoxAutomaticallySave.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RegistryStringsComeFromTheNewerVersionDecrypted()
        Using lForm As Form1 = OpenForm()
            Assert.Equal("Not Found", lForm.TextBoxRegistryClinicConnectionString.Text)
            Assert.Equal("Not Found", lForm.TextBoxRegistryBinariesConnectionString.Text)
            Assert.False(lForm.ButtonSaveRegistryToStored.Enabled)

            WriteRegistry(My.Computer.Registry.CurrentUser, "ClinicConnectionString", "user clinic", New Date(2026, 1, 1, 10, 0, 0))
            WriteRegistry(My.Computer.Registry.LocalMachine, "ClinicConnectionString", "machine clinic", New Date(2026, 2, 1, 10, 0, 0))
            WriteRegistry(My.Computer.Registry.CurrentUser, "BinariesConnectionString", "user binaries", New Date(2026, 3, 1, 10, 0, 0))
            WriteRegistry(My.Computer.Registry.LocalMachine, "BinariesConnectionString", "machine binaries", New Date(2026, 2, 1, 10, 0, 0))
            Run(lForm, "LinkLabelRefresh_LinkClicked", lForm.LinkLabelRefresh, Nothing)

            Assert.Equal("machine clinic", lForm.TextBoxRegistryClinicConnectionString.Text)
            Assert.Equal("user binaries", lForm.TextBoxRegistryBinariesConnectionString.Text)
            Assert.True(lForm.ButtonSaveRegistryToStored.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveStoredToRegistryWritesBothStringsWithTheirVersions()
        WriteConfig("Data Source=clinic", "Data Source=binaries", False)
        Using lForm As Form1 = OpenForm()
            Run(lForm, "SaveStoredToRegistry")

            Dim lKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(cRegistryKeyPath)
            Assert.Equal("Data Source=clinic", lKey.GetValue("ClinicConnectionString"))
            Assert.Equal("Data Source=binaries", lKey.GetValue("BinariesConnectionString"))
            Assert.NotEqual(Date.MinValue, Parser.TryParseDate(CStr(lKey.GetValue("ClinicConnectionStringVersion")), Date.MinValue))
            Assert.NotEqual(Date.MinValue, Parser.TryParseDate(CStr(lKey.GetValue("BinariesConnectionStringVersion")), Date.MinValue))
            Assert.Equal("Data Source=clinic", lForm.TextBoxRegistryClinicConnectionString.Text)
            Assert.Equal("Data Source=binaries", lForm.TextBoxRegistryBinariesConnectionString.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveRegistryToStoredWritesTheConfigFileAndShowsIt()
        WriteRegistry(My.Computer.Registry.CurrentUser, "ClinicConnectionString", "registry clinic", Date.Now)
        WriteRegistry(My.Computer.Registry.CurrentUser, "BinariesConnectionString", "registry binaries", Date.Now)
        Using lForm As Form1 = OpenForm()
            Run(lForm, "SaveRegistryToStored")

            Dim lConfig As System.Configuration.Configuration = ReadConfig()
            Assert.Equal("registry clinic", lConfig.ConnectionStrings.ConnectionStrings("ClinicConnectionString").ConnectionString)
            Assert.Equal("registry binaries", lConfig.ConnectionStrings.ConnectionStrings("BinariesConnectionString").ConnectionString)
            Assert.Equal("registry clinic", lForm.TextBoxStoredClinicConnectionString.Text)
            Assert.Equal("registry binaries", lForm.TextBoxStoredBinariesConnectionString.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticallySaveHidesManualButtonsAndIsRestoredAtStart()
        Using lForm As Form1 = OpenForm()
            lForm.CheckBoxAutomaticallySave.Checked = True
            Assert.False(lForm.ButtonEditClinicCon.Visible)
            Assert.False(lForm.ButtonEditBinCon.Visible)
            Assert.False(lForm.ButtonSaveRegistryToStored.Visible)
            Assert.False(lForm.ButtonSaveStoredToRegistry.Visible)
            Assert.Equal("True", ReadConfig().AppSettings.Settings("AutomaticallySave").Value)
        End Using
        Using lForm As Form1 = OpenForm()
            Assert.True(lForm.CheckBoxAutomaticallySave.Checked)
            Assert.False(lForm.ButtonSaveStoredToRegistry.Visible)

            ' A config file without the setting gets it back when the box is changed.
            IO.File.WriteAllText(ReadConfig().FilePath, "<configuration />")
            lForm.CheckBoxAutomaticallySave.Checked = False
            Assert.Equal("False", ReadConfig().AppSettings.Settings("AutomaticallySave").Value)
        End Using
    End Sub

    <Fact>
    Public Sub DetectionShowsTheInstalledClinic()
        Using lForm As Form1 = OpenForm()
            Assert.Equal("Clinic not installed. Installation not found. ", lForm.LabelUnistalInstallInfo.Text)
            Assert.Equal("Install Clinic", lForm.ButtonUnistallInstall.Text)
            Assert.False(lForm.ButtonUnistallInstall.Enabled)

            RegisterProduct("{11111111-2222-3333-4444-555555555555}", "TorriTix Clinic", "1.0.0")
            Run(lForm, "DetectinstalledClinicAndInstallationFile")
            Assert.Equal("Unistall version: 1.0.0. Installation not found. ", lForm.LabelUnistalInstallInfo.Text)

            RegisterProduct("{22222222-2222-3333-4444-555555555555}", "Clinic", "1.2.3")
            Run(lForm, "DetectinstalledClinicAndInstallationFile")
            Assert.Equal("Unistall version: 1.2.3. Installation not found. ", lForm.LabelUnistalInstallInfo.Text)
            Assert.Equal("Uninstall And Install Clinic ", lForm.ButtonUnistallInstall.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DetectionReadsTheVersionOfTheOnePackageBesideTheProgram()
        MakePackage("Clinic-2.1.0.msi", "{33333333-2222-3333-4444-555555555555}", "2.1.0")
        Using lForm As Form1 = OpenForm()
            Assert.Equal("Clinic not installed. Install: Clinic-2.1.0.msi, version: 2.1.0. ", lForm.LabelUnistalInstallInfo.Text)
            Assert.True(lForm.ButtonUnistallInstall.Enabled)

            MakePackage("Clinic-2.2.0.msi", "{44444444-2222-3333-4444-555555555555}", "2.2.0")
            Run(lForm, "DetectinstalledClinicAndInstallationFile")
            Assert.Equal("Clinic not installed. Found more than one installation. ", lForm.LabelUnistalInstallInfo.Text)
            Assert.False(lForm.ButtonUnistallInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UninstallationRemovesTheProductThroughMsiExec()
        RegisterProduct("{55555555-2222-3333-4444-555555555555}", "Clinic", "1.2.3")
        Using lForm As Form1 = OpenForm()
            Run(lForm, "StartUninstallation")
            Run(lForm, "DetectinstalledClinicAndInstallationFile")
            Assert.Equal("Clinic not installed. Installation not found. ", lForm.LabelUnistalInstallInfo.Text)
        End Using
    End Sub

End Class
