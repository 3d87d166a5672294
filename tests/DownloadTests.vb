'Flash List and Load Server Firmware, against the web server's stand-in serving stubs/ on a free port of 127.0.0.1,
'which http_proxy points the downloads at.
Public Class DownloadTests
    Inherits FormTest

    ''' <summary>
    ''' Each test gets its own web server process, started in New and killed in Dispose unless a
    ''' test has already killed it.
    ''' </summary>
    Private ReadOnly Server As Process
    Private ReadOnly ProgramFolder As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Private ReadOnly ListFile As String = Path.Combine(ProgramFolder, "updatefile.ini")
    ''' <summary>
    ''' Goes four folders up from the program's folder to the stubs folder, which the server serves;
    ''' ESC40A.txt is read from its UpdateHardware folder.
    ''' </summary>
    Private ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(ProgramFolder, "..", "..", "..", "..", "stubs"))

    Public Sub New()
        ' Binding to port 0 lets the system pick a free port, which is freed at once so the server
        ' can bind it.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Server = Process.Start(New ProcessStartInfo("mono", String.Join(" ", Path.Combine(ProgramFolder, "WebServer.exe"), port, Stubs)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The server prints one line once it listens, so reading that line keeps any test from
        ' connecting too early.
        Server.StandardOutput.ReadLine()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
        ' Deletes any list kept by an earlier run, so each test starts without one.
        File.Delete(ListFile)
    End Sub

    <Fact>
    Public Sub FlashListFillsTheListAndKeepsItForTheNextStart()
        ShowForm()
        Form.cmdFlash.PerformClick()
        Assert.Equal("Flash ESC firmware list OK", Form.txtFile.Text)
        Assert.Equal({"ESC20A", "ESC40A"}, Form.cmbFile.Items.Cast(Of String).ToArray())
        ' A fresh window must show the same names again, read back from the list the first window
        ' kept.
        Form.Dispose()
        ShowForm()
        Assert.Equal({"ESC20A", "ESC40A"}, Form.cmbFile.Items.Cast(Of String).ToArray())
    End Sub

    <Fact>
    Public Sub LoadServerFirmwareLoadsTheChosenName()
        ' Keeps data records only, those of type 00 in characters 7 and 8; the next line takes
        ' each record's byte count from characters 1 and 2 and its bytes from character 9 on,
        ' joined in file order with their addresses ignored.
        Dim records = File.ReadAllLines(Path.Combine(Stubs, "UpdateHardware", "ESC40A.txt")).Where(Function(l) l.Substring(7, 2) = "00")
        Dim data As Byte() = records.SelectMany(Function(l) Enumerable.Range(0, CInt("&H" & l.Substring(1, 2))).Select(Function(i) CByte("&H" & l.Substring(9 + 2 * i, 2)))).ToArray()
        ShowForm()
        Form.cmbFile.Text = "ESC40A"
        Form.cmdAutoOpen.PerformClick()
        Assert.Equal("Load ESC40A firmware OK!" & vbCrLf & "Firmware load OK!", Form.txtFile.Text)
        Assert.Equal(data, CType(Member("FlashBuf"), Byte()).Take(data.Length))
        ' The download's temporary file must be gone afterwards, whether the load succeeds or
        ' fails.
        Assert.Empty(Directory.GetFiles(ProgramFolder, "temp.ini*"))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub NameTheServerLacksIsNotLoaded()
        ShowForm()
        Form.cmbFile.Text = "ESC99A"
        Form.cmdAutoOpen.PerformClick()
        Assert.StartsWith("Can not download the firmware!", Form.txtFile.Text)
        Assert.Empty(Directory.GetFiles(ProgramFolder, "temp.ini*"))
    End Sub

    <Fact>
    Public Sub FlashListWithoutServerShowsConnectionErrorAndKeepsTheOldList()
        File.WriteAllText(ListFile, "ESC20A" & vbCrLf)
        ' With the server killed before the window opens, the list download cannot connect, and
        ' the old one-line list must stay byte for byte.
        Server.Kill()
        Server.WaitForExit()
        ShowForm()
        Form.cmdFlash.PerformClick()
        Assert.Equal("Internet Connection Error!", Form.txtFile.Text)
        Assert.Equal("ESC20A" & vbCrLf, File.ReadAllText(ListFile))
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' A test may already have killed the server, so it is killed here only while still
        ' running.
        If Not Server.HasExited Then Server.Kill()
        File.Delete(ListFile)
    End Sub

End Class
