' Stand-in for Windows Installer: the calls into Debian's libmsi (package libmsi0) that read
' a package's database.
Imports System.Runtime.InteropServices

Friend Class LibMsi
    Private Const cLibMsi As String = "libmsi.so.0"
    Private Const cLibGLib As String = "libglib-2.0.so.0"
    Friend Const cDatabaseReadOnly As UInteger = 1

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_database_new(ByVal path As String, ByVal flags As UInteger, ByVal persist As String, ByRef err As IntPtr) As IntPtr
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_query_new(ByVal database As IntPtr, ByVal query As String, ByRef err As IntPtr) As IntPtr
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_query_execute(ByVal query As IntPtr, ByVal record As IntPtr, ByRef err As IntPtr) As Boolean
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_query_fetch(ByVal query As IntPtr, ByRef err As IntPtr) As IntPtr
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_query_close(ByVal query As IntPtr, ByRef err As IntPtr) As Boolean
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_record_new(ByVal count As UInteger) As IntPtr
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_record_set_string(ByVal record As IntPtr, ByVal field As UInteger, ByVal value As String) As Boolean
    End Function

    <DllImport(cLibMsi)>
    Friend Shared Function libmsi_record_get_string(ByVal record As IntPtr, ByVal field As UInteger) As IntPtr
    End Function

    <DllImport(cLibGLib)>
    Private Shared Sub g_free(ByVal memory As IntPtr)
    End Sub

    ''' <summary>Turns a newly allocated UTF-8 string of the library into text and frees it.</summary>
    Friend Shared Function TakeString(ByVal pText As IntPtr) As String
        If pText = IntPtr.Zero Then
            Return String.Empty
        End If
        Dim lLength As Integer = 0
        While Marshal.ReadByte(pText, lLength) <> 0
            lLength += 1
        End While
        Dim lBytes(lLength - 1) As Byte
        Marshal.Copy(pText, lBytes, 0, lLength)
        g_free(pText)
        Return Text.Encoding.UTF8.GetString(lBytes)
    End Function

    ''' <summary>Throws the library's error, a GError whose message follows its domain and code.</summary>
    Friend Shared Sub Check(ByVal pError As IntPtr, ByVal pSucceeded As Boolean)
        ' Every failure here becomes an InvalidOperationException that carries the GError message,
        ' whereas the Windows Installer automation object reports its failures as COM errors.
        If pError <> IntPtr.Zero Then
            Throw New InvalidOperationException(Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(pError, 8)))
        End If
        If Not pSucceeded Then
            Throw New InvalidOperationException("The Windows Installer database call failed.")
        End If
    End Sub
End Class
