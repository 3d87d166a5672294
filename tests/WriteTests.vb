Imports System.Threading.Tasks

'Connect and Write: against the ESC's stand-in on the far end of the link, or with the test answering there itself.
Public Class WriteTests
    Inherits FormTest

    ''' <summary>
    ''' The test's own ends of the far pty, used only when the test answers as the ESC itself.
    ''' </summary>
    Private FarEndInput, FarEndOutput As FileStream

    <Fact>
    Public Sub ConnectAndWriteFlashTheFirmware()
        ' The 40 bytes include LF, CR, XON and XOFF values, which must cross the raw link
        ' unchanged.
        Dim data As Byte() = Enumerable.Repeat(New Byte() {&H0, &H3, &HA, &HD, &H11, &H13, &H7F, &HFF}, 5).SelectMany(Function(b) b).ToArray()
        ShowForm()
        CallMember("open_file", HexFile(data))
        ' Hardware 1 means 128-byte pages, and the image goes to image.bin in the test folder.
        Dim esc As Process = Process.Start(New ProcessStartInfo("mono", String.Join(" ", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Esc.exe"), "esc", "image.bin", "1")) With {.UseShellExecute = False, .WorkingDirectory = Folder})
        Pump(Function() Form.lblMsg.Text.StartsWith("Connect OK"))
        Assert.Equal("Pelmemex ESC Hardware Ver 2," & vbCrLf & "Bootloader Version 2", Form.txtFile.Text)
        Form.cmdWrite.PerformClick()
        Pump(Function() Form.txtFile.Text.EndsWith("Update Firmware OK!" & vbCrLf & "Disconnect USB wires please!"))
        Assert.Equal("100%", Form.lblPercent.Text)
        Assert.True(esc.WaitForExit(10000))
        ' 112 pages of 128 bytes make 14336: the 40 data bytes, then FF everywhere else, since
        ' pages with no data come as FF FF frames and are never written.
        Assert.Equal(data.Concat(Enumerable.Repeat(CByte(&HFF), 112 * 128 - data.Length)), File.ReadAllBytes(Path.Combine(Folder, "image.bin")))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub WriteWithoutFirmwareOrPortSendsNothing()
        ShowForm()
        OpenFarEnd()
        ' Write is tried with no file, then with the port closed, then with it reopened.
        Form.cmdWrite.PerformClick()
        Form.cmdOpenClose.PerformClick()
        Form.cmdWrite.PerformClick()
        Form.cmdOpenClose.PerformClick()
        Form.cmdWrite.PerformClick()
        Assert.Equal({"No Hex file is opened !", "please open the serial comport first", "No Hex file is opened !"}, Messages)
        ' The first byte back must be the "E" answering "?", which shows that none of the three
        ' Writes sent anything.
        Send("?")
        Assert.Equal("E", Receive(1))
    End Sub

    <Fact>
    Public Sub ErrorRepliesResendThePageOrEndTheWrite()
        ShowForm()
        OpenFarEnd()
        ' With no firmware loaded, "?" still gets "E" and the label reports it.
        Send("?")
        Assert.Equal("E", Receive(1))
        Assert.StartsWith("No firmware is Load!", Form.lblMsg.Text)
        ' 100 bytes make two 64-byte pages.
        LoadConnectAndWrite(HexFile(Enumerable.Range(0, 100).Select(Function(i) CByte(i)).ToArray()))
        Send("!")
        ' A frame is 2 bytes of page number, 64 data bytes and 1 checksum byte, 67 in all.
        Dim page As String = Receive(2 + 64 + 1)
        ' "@" must bring the same frame again, with the error counted and no page counted yet.
        Send("@")
        Assert.Equal(page, Receive(2 + 64 + 1))
        Assert.Equal("Update to  0 Pages,Error times:1", Form.lblMsg.Text)
        ' "?" in the middle of the write is answered "E", and the label shows the bad command.
        Send("?")
        Assert.Equal("E", Receive(1))
        Assert.StartsWith("Error Command...?", Form.lblMsg.Text)
    End Sub

    <Fact>
    Public Sub RecordsGoToTheirAddressesAndPagesPastTheFirmwareGoBlank()
        Dim data As Byte() = Enumerable.Range(1, 80).Select(Function(i) CByte(i)).ToArray()
        Dim file As String = HexFile(data)
        Dim lines As String() = IO.File.ReadAllLines(file)
        ' The file now holds the records at 10h, 0 and 40h, then the end record, so 20h to 3Fh
        ' stay empty and 50h to 7Fh lie past the data.
        IO.File.WriteAllLines(file, {lines(1), lines(0), lines(4), lines(5)})
        ' Page 0 is bytes 1 to 32 and then 32 FFs; page 1 is bytes 65 to 80 and then 48 FFs.
        Dim flash As Byte() = data.Take(32).Concat(Enumerable.Repeat(CByte(&HFF), 32)).Concat(data.Skip(64)).Concat(Enumerable.Repeat(CByte(&HFF), 48)).ToArray()
        ShowForm()
        OpenFarEnd()
        LoadConnectAndWrite(file)
        For page As Integer = 0 To 1
            Send("!")
            ' Substring drops the two page-number bytes and the checksum.
            Assert.Equal(New String(flash.Skip(page * 64).Take(64).Select(Function(b) ChrW(b)).ToArray()), Receive(2 + 64 + 1).Substring(2, 64))
        Next
        ' A third page lies past the firmware, so it is sent as the blank frame FF FF.
        Send("!")
        Assert.Equal(ChrW(255) & ChrW(255), Receive(2))
    End Sub

    'Loads the file, answers at the far end as the bootloader of hardware version 1 (64-byte pages) and presses Write.
    Private Sub LoadConnectAndWrite(ByVal file As String)
        CallMember("open_file", file)
        ' The window must answer the ">" greeting with "<", and "0dp" then completes the connect.
        Send(">")
        Assert.Equal("<", Receive(1))
        Send("0dp")
        Pump(Function() Form.lblMsg.Text.StartsWith("Connect OK"))
        Form.cmdWrite.PerformClick()
        ' After "W" the window waits for "!" before sending its first page, which the callers send
        ' themselves.
        Assert.Equal("W", Receive(1))
    End Sub

    Private Sub OpenFarEnd()
        FarEndInput = New FileStream(Path.Combine(Folder, "esc"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        FarEndOutput = New FileStream(Path.Combine(Folder, "esc"), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
    End Sub

    Private Sub Send(ByVal text As String)
        FarEndOutput.Write(text.Select(Function(c) CByte(AscW(c))).ToArray(), 0, text.Length)
        FarEndOutput.Flush()
    End Sub

    'Reads that many bytes at the far end, one character a byte, while the window runs.
    Private Function Receive(ByVal count As Integer) As String
        ' ReadByte blocks, so reading runs on a task while Pump keeps the window's read timer and
        ' sends running.
        Dim reading As Task(Of String) = Task.Run(Function() New String(Enumerable.Range(0, count).Select(Function(i) ChrW(FarEndInput.ReadByte())).ToArray()))
        Pump(Function() reading.IsCompleted)
        Return reading.Result
    End Function

End Class
