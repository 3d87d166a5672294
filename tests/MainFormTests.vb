''' <summary>
''' Tests the main window over FormTest's pty link, covering the port and loading a HEX file. At
''' start COM3 is listed and opened at 38400, and the open/close button toggles it. A port that
''' cannot open shows its error in a message box. A HEX file fills FlashBuf, and a wrong checksum
''' names its line. Exit closes both the port and the window. Private members are reached through
''' Member and CallMember, and message box texts come from Messages.
''' </summary>
Public Class MainFormTests
    Inherits FormTest

    <Fact>
    Public Sub StartListsAndOpensThePortAt38400()
        ShowForm()
        Assert.Equal({"COM3"}, Form.Combo1.Items.Cast(Of String).ToArray())
        Assert.True(Form.MSComm1.PortOpen)
        Assert.True(Form.LEDon.Visible)
        Assert.Equal("38400", Form.Combo2.Text)
    End Sub

    <Fact>
    Public Sub OpenCloseButtonTogglesThePort()
        ShowForm()
        Form.cmdOpenClose.PerformClick()
        Assert.False(Form.MSComm1.PortOpen)
        Assert.Equal("COM Port is closed!", Form.lblMsg.Text)
        Form.cmdOpenClose.PerformClick()
        Assert.True(Form.MSComm1.PortOpen)
        Assert.Equal("COM Port is opened!", Form.lblMsg.Text)
    End Sub

    <Fact>
    Public Sub PortThatCantOpenShowsItsError()
        ShowForm()
        ' COM5 has no link in the test folder, so open fails with errno 2 (no such file) and the
        ' window shows that text.
        Form.Combo1.Items.Add("COM5")
        Form.Combo1.SelectedIndex = 1
        Assert.Equal({"Can't open COM5 (errno 2)"}, Messages)
        Assert.Equal("Please Select other COM Port!", Form.lblMsg.Text)
    End Sub

    <Fact>
    Public Sub HexFileFillsTheFlashBuffer()
        ' 9000 bytes make 563 records, the last of 8 bytes, with addresses up to 8992, so the high
        ' address byte is used too.
        Dim data As Byte() = Enumerable.Range(1, 9000).Select(Function(i) CByte(i * 7 Mod 256)).ToArray()
        ShowForm()
        CallMember("open_file", HexFile(data))
        Assert.Equal(data, CType(Member("FlashBuf"), Byte()).Take(9000))
        Assert.EndsWith("Firmware load OK!", Form.txtFile.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub BadChecksumShowsTheLine()
        Dim file As String = HexFile(New Byte(40) {})
        Dim lines As String() = IO.File.ReadAllLines(file)
        lines(1) = lines(1).Substring(0, lines(1).Length - 2) & "00"
        IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
        ShowForm()
        CallMember("open_file", file)
        Form.cmdWrite.PerformClick()
        ' Write then finds no file loaded, so the failed load leaves nothing to write.
        Assert.Equal({"Firmware error in line 1", "No Hex file is opened !"}, Messages)
        Assert.Equal("Firmware error in line 1", Form.txtFile.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesPortAndWindow()
        ShowForm()
        ' The port is kept in a variable because the form is disposed by Exit.
        Dim port = Form.MSComm1
        Form.cmdExit.PerformClick()
        Assert.False(port.PortOpen)
        Assert.True(Form.IsDisposed)
    End Sub

End Class
