Imports System.IO
Imports System.Net
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' RegAszisztens' jobs through MainFrm and its modules, with the registry and the installed
''' materials in a temporary folder and the support server on 127.0.0.1 as the web proxy.
''' </summary>
Public Class RegAszisztensTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the system temp path, so the registry file and
    ''' the material folders of different tests never meet.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "regaszisztens-" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub MaterialList_ShowsEachInstalledMaterialWithItsState()
        ' Under Mono the registry is kept in files below MONO_REGISTRY_PATH, so the keys written
        ' below land inside the temporary folder and Dispose removes them.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(dir, "registry"))
        ' The three codes cover the three states asserted at the end: 010191 has an empty reg
        ' folder, 020891 has a reg folder with an empty reg.ini, and 030991 has no folder at all.
        Directory.CreateDirectory(Path.Combine(dir, "010191", "reg"))
        Directory.CreateDirectory(Path.Combine(dir, "020891", "reg"))
        File.WriteAllText(Path.Combine(dir, "020891", "reg", "reg.ini"), "")
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\BRINORIA")
            For Each code As String In {"010191", "020891", "030991"}
                ' Each value is the material's folder with a trailing "/".
                key.SetValue(code, Path.Combine(dir, code) & "/")
            Next
        End Using

        Using frm As New MainFrm
            frm.opSystemIs64 = True
            frm.refreshTable()
            Dim rows As New List(Of String)
            ' The cells are taken as name, code and state, joined with "|" to match the expected
            ' strings.
            For Each row As DataGridViewRow In frm.PrgList.Rows
                rows.Add(row.Cells(0).Value & "|" & row.Cells(1).Value & "|" & row.Cells(2).Value)
            Next
            Assert.Equal(3, rows.Count)
            Assert.Contains("Az én ábécém|010191|Nincs regisztrálva", rows)
            Assert.Contains("Az én matematikám 2.|020891|Sérült regisztráció", rows)
            Assert.Contains("A mi világunk 3.|030991|Hiányzó mappa", rows)
        End Using
    End Sub

    <Fact>
    Public Sub OnlineSignIn_FollowsTheServersAnswer()
        ' DefaultWebProxy is process-wide, so it is saved here and restored in the Finally block.
        ' Otherwise later requests would still go to a server that is already disposed.
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' Through a proxy, the request target is the full URL. The server answers "1" only when
        ' the password is titok, "0" for any other password, and 404 for any other URL.
        Using server As New LoopbackServer(Function(target) If(target.StartsWith("http://support.example/support/2015/support.php?mode=userchk&"), _
                                                               If(target.EndsWith("&password=titok"), "1", "0"), Nothing))
            WebRequest.DefaultWebProxy = New WebProxy(server.Url)
            Try
                Assert.Equal(1, chkUserAndPw("tanar", "titok"))
                Assert.Equal(0, chkUserAndPw("tanar", "rossz"))
            Finally
                WebRequest.DefaultWebProxy = proxy
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OfflineFiles_ThreeDigitCodesReadBack()
        Dim request As String = "<offlinereg><userData><userName>tanar</userName></userData><prgData><apCode>010191</apCode></prgData></offlinereg>"
        Dim coded As String = asciiCode.getFromText(request)
        Assert.StartsWith("060111102", coded)
        Assert.Equal(request.Length * 3, coded.Length)
        Assert.Equal(request, asciiCode.setToText(coded))
    End Sub

    <Fact>
    Public Sub RegistrationDateCode_ReadsBackAsYymmdd()
        Assert.Equal("260309", regChkMod.stringToDate(OnlineReg.dateToString(26, 3, 9)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub
End Class
