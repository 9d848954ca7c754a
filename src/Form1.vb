' Shows two pairs of connection strings side by side and lets the user copy either pair onto the
' other or edit one entry through a dialog. One pair comes from ConnectionHelper and fills the
' Registry boxes; the other comes from the executable's config file and fills the Stored boxes. On
' load, LoadData fills both pairs and sets which buttons are enabled, then
' DetectinstalledClinicAndInstallationFile looks for an installed program and for .msi files
' beside the executable. The install button relies on the fields that detection sets: it
' uninstalls the detected program, runs the single .msi found, optionally copies the stored pair
' through ConnectionHelper, and then detects again. Most actions end by calling LoadData, so the
' text boxes show what was just saved.
Imports System.Configuration
Imports ClinicSetupHelper.InstallationHelper

Public Class Form1
    ''' <summary>
    ''' Full path of the last .msi file seen during detection; it is run only while exactly one was
    ''' found.
    ''' </summary>
    Private vMSI As String
    ''' <summary>
    ''' Count of .msi files from the latest detection; only a count of 1 enables the install button.
    ''' </summary>
    Private vMSICount As Integer
    ''' <summary>
    ''' Result of the installed-program lookup; StartUninstallation parses its UninstallString.
    ''' </summary>
    Private vProgramInfo As ProgramInfo
    ''' <summary>
    ''' Set by detection; tells the install button whether to uninstall before installing.
    ''' </summary>
    Private vClinicDetected As Boolean = False

    ''' <summary>
    ''' Connection data is loaded before detection, so the auto-save check box already holds its
    ''' stored state before the install button can be used.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadData()
        DetectinstalledClinicAndInstallationFile()
    End Sub

    Private Sub LoadData()
        Try
            Dim s As String
            Dim sBinaries As String

            ' An empty result counts as missing and is shown as "Not Found", which the button
            ' checks below compare against.
            s = ConnectionHelper.GetClinicConnectionString
            If s = String.Empty Then
                TextBoxRegistryClinicConnectionString.Text = "Not Found"
            Else
                TextBoxRegistryClinicConnectionString.Text = s
            End If

            sBinaries = ConnectionHelper. _
                                LoadBinariesConnectionString()
            If sBinaries = String.Empty Then
                TextBoxRegistryBinariesConnectionString.Text = "Not Found"
            Else
                TextBoxRegistryBinariesConnectionString.Text = sBinaries
            End If

            ' Copying Registry to Stored is only allowed when both Registry values were found.
            If TextBoxRegistryBinariesConnectionString.Text = "Not Found" Or _
                    TextBoxRegistryClinicConnectionString.Text = "Not Found" Then
                ButtonSaveRegistryToStored.Enabled = False
            Else
                ButtonSaveRegistryToStored.Enabled = True
            End If

            Dim cs As ConnectionStringSettings

            Dim config As System.Configuration.Configuration
            ' ConfigurationUserLevel.None opens the config file that belongs to the executable,
            ' not a per-user file.
            config = System.Configuration.ConfigurationManager. _
            OpenExeConfiguration(System.Configuration.ConfigurationUserLevel. _
                None)

            ' The indexer returns Nothing when no entry has this name, which is shown as "Not
            ' Found".
            cs = config.ConnectionStrings. _
                ConnectionStrings("ClinicConnectionString")
            If Not cs Is Nothing Then
                TextBoxStoredClinicConnectionString.Text = cs. _
                    ConnectionString
            Else
                TextBoxStoredClinicConnectionString.Text = "Not Found"
            End If

            cs = config.ConnectionStrings. _
                ConnectionStrings("BinariesConnectionString")
            If Not cs Is Nothing Then
                TextBoxStoredBinariesConnectionString.Text = cs. _
                    ConnectionString
            Else
                TextBoxStoredBinariesConnectionString.Text = "Not Found"
            End If
            ' Unlike the Registry check, empty stored values also block copying to the Registry
            ' and the auto-save option.
            If TextBoxStoredClinicConnectionString.Text = "Not Found" Or _
                    TextBoxStoredBinariesConnectionString.Text = "Not Found" Or _
                TextBoxStoredClinicConnectionString.Text = "" Or _
                    TextBoxStoredBinariesConnectionString.Text = "" Then
                ButtonSaveStoredToRegistry.Enabled = False
                ' Changing Checked raises CheckedChanged, which writes the new value back to the
                ' config file and shows the edit and copy buttons again.
                CheckBoxAutomaticallySave.Checked = False
                CheckBoxAutomaticallySave.Enabled = False
            Else
                ButtonSaveStoredToRegistry.Enabled = True
                CheckBoxAutomaticallySave.Enabled = True
            End If

            ' This runs after the block above, so the stored setting decides Checked even when the
            ' check box was just disabled. A missing key makes Settings(...) Nothing and throws
            ' here. Text other than True or False makes Boolean.Parse throw. Either way the Catch
            ' shows the error.
            CheckBoxAutomaticallySave.Checked = Boolean.Parse( _
                config.AppSettings.Settings("AutomaticallySave").Value)
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the Stored text box values to ConnectionHelper, then reloads so the Registry boxes
    ''' show what it now returns.
    ''' </summary>
    Private Sub SaveStoredToRegistry()
        Try
            ConnectionHelper.SaveClinicConnectionString( _
                TextBoxStoredClinicConnectionString.Text, True)
            ConnectionHelper. _
                SaveBinariesConnectionStringWithoutUsingIt( _
                    TextBoxStoredBinariesConnectionString.Text, True)
            LoadData()
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Registry text box values into the config file. A missing entry makes the indexer
    ''' return Nothing, and the assignment throws into the Catch.
    ''' </summary>
    Private Sub SaveRegistryToStored()
        Try
            Dim config As System.Configuration.Configuration
            config = System.Configuration.ConfigurationManager. _
            OpenExeConfiguration(System.Configuration.ConfigurationUserLevel. _
                None)

            config.ConnectionStrings.ConnectionStrings( _
                "ClinicConnectionString").ConnectionString = _
                TextBoxRegistryClinicConnectionString.Text

            config.ConnectionStrings.ConnectionStrings( _
            "BinariesConnectionString").ConnectionString = _
                TextBoxRegistryBinariesConnectionString.Text

            ' Passing True as the second argument forces every section to be written, not just the
            ' changed one.
            config.Save(ConfigurationSaveMode.Modified, True)
            ' ConfigurationManager caches sections; the refresh lets it see the saved values.
            ' LoadData opens the config file anew, so it shows them either way.
            System.Configuration.ConfigurationManager. _
                RefreshSection("connectionStrings")
            LoadData()
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ButtonSaveRegistryToStored_Click(sender As Object, e As EventArgs) Handles ButtonSaveRegistryToStored.Click
        Dim s As String
        Dim Result As DialogResult


        ' With example values A and B, the prompt reads the question, a blank line, "Clinic
        ' Connection:", a new line, A, "Binaris Connection:", a new line, B, a blank line, and "to
        ' config file?".
        s = String.Format("Are you sure you want to save {0}{1}" &
                          "Clinic Connection:{2}{3}Binaris Connection:" &
                          "{4}{5}{6}to config file?",
            vbNewLine, vbNewLine, TextBoxRegistryClinicConnectionString.Text,
                                                vbNewLine,
            TextBoxRegistryBinariesConnectionString.Text, vbNewLine, vbNewLine)

        Result = MessageBox.Show(s, "Save", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Any answer other than Yes leaves both stores unchanged.
        If Result = Windows.Forms.DialogResult.Yes Then
            SaveRegistryToStored()

        End If
    End Sub

    Private Sub ButtonSaveStoredToRegistry_Click(sender As Object, e As EventArgs) Handles ButtonSaveStoredToRegistry.Click
        Dim s As String
        Dim Result As DialogResult


        s = String.Format("Are you sure you want to save {0}{1}Clinic " &
                          "Connection:{2}{3}Binaris Connection:{4}{5}" &
                          "{6}to registry?",
            vbNewLine, vbNewLine, TextBoxStoredClinicConnectionString.Text,
            vbNewLine, TextBoxStoredBinariesConnectionString.Text, vbNewLine,
                                                vbNewLine)

        Result = MessageBox.Show(s, "Save", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Result = Windows.Forms.DialogResult.Yes Then
            SaveStoredToRegistry()
        End If
    End Sub


    ''' <summary>
    ''' Starts the .msi path itself rather than an installer executable, then blocks the UI thread
    ''' until that process ends. Dispose is skipped if Start or WaitForExit throws.
    ''' </summary>
    Private Sub Startinstallation()
        Dim process As Process
        Try
            Cursor = Cursors.WaitCursor
            LabelUnistalInstallInfo.Text = "Installing ..."

            process = New Process
            process.StartInfo.FileName = vMSI
            process.Start()
            process.WaitForExit()
            process.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                               MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds LabelUnistalInstallInfo from two independent parts, each in its own Try, so a failed
    ''' program lookup still lets the .msi search run.
    ''' </summary>
    Private Sub DetectinstalledClinicAndInstallationFile()
        LabelUnistalInstallInfo.Text = ""
        Try

            ' If no program is installed under the first name, the second name is tried;
            ' vProgramInfo keeps whichever result came last.
            vProgramInfo = IsApplictionInstalled("Clinic")

            If (vProgramInfo.ProgramIsInstalled = False) Then
                vProgramInfo = IsApplictionInstalled("TorriTix Clinic")
            End If

            If (vProgramInfo.ProgramIsInstalled = False) Then
                LabelUnistalInstallInfo.Text += "Clinic not installed. "
                ButtonUnistallInstall.Text = "Install Clinic"
                vClinicDetected = False
            Else
                ' The label is cleared at the top and then appended to, so the .msi part below
                ' follows this text.
                LabelUnistalInstallInfo.Text += "Unistall version: " & _
                    vProgramInfo.DisplayVersion & ". "
                ButtonUnistallInstall.Text = "Uninstall And Install Clinic "
                vClinicDetected = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
        Try
            ' Only the count is reset; vMSI keeps the path from an earlier run, but the button
            ' stays disabled unless the count is 1.
            vMSICount = 0
            Dim file As IO.FileInfo = Nothing
            Dim s As String
            Dim MSIFileFound As String = ""
            ' GetFiles without a search option lists only the top level of the startup folder, not
            ' subfolders.
            For Each s In IO.Directory. _
             GetFiles(Application.StartupPath)
                file = New IO.FileInfo(s)
                ' ToUpper makes the extension test ignore case, so "setup.Msi" also counts.
                If file.Extension.ToUpper = ".MSI" Then
                    vMSI = file.FullName
                    MSIFileFound = file.Name
                    vMSICount += 1
                End If
            Next s

            ' With two or more files, vMSI would be whichever came last, so the button is disabled
            ' rather than choosing one.
            Select Case vMSICount
                Case 0
                    LabelUnistalInstallInfo.Text += "Installation not found. "
                    ButtonUnistallInstall.Enabled = False
                Case 1
                    LabelUnistalInstallInfo.Text += "Install: " &
                                      MSIFileFound & ", version: " &
                                      GetMsiVersion(vMSI) & ". "
                    ButtonUnistallInstall.Enabled = True
                Case Else
                    LabelUnistalInstallInfo.Text += _
                        "Found more than one installation. "
                    ButtonUnistallInstall.Enabled = False
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Boolean outcome of UninstallProgram for the name "Clinic" in a message box.
    ''' </summary>
    Private Sub UninstallClinic()
        Try
            Cursor = Cursors.WaitCursor
            LabelUnistalInstallInfo.Text = "Uninstalling ..."
            If UninstallProgram("Clinic") Then
                MessageBox.Show("Application is unistalled.")
            Else
                MessageBox.Show("Deinstalation fail.")

            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds an uninstall command from the detected UninstallString and waits for it to finish.
    ''' </summary>
    Private Sub StartUninstallation()
        Try
            Dim vInsString As String
            Cursor = Cursors.WaitCursor
            LabelUnistalInstallInfo.Text = "Uninstalling ..."

            Dim process As New Process()

            vInsString = "/x{" &
                         vProgramInfo.UninstallString.Split(
                                 "/".ToCharArray)(1).Split("I{".ToCharArray)(2)


            ' The executable is everything before the first "/", without the space before it.
            ' With UseShellExecute False this must name a file that can be started directly.
            process.StartInfo.FileName = vProgramInfo.UninstallString.Split(
                                       "/".ToCharArray)(0).Trim()
            ' Uses only the product code, not anything after it in UninstallString.
            process.StartInfo.Arguments = vInsString
            process.StartInfo.UseShellExecute = False

            ' Blocks until the uninstaller exits, so installation starts only after it is done.
            process.Start()
            process.WaitForExit()
            process.Dispose()

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK,
                                                               MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Steps run in order: uninstall if detected, install, optional copy of stored strings, then
    ''' fresh detection so the label and button match the new state. Each step catches its own
    ''' errors, so a failure does not stop the steps after it.
    ''' </summary>
    Private Sub ButtonUnistall_Click(sender As Object, e As EventArgs) Handles ButtonUnistallInstall.Click
        If vClinicDetected = True Then
            StartUninstallation()
        End If
        Startinstallation()

        If CheckBoxAutomaticallySave.Checked Then
            SaveStoredToRegistry()
        End If
        DetectinstalledClinicAndInstallationFile()
    End Sub

    ''' <summary>
    ''' Creates the Data Links component and an ADO Connection by ProgID, with late binding through
    ''' reflection. It loads the given string into the connection and lets PromptEdit edit it in
    ''' place. It returns the edited string only when the dialog returns True, and returns Nothing
    ''' on cancel or error.
    ''' </summary>
    Private Function ShowConnectionStringDialog(ByVal owner As IWin32Window, ByVal connectionString As String) As String

        Try
            ' Passing True makes a ProgID that is not registered throw instead of returning
            ' Nothing, which routes to the Catch.
            Dim dcmType As Type = Type.GetTypeFromProgID("DataLinks", True)
            Dim cnnType As Type = Type.GetTypeFromProgID("ADODB.Connection", True)

            Dim dcm As Object = Activator.CreateInstance(dcmType)
            Dim cnn As Object = Activator.CreateInstance(cnnType)

            ' Initialize connection object with specified ADO connection 
            ' string
            cnnType.InvokeMember("ConnectionString",
                Reflection.BindingFlags.SetProperty Or
                Reflection.BindingFlags.Public, Nothing, cnn,
                New Object() {connectionString})

            ' The dialog changes the connection object directly, so its ConnectionString is read
            ' back afterwards rather than taken from the result.
            Dim result As Object = dcmType.InvokeMember("PromptEdit",
                Reflection.BindingFlags.InvokeMethod Or
                Reflection.BindingFlags.Public, Nothing, dcm,
                New Object() {cnn})
            ' The result is checked for Nothing before CBool, because CBool of Nothing would be
            ' False and give no error.
            If Not result Is Nothing AndAlso CBool(result) Then
                Return TryCast(cnnType.InvokeMember("ConnectionString",
                    Reflection.BindingFlags.GetProperty Or
                    Reflection.BindingFlags.Public, Nothing, cnn, Nothing), _
                    String)
            End If
            Return Nothing

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK,
                                                                   MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The dialog starts from an SQLOLEDB template with blank catalog and source. The Provider part
    ''' is stripped before saving, so the config holds a string without it.
    ''' </summary>
    Private Sub ButtonEditClinicCon_Click(sender As Object, e As EventArgs) Handles ButtonEditClinicCon.Click
        Try
            Dim s As String
            s = ShowConnectionStringDialog(Me, _
                "Provider=SQLOLEDB.1;Integrated Security=SSPI;" &
                                          "Persist Security Info=False;" &
                                          "Initial Catalog=;Data Source=")

            ' Nothing or an empty string means the user cancelled or the dialog failed, so nothing
            ' is written.
            If Not String.IsNullOrEmpty(s) Then
                ' Only this exact text is removed; a different provider chosen in the dialog stays
                ' in the string.
                s = s.Replace("Provider=SQLOLEDB.1;", String.Empty)

                Dim config As System.Configuration.Configuration =
                    System.Configuration.ConfigurationManager.
                        OpenExeConfiguration(System.Configuration.
                            ConfigurationUserLevel.None)

                config.ConnectionStrings.ConnectionStrings(
                    "ClinicConnectionString").ConnectionString = s

                config.Save(ConfigurationSaveMode.Modified, True)
                System.Configuration.ConfigurationManager.
                    RefreshSection("connectionStrings")
                LoadData()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK,
                                                                   MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the Clinic edit, but it writes the BinariesConnectionString entry.
    ''' </summary>
    Private Sub ButtonEditBinCon_Click(sender As Object, e As EventArgs) Handles ButtonEditBinCon.Click
        Try
            Dim s As String
            s = ShowConnectionStringDialog(Me, _
                "Provider=SQLOLEDB.1;Integrated Security=SSPI;" &
                                           "Persist Security Info=False;" &
                                           "Initial Catalog=;Data Source=")

            If Not String.IsNullOrEmpty(s) Then
                s = s.Replace("Provider=SQLOLEDB.1;", String.Empty)
                Dim config As System.Configuration.Configuration =
                    System.Configuration.ConfigurationManager.
                        OpenExeConfiguration(System.Configuration.
                        ConfigurationUserLevel.None)

                config.ConnectionStrings.ConnectionStrings(
                 "BinariesConnectionString").ConnectionString = s

                config.Save(ConfigurationSaveMode.Modified, True)
                System.Configuration.ConfigurationManager.
                    RefreshSection("connectionStrings")
                LoadData()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK,
                                                                   MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub ButtonInstall_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Reloads both pairs so outside changes to either store become visible.
    ''' </summary>
    Private Sub LinkLabelRefresh_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelRefresh.LinkClicked
        LoadData()
    End Sub

    ''' <summary>
    ''' Also runs when LoadData sets Checked, so loading can write the setting back. While auto-save
    ''' is on, the edit and copy buttons are hidden, because installation then copies the stored
    ''' pair itself.
    ''' </summary>
    Private Sub CheckBoxAutomaticallySave_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutomaticallySave.CheckedChanged
        If CheckBoxAutomaticallySave.Checked = True Then
            ButtonEditClinicCon.Visible = False
            ButtonEditBinCon.Visible = False
            ButtonSaveRegistryToStored.Visible = False
            ButtonSaveStoredToRegistry.Visible = False
        Else
            ButtonEditClinicCon.Visible = True
            ButtonEditBinCon.Visible = True
            ButtonSaveRegistryToStored.Visible = True
            ButtonSaveStoredToRegistry.Visible = True
        End If



        Try
            Dim config As System.Configuration.Configuration =
                System.Configuration.ConfigurationManager.
                    OpenExeConfiguration(
                        System.Configuration.ConfigurationUserLevel.None)

            ' Adds the key the first time, so the Boolean.Parse read in LoadData finds it on later
            ' loads.
            If config.AppSettings.Settings("AutomaticallySave") Is Nothing Then
                ' CStr of a Boolean gives "True" or "False", text that Boolean.Parse in LoadData
                ' reads back.
                config.AppSettings.Settings.Add(
                    "AutomaticallySave", CStr(CheckBoxAutomaticallySave.Checked))
            Else
                config.AppSettings.Settings(
                    "AutomaticallySave").Value = CStr(CheckBoxAutomaticallySave.Checked)
            End If

            ' The setting is saved right away, so it survives a restart without any other save
            ' action.
            config.Save(ConfigurationSaveMode.Modified, True)
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception", MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
        End Try
    End Sub
End Class
