Imports XRDB4

''' <summary>
''' Tests the updater against a local HTTP site. Site serves a folder on a free loopback port with
''' Python's http.server and returns its URL. Each test points UpdaterSite or Updater.Update at that
''' URL, scripts the answers to the message boxes with AnswerMessageBox, and then looks for the
''' expected texts in Seen. Site has to run before the updater so that the server is listening.
''' Dispose kills the server process.
''' </summary>
Public Class UpdaterTests
    Implements IDisposable
    Private Server As Process
    Private Seen As New List(Of String)

    ''' <summary>Serves a folder as the update site with a plain HTTP file server on loopback.</summary>
    Private Function Site(ByVal Folder As String) As String
        ' Port 0 lets the system choose a free port; the listener is stopped at once so the Python
        ' server can bind that port itself.
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start() : Dim Port As Integer = CType(L.LocalEndpoint, Net.IPEndPoint).Port : L.Stop()
        Server = Process.Start(New ProcessStartInfo("python3", String.Format("-m http.server --bind 127.0.0.1 --directory ""{0}"" {1}", Folder, Port)) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Polls up to 50 times, 100 ms apart, which is about five seconds, until the server
        ' accepts a connection; the URL is returned even if no connection ever succeeds.
        For i As Integer = 1 To 50
            Try
                Using C As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return "http://127.0.0.1:" & Port
    End Function

    ''' <summary>
    ''' The site folder is three levels above the program folder, under stubs/update-site.
    ''' </summary>
    Private Shared ReadOnly StandIn As String = Path.GetFullPath(Path.Combine(AppPath(), "..", "..", "..", "stubs", "update-site"))
    Private Shared ReadOnly Program As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(AppPath(), "XRDB4.exe"))

    <Fact>
    Public Sub Check_For_Updates_Offers_A_Newer_Version()
        UpdaterSite = Site(StandIn)
        AnswerMessageBox(Seen, "No")
        RunUpdater()
        Assert.Contains("An update for this software is available." & vbCrLf & "Would you like to download it?", Seen)
    End Sub

    <Fact>
    Public Sub An_Update_Is_Downloaded_Beside_The_Program()
        ' AppPath() is joined without a separator, so the installer is expected directly in the
        ' program folder; deleting any earlier copy makes the byte comparison check this download.
        Dim Installer As String = AppPath() & "Install_XRDB4.exe"
        File.Delete(Installer)
        ' Yes accepts the download and No declines the install prompt that follows it.
        AnswerMessageBox(Seen, "Yes", "No")
        Assert.True(New LanteVia.Updater().Update(Site(StandIn), Program))
        Assert.Equal(File.ReadAllBytes(Path.Combine(StandIn, "software", "XRDB4", "Install_XRDB4.exe")), File.ReadAllBytes(Installer))
        Assert.Contains("Update downloaded successfully." & vbCrLf & "Would you like to install it?", Seen)
    End Sub

    <Fact>
    Public Sub The_Same_Or_An_Older_Version_A_Failed_Download_Or_No_Site_Leaves_The_Program_Running()
        Dim Folder As String = TempDir(), Info As String = Path.Combine(Folder, "software", "XRDB4", "version.info")
        Directory.CreateDirectory(Path.GetDirectoryName(Info))
        UpdaterSite = Site(Folder)
        ' The same version, and an older one with a trailing line feed, must both be reported as
        ' up to date.
        For Each Version As String In {Program.ProductVersion, "4.4.0" & vbLf}
            File.WriteAllText(Info, Version)
            AnswerMessageBox(Seen, "OK")
            RunUpdater()
            Assert.Contains("This software is up to date.", Seen)
            Seen.Clear()
        Next
        ' A newer version whose installer is not on the site.
        File.WriteAllText(Info, "9.0.0")
        AnswerMessageBox(Seen, "Yes", "OK")
        RunUpdater()
        Assert.StartsWith("There was an error while downloading the update", Seen.Last)
        Seen.Clear()
        ' Nothing listens on port 1, so fetching the update information fails at the connection.
        UpdaterSite = "http://127.0.0.1:1"
        AnswerMessageBox(Seen, "OK")
        RunUpdater()
        Assert.Contains(Seen, Function(S) S.StartsWith("There was an error while fetching the update information"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Server IsNot Nothing Then Server.Kill()
    End Sub
End Class
