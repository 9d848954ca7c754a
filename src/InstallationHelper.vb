Imports Microsoft.Win32
Public Class InstallationHelper
    ''' <summary>
    ''' Windows Installer registers each product as a subkey here, named by its product code,
    ''' holding the three values named below.
    ''' </summary>
    Private Const cUninstallKeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const cDisplayNameKey As String = "DisplayName"
    Private Const cDisplayVersionKey As String = "DisplayVersion"
    Private Const cUninstallStringKey As String = "UninstallString"
    ''' <summary>
    ''' The mode value that Windows Installer's OpenDatabase takes for read-only access, so the
    ''' package file is not changed.
    ''' </summary>
    Private Const cMsiOpenDatabaseModeReadOnly As Integer = 0

    Public Class ProgramInfo
        Public ProgramIsInstalled As Boolean = False
        Public DisplayVersion As String = String.Empty
        Public UninstallString As String = String.Empty
    End Class

    ''' <summary>
    ''' Looks for the installed product whose display name is pDisplayName among the entries
    ''' that Windows Installer keeps under HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall.
    ''' </summary>
    Public Shared Function IsApplictionInstalled(ByVal pDisplayName As String) As ProgramInfo
        ' The function's return variable starts as a not-installed ProgramInfo with empty strings,
        ' so a missing Uninstall key or no match returns that object and never Nothing.
        IsApplictionInstalled = New ProgramInfo
        Using lUninstallKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(cUninstallKeyPath, False)
            If lUninstallKey Is Nothing Then
                Exit Function
            End If
            ' The first subkey whose DisplayName matches wins, and a later entry with the same
            ' name is never looked at.
            For Each lProductKeyName As String In lUninstallKey.GetSubKeyNames()
                Using lProductKey As RegistryKey = lUninstallKey.OpenSubKey(lProductKeyName, False)
                    ' The whole name must be equal, so looking for "Clinic" does not match
                    ' "TorriTix Clinic".
                    If lProductKey IsNot Nothing AndAlso CStr(lProductKey.GetValue(cDisplayNameKey)) = pDisplayName Then
                        IsApplictionInstalled.ProgramIsInstalled = True
                        ' A matching entry that lacks these values gives empty strings, not
                        ' Nothing.
                        IsApplictionInstalled.DisplayVersion = CStr(lProductKey.GetValue(cDisplayVersionKey, String.Empty))
                        IsApplictionInstalled.UninstallString = CStr(lProductKey.GetValue(cUninstallStringKey, String.Empty))
                        Exit Function
                    End If
                End Using
            Next
        End Using
    End Function

    ''' <summary>
    ''' Reads the ProductVersion property of the package through the Windows Installer
    ''' automation object.
    ''' </summary>
    Public Shared Function GetMsiVersion(ByVal pMsiPath As String) As String
        ' This is a late-bound COM object created by its ProgID, so every call on it and on what
        ' it returns is resolved at run time.
        Dim lInstaller As Object = CreateObject("WindowsInstaller.Installer")
        Dim lDatabase As Object = lInstaller.OpenDatabase(pMsiPath, cMsiOpenDatabaseModeReadOnly)
        ' The ? marker takes its value from field 1 of the record passed to Execute.
        Dim lView As Object = lDatabase.OpenView("SELECT `Value` FROM `Property` WHERE `Property` = ?")
        Dim lParameters As Object = lInstaller.CreateRecord(1)
        lParameters.StringData(1) = "ProductVersion"
        lView.Execute(lParameters)
        Dim lRecord As Object = lView.Fetch()
        ' A package with no ProductVersion row gives an empty string.
        GetMsiVersion = String.Empty
        If lRecord IsNot Nothing Then
            GetMsiVersion = CStr(lRecord.StringData(1))
        End If
        lView.Close()
    End Function

    ''' <summary>
    ''' Uninstalls the product whose display name is pDisplayName with MsiExec.exe /x and its
    ''' product code, and waits for it. Returns True when MsiExec.exe ended with 0.
    ''' </summary>
    Public Shared Function UninstallProgram(ByVal pDisplayName As String) As Boolean
        ' When the product is not installed, the function returns False before any process starts.
        Dim lProgramInfo As ProgramInfo = IsApplictionInstalled(pDisplayName)
        If Not lProgramInfo.ProgramIsInstalled Then
            Return False
        End If
        ' Everything from the first "{" on is passed, so "MsiExec.exe /I{1111…}" becomes
        ' "/x{1111…}". A string without "{" makes IndexOf give -1, and Substring then throws.
        Dim lStartInfo As New ProcessStartInfo("MsiExec.exe", "/x" & lProgramInfo.UninstallString.Substring(lProgramInfo.UninstallString.IndexOf("{"c)))
        lStartInfo.UseShellExecute = False
        Using lProcess As Process = Process.Start(lStartInfo)
            ' This blocks the caller until the uninstall ends, because ExitCode can only be read
            ' after the process has exited.
            lProcess.WaitForExit()
            Return lProcess.ExitCode = 0
        End Using
    End Function

End Class
