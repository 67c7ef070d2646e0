Imports System.IO
Imports Xunit

''' <summary>
''' The updater's jobs through MainModuel, with appP and serverPath set as MainFrm_Shown sets them,
''' in a temporary application folder and against an update server on 127.0.0.1; a failed download
''' through upgrade.exe itself, in a folder of its own.
''' </summary>
Public Class UpgradeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test has its own folder and its own
    ''' server.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "upgrade-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Field initializers run before the constructor body, so server.Url is already known when
    ''' server.xml is written.
    ''' </summary>
    Private ReadOnly server As New LoopbackServer(AddressOf updateServer)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "xml"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        ' server.xml sends every updater download to the loopback server.
        File.WriteAllText(Path.Combine(dir, "xml", "server.xml"), "<server>" & server.Url & "</server>")
        ' appP is set before loadServerPath so that the server path is read from this temporary
        ' folder.
        appP = dir
        loadServerPath()
    End Sub

    ''' <summary>
    ''' The server version is 1.1. The file list names a.txt at the application root and b.txt under
    ''' doc/. Every other target gets 404, including the listed files themselves.
    ''' </summary>
    Private Function updateServer(ByVal target As String) As String
        Select Case target
            Case "/reg_aszisztens/version.xml"
                Return "<version><major>1</major><minor>1</minor></version>"
            Case "/reg_aszisztens/upgrade.xml"
                Return "<upgrade><file><name>a.txt</name><path></path></file><file><name>b.txt</name><path>doc/</path></file></upgrade>"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Under folder "xml" this is the local version; under "tmp" it is the downloaded server
    ''' version, as the comparison test uses it.
    ''' </summary>
    Private Sub writeVersion(ByVal folder As String, ByVal major As Integer, ByVal minor As Integer)
        File.WriteAllText(Path.Combine(dir, folder, "version.xml"), "<version><major>" & major & "</major><minor>" & minor & "</minor></version>")
    End Sub

    <Fact>
    Public Sub VersionCheck_NewerServerVersionComparesHigher()
        ' No local version.xml exists yet, so localVer is the 1.0 default and the downloaded 1.1
        ' must compare higher.
        loadLocalVer()
        downloadServerVer()
        loadServerVer()
        Assert.True(serverVer > localVer)
    End Sub

    <Fact>
    Public Sub VersionCheck_ComparesMajorThenMinorAsNumbers()
        ' 1.10 follows 1.9, and 2.0 follows 1.10, whatever the culture's decimal separator
        For Each v As Integer() In {New Integer() {1, 9, 1, 10}, New Integer() {1, 10, 2, 0}}
            ' Each array is local major, minor, then server major, minor. For example, 1.9 against
            ' 1.10 must come out higher for 1.10, although the decimal 1.10 is less than 1.9.
            writeVersion("xml", v(0), v(1))
            writeVersion("tmp", v(2), v(3))
            loadLocalVer()
            loadServerVer()
            Assert.True(serverVer > localVer, String.Join(".", v))
        Next
    End Sub

    <Fact>
    Public Sub UpdateInstall_PlacesFilesUnderTheirPathsAndKeepsTheOldOnes()
        ' An existing a.txt with old content lets the test check that it is kept as a.txt.old.
        File.WriteAllText(Path.Combine(dir, "a.txt"), "régi")
        writeVersion("xml", 1, 0)
        downloadServerVer()
        downloadFileList()
        loadFileList()
        Assert.True(fileProc)
        ' The server does not serve the listed files, so their downloaded copies are written into
        ' tmp by hand.
        File.WriteAllText(Path.Combine(dir, "tmp", "a.txt"), "új a")
        File.WriteAllText(Path.Combine(dir, "tmp", "b.txt"), "új b")

        ' copyFiles runs before versionCopy, so the new version.xml replaces the old one only
        ' after the files are in place.
        copyFiles()
        versionCopy()

        Assert.True(fileProc)
        Assert.Equal("új a", File.ReadAllText(Path.Combine(dir, "a.txt")))
        Assert.Equal("régi", File.ReadAllText(Path.Combine(dir, "a.txt.old")))
        Assert.Equal("új b", File.ReadAllText(Path.Combine(dir, "doc", "b.txt")))
        Assert.Contains("<minor>1</minor>", File.ReadAllText(Path.Combine(dir, "xml", "version.xml")))
        Assert.Contains("<minor>0</minor>", File.ReadAllText(Path.Combine(dir, "xml", "version.xml.old")))
    End Sub

    <Fact>
    Public Sub UpdateInstall_FailedDownloadInstallsNothingAndStartsTheProgram()
        ' upgrade.exe itself in an application folder of its own; the server has neither listed
        ' file, and each of its dialogs is answered with Enter (Yes, OK) through xdotool
        Dim app As String = Path.Combine(dir, "app")
        Directory.CreateDirectory(Path.Combine(app, "xml"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "upgrade.exe"), Path.Combine(app, "upgrade.exe"))
        File.Copy(Path.Combine(dir, "xml", "server.xml"), Path.Combine(app, "xml", "server.xml"))
        File.WriteAllText(Path.Combine(app, "xml", "data.xml"), "<data><exeFileName>start.sh</exeFileName></data>")
        ' data.xml names start.sh as the program to start. The script only creates "started" next
        ' to itself, which serves as proof that it ran.
        File.WriteAllText(Path.Combine(app, "start.sh"), "#!/bin/sh" & vbLf & "touch ""$(dirname ""$0"")/started""" & vbLf)
        ' Without the execute bit, the script could not be started.
        Process.Start("chmod", "+x " & Path.Combine(app, "start.sh")).WaitForExit()

        Using upgrade As Process = Process.Start(New ProcessStartInfo("mono", "upgrade.exe") With {.WorkingDirectory = app, .UseShellExecute = False})
            Dim deadline As Date = Now.AddSeconds(60)
            ' The loop polls every 500 ms for up to 60 seconds and sends Return on each round, so
            ' each dialog is confirmed as it appears.
            Do Until upgrade.WaitForExit(500) OrElse Now > deadline
                Process.Start("xdotool", "key Return").WaitForExit()
            Loop
            ' If the process is still running at the deadline, it is killed so the test run can go
            ' on; the asserts then fail.
            If Not upgrade.HasExited Then upgrade.Kill()
        End Using

        Assert.True(File.Exists(Path.Combine(app, "started")))
        Assert.False(File.Exists(Path.Combine(app, "a.txt")))
        Assert.False(File.Exists(Path.Combine(app, "xml", "version.xml")))
    End Sub

    <Fact>
    Public Sub LocalVersion_MissingFileCountsAsOnePointZero()
        ' Before any version.xml exists, localVer is the value used for a missing file. It must
        ' equal the value read from a written 1.0.
        loadLocalVer()
        Dim missing As Double = localVer
        writeVersion("xml", 1, 0)
        loadLocalVer()
        Assert.Equal(localVer, missing)
    End Sub

    <Fact>
    Public Sub Log_LockedFileDropsOnlyThatEntry()
        ' The log is under the test binaries' folder, not the temporary one, so Dispose does not
        ' remove it.
        Dim logFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log", "upgrade.log")
        WriteLog("zárolás előtt")
        ' FileShare.None locks out every other open, so the write inside this block cannot reach
        ' the file.
        Using File.Open(logFile, FileMode.Open, FileAccess.Read, FileShare.None)
            WriteLog("zárolva")
        End Using
        WriteLog("zárolás után")
        ' The entry written after the lock must still be appended last, so logging works again
        ' once the file is free.
        Assert.EndsWith(": zárolás után" & Environment.NewLine, File.ReadAllText(logFile))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped first, which ends its accept thread before the folder is deleted.
        server.Dispose()
        Directory.Delete(dir, True)
    End Sub
End Class
