' Stand-in for the Windows Installer automation object ("WindowsInstaller.Installer") and the
' database, view and record objects that it hands out, with the members that Clinic Setup Helper
' calls. The database work is done by libmsi.
Imports System.Runtime.InteropServices

<ProgId("WindowsInstaller.Installer")>
Public Class Installer

    ''' <summary>Opens a package's database; this stand-in opens every database read-only.</summary>
    Public Function OpenDatabase(ByVal DatabasePath As String, ByVal OpenMode As Object) As Database
        Dim lError As IntPtr
        Dim lHandle As IntPtr = LibMsi.libmsi_database_new(DatabasePath, LibMsi.cDatabaseReadOnly, Nothing, lError)
        LibMsi.Check(lError, lHandle <> IntPtr.Zero)
        Return New Database(lHandle)
    End Function

    Public Function CreateRecord(ByVal Count As Integer) As Record
        Return New Record(LibMsi.libmsi_record_new(CUInt(Count)))
    End Function

End Class

Public Class Database
    Private ReadOnly vHandle As IntPtr

    Friend Sub New(ByVal pHandle As IntPtr)
        vHandle = pHandle
    End Sub

    Public Function OpenView(ByVal Sql As String) As View
        Dim lError As IntPtr
        Dim lHandle As IntPtr = LibMsi.libmsi_query_new(vHandle, Sql, lError)
        LibMsi.Check(lError, lHandle <> IntPtr.Zero)
        Return New View(lHandle)
    End Function

End Class

Public Class View
    Private ReadOnly vHandle As IntPtr

    Friend Sub New(ByVal pHandle As IntPtr)
        vHandle = pHandle
    End Sub

    ''' <summary>Runs the query; Params holds the values of its "?" markers.</summary>
    Public Sub Execute(Optional ByVal Params As Record = Nothing)
        Dim lError As IntPtr
        Dim lSucceeded As Boolean = LibMsi.libmsi_query_execute(vHandle, If(Params Is Nothing, IntPtr.Zero, Params.Handle), lError)
        LibMsi.Check(lError, lSucceeded)
    End Sub

    ''' <summary>The next row, or Nothing after the last.</summary>
    Public Function Fetch() As Record
        Dim lError As IntPtr
        Dim lHandle As IntPtr = LibMsi.libmsi_query_fetch(vHandle, lError)
        If lHandle = IntPtr.Zero Then
            Return Nothing
        End If
        Return New Record(lHandle)
    End Function

    Public Sub Close()
        Dim lError As IntPtr
        LibMsi.libmsi_query_close(vHandle, lError)
    End Sub

End Class

Public Class Record
    Friend ReadOnly Handle As IntPtr

    Friend Sub New(ByVal pHandle As IntPtr)
        Handle = pHandle
    End Sub

    Public Property StringData(ByVal Field As Integer) As String
        Get
            Return LibMsi.TakeString(LibMsi.libmsi_record_get_string(Handle, CUInt(Field)))
        End Get
        Set(ByVal value As String)
            LibMsi.libmsi_record_set_string(Handle, CUInt(Field), value)
        End Set
    End Property

End Class
