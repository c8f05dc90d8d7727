''' <summary>
''' Maps drive C to the root filesystem. Sizes are integer divisions of byte counts, for example KB
''' is bytes \ 1024. The missing drive Q gives Nothing, ROOT_ERROR and an empty name. The second
''' test exercises raw imports: a named mutex, ZeroMemory, GetShortPathName, Sleep and GetTickCount.
''' </summary>
Public Class KernelTests

    <Fact>
    Public Sub DescribesDrivesAndDisks()
        Dim space As Kernel32.FreeDiskSpace = Kernel32.GetFreeDiskSpace("C")
        Assert.Equal(New IO.DriveInfo("/").TotalSize, space.TotalUserSpaceB)
        Assert.Equal(space.TotalUserSpaceB \ 1024, space.TotalUserSpaceKB)
        Assert.Equal(space.UserSpaceFreeB \ 1024 \ 1024, space.UserSpaceFreeMB)
        Assert.Equal(space.TotalFreeSpaceB \ 1024 \ 1024 \ 1024, space.TotalFreeSpaceGB)
        Assert.Equal(Kernel32.DriveTypes.Fixed, Kernel32.GetDriveType("C:\"))
        ' The drive name must equal the last path segment of the device mounted at "/"; Last picks
        ' the final matching line, which is the mount in effect.
        Dim root As String = IO.File.ReadAllLines("/proc/mounts").Select(Function(l) l.Split(" "c)).Last(Function(f) f(1) = "/")(0)
        Assert.Equal(root.Substring(root.LastIndexOf("/"c) + 1), Kernel32.GetDriveName("C:\"))
        Assert.Equal(If(Environment.GetEnvironmentVariable("WINDIR"), "C:\Windows"), Kernel32.GetWindowsDirectory())

        Assert.Null(Kernel32.GetFreeDiskSpace("Q"))
        Assert.Equal(Kernel32.DriveTypes.ROOT_ERROR, Kernel32.GetDriveType("Q:\"))
        Assert.Equal("", Kernel32.GetDriveName("Q:\"))
    End Sub

    <Fact>
    Public Sub HelpsTheProcess()
        ' The process id makes the mutex name unique to this run.
        Dim name As String = "VellaZaTests" & Diagnostics.Process.GetCurrentProcess.Id
        Assert.NotEqual(IntPtr.Zero, Kernel32.UnsafeNativeMethods.CreateMutex(0, 1, name))
        Assert.NotEqual(183, Marshal.GetLastWin32Error)
        ' A second create with the same name must leave 183 as the last error, where the first
        ' must not.
        Kernel32.UnsafeNativeMethods.CreateMutex(0, 1, name)
        Assert.Equal(183, Marshal.GetLastWin32Error)

        Dim secret As String = "secret"
        ' The test expects the string itself to read as six NUL characters afterwards.
        Kernel32.UnsafeNativeMethods.ZeroMemory(secret, secret.Length)
        Assert.Equal(New String(ChrW(0), 6), secret)

        Dim longPath As String = "/tmp/a long path", shortPath As String = Space(260)
        ' The 260-space buffer receives the result, and the returned length cuts it back to the
        ' path, which here is unchanged.
        Dim length As Integer = Kernel32.UnsafeNativeMethods.GetShortPathName(longPath, shortPath, 260)
        Assert.Equal(longPath, shortPath.Substring(0, length))

        Dim start As Integer = Kernel32.UnsafeNativeMethods.GetTickCount
        Kernel32.UnsafeNativeMethods.Sleep(200)
        ' The 200 to 2000 ms range allows for scheduling delay after the 200 ms sleep.
        Assert.InRange(Kernel32.UnsafeNativeMethods.GetTickCount - start, 200, 2000)
    End Sub

End Class
