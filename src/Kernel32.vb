Imports System.Runtime.InteropServices

Public Class Kernel32

    Public Class UnsafeNativeMethods

        ''' <summary>
        ''' Zeroes out an area of memory pointed to a by a string
        ''' </summary>
        ''' <param name="Destination">The string to be zeroed out</param>
        ''' <param name="Length">The length of the string</param>
        ''' <remarks></remarks>
        <DllImport("kernel32.dll", EntryPoint:="RtlZeroMemory", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
        Public Shared Sub ZeroMemory(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef Destination As String, ByVal Length As Integer) : End Sub


        ''' <summary>
        ''' Returns the short path form of a long Path.
        ''' </summary>
        ''' <remarks>The GetShortPathName function copies the short path form of a specified existing file or directory to a buffer. By setting nBufferLength in conjunction with the error return value, this function can be used to retrieve the length of the short path name in one call, and then the path itself in a second call.</remarks>
        <DllImport("kernel32.dll", EntryPoint:="GetShortPathName", SetLastError:=True, CharSet:=CharSet.Auto)> _
        Public Shared Function GetShortPathName(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszLongPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
        End Function


        ''' <summary>
        ''' The CreateMutex function creates or opens a named or unnamed mutex object.
        ''' </summary>
        ''' <param name="lpMutexAttributes">A pointer to a SECURITY_ATTRIBUTES structure that specifies a security descriptor for the Mutex Object. If attributes is null, the Mutex Object gets a default security descriptor. The ACLs in the default security descriptor for a mutex grant full control to the Local System Account and Administrators, and the creator owner.</param>
        ''' <param name="bInitialOwner">Setting bInitialOwner to TRUE will attempt to give initial ownership of the Mutex Object to the calling thread. Otherwise, the calling thread does not gain ownership of the mutex.</param>
        ''' <param name="lpName">Points to a null-terminated string specifying the name of the mutex object. The name is limited to MAX_PATH characters. Name comparison is case sensitive. If lpName matches the name of an existing named Mutex Object, the bInitialOwner parameter is ignored.</param>
        ''' <returns>if the call succeeds, the return value is a handle to the mutex object. If lpName matches that of an existing Mutex Object, the actual Mutex handle is returned. To determine whether an existing Mutex Object is opened, call GetLastError; a return value of ERROR_ALREADY_EXISTS indicates that the Mutex Object already exists.</returns>
        ''' <remarks>The calling thread uses a handle of the created mutex when it calls one of the Wait Functions functions to gain ownership of the mutex object.</remarks>
        <DllImport("kernel32.dll", EntryPoint:="CreateMutexA", SetLastError:=True, CharSet:=CharSet.Ansi)> _
        Public Shared Function CreateMutex(ByVal lpMutexAttributes As IntPtr, ByVal bInitialOwner As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpName As String) As IntPtr
        End Function


        ''' <summary>
        ''' Suspends execution of the current thread until the end of the noted timeout interval.
        ''' </summary>
        ''' <param name="dwMilliseconds">Specifies the time interval, in milliseconds, for which execution is to be suspended. 0 will return immediately - calling this function with dwMilliseconds set to 0 enables a thread to relinquish the remainder of its time slice to any other thread of equal priority that is ready to run. If there are no other threads of equal, or higher, priority ready to run, the function returns immediately and the thread continues execution. </param>
        ''' <remarks>This function causes a thread to relinquish the remainder of its time slice and become unrunnable for at least the specified length of time. A runnable thread is made a current thread (stops waiting) at the end of the specified time-out interval. </remarks>
        <DllImport("KERNEL32")> _
        Public Shared Sub Sleep(ByVal dwMilliseconds As Integer) : End Sub


        ''' <summary>
        ''' The GetTickCount function retrieves the number of milliseconds that have elapsed since Windows was started.
        ''' </summary>
        ''' <returns>Number of milliseconds.</returns>
        ''' <remarks>The resolution of the GetTickCount function is limited to the resolution of the system timer, which is typically in the range of 10 milliseconds to 16 milliseconds.</remarks>
        <DllImport("KERNEL32")> _
        Public Shared Function GetTickCount() As Integer : End Function

        <DllImport("kernel32", EntryPoint:="GetWindowsDirectoryA", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Public Shared Function GetWindowsDirectory(ByVal lpBuffer() As Byte, ByVal nSize As Integer) As Integer

        End Function

        <DllImport("KERNEL32")> _
        Public Shared Function GetDriveType(ByVal driveLetter As String) As Integer : End Function
        <DllImport("KERNEL32")> _
        Public Shared Function GetVolumeInformation( _
        ByVal strPathName As String, _
        ByVal strVolumeNameBuffer As System.Text.StringBuilder, _
        ByVal lngVolumeNameSize As Integer, _
        ByVal lngVolumeSerialNumber As IntPtr, _
        ByVal lngMaximumComponentLength As IntPtr, _
        ByVal lngFileSystemFlags As IntPtr, _
        ByVal strFileSystemNameBuffer As System.Text.StringBuilder, _
        ByVal lngFileSystemNameSize As Integer) _
        As Integer
        End Function
        <DllImport("KERNEL32")> _
        Public Shared Function GetDiskFreeSpaceEx(ByVal Path As String, _
                                                  ByRef bytesAvail As Long, _
                                                  ByRef bytesOnDisk As Long, _
                                                  ByRef freeBytesOnDisk As Long) As Boolean

        End Function


    End Class


    Public Class FreeDiskSpace
        Public DriveLetter As String
        Public UserSpaceFreeB As Long
        Public TotalUserSpaceB As Long
        Public TotalFreeSpaceB As Long

        Public UserSpaceFreeKB As Long
        Public TotalUserSpaceKB As Long
        Public TotalFreeSpaceKB As Long

        Public UserSpaceFreeMB As Long
        Public TotalUserSpaceMB As Long
        Public TotalFreeSpaceMB As Long

        Public UserSpaceFreeGB As Long
        Public TotalUserSpaceGB As Long
        Public TotalFreeSpaceGB As Long
    End Class
    Public Enum DriveTypes As Integer
        Unknown = 0

        ROOT_ERROR = 1

        Removable = 2
        Fixed = 3
        Remote = 4
        CDDVD = 5
        RAM = 6
    End Enum

    Public Shared Function GetDriveName(ByVal Drive As String) As String
        Dim ReturnedData As Long
        Dim VolumenName As New System.Text.StringBuilder(256)
        Dim VolNameSize As Long = 256
        Dim VolSerialNumber As Long = Nothing
        Dim MaxComponentLength As Long = Nothing
        Dim FileSystemFlags As Long = Nothing
        Dim FileSystemName As New System.Text.StringBuilder(256)
        Dim FileSystemNameSize As Long = 256

        ReturnedData = UnsafeNativeMethods.GetVolumeInformation(Drive, VolumenName, VolNameSize, VolSerialNumber, MaxComponentLength, FileSystemFlags, FileSystemName, FileSystemNameSize)
        If ReturnedData <> 0 Then
            Return VolumenName.ToString
        Else
            Return ""
        End If
    End Function
    Public Shared Function GetFreeDiskSpace(ByVal Drive As String) As FreeDiskSpace
        Dim returnclass As FreeDiskSpace = New FreeDiskSpace
        If Drive.EndsWith(":\") = False Then
            Drive &= If(Drive.EndsWith(":"), "\", ":\")
        End If

        Dim freeuserB As Long
        Dim totalb As Long
        Dim totalfreeb As Long
        If (UnsafeNativeMethods.GetDiskFreeSpaceEx(Drive, freeuserB, totalb, totalfreeb)) Then
            returnclass.DriveLetter = Drive
            returnclass.UserSpaceFreeB = freeuserB
            returnclass.TotalUserSpaceB = totalb
            returnclass.TotalFreeSpaceB = totalfreeb

            returnclass.UserSpaceFreeKB = freeuserB \ 1024
            returnclass.TotalUserSpaceKB = totalb \ 1024
            returnclass.TotalFreeSpaceKB = totalfreeb \ 1024

            returnclass.UserSpaceFreeMB = freeuserB \ 1024 \ 1024
            returnclass.TotalUserSpaceMB = totalb \ 1024 \ 1024
            returnclass.TotalFreeSpaceMB = totalfreeb \ 1024 \ 1024

            returnclass.UserSpaceFreeGB = freeuserB \ 1024 \ 1024 \ 1024
            returnclass.TotalUserSpaceGB = totalb \ 1024 \ 1024 \ 1024
            returnclass.TotalFreeSpaceGB = totalfreeb \ 1024 \ 1024 \ 1024

            Return returnclass

        Else
            Return Nothing
        End If

    End Function

    Public Shared Function GetWindowsDirectory() As String
        Dim buf(512) As Byte
        Dim nbWinDir As Integer = UnsafeNativeMethods.GetWindowsDirectory(buf, buf.Length)
        If nbWinDir > 0 Then
            Return System.Text.Encoding.ASCII.GetString(buf).Substring(0, nbWinDir)
        End If
        Return ""
    End Function


    Public Shared Function GetDriveType(ByVal DriveLetter As String) As DriveTypes
        Return UnsafeNativeMethods.GetDriveType(DriveLetter)
    End Function


End Class
