Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Form that turns an Intel HEX firmware file into a flat flash image and sends it page by page to
''' a device over the MSComm1 serial control. Each step of the transfer is triggered by a character
''' the device sends back, and form fields hold the shared transfer state.
''' </summary>
Friend Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Zero-based index of the chosen COM port. Every caller passes ComSelCnt + 1 to InitComm, so
    ''' index 0 opens COM1.
    ''' </summary>
    Private ComSelCnt
    ''' <summary>
    ''' Index 0 to 8 of the chosen Combo2 baud rate, held as text. InitComm's Select Case matches it
    ''' against its numeric cases, and nothing changes until InitComm runs again.
    ''' </summary>
    Private BaudRateSelCnt As String

    ''' <summary>
    ''' Flash image indexed by absolute address and filled by open_file. Addresses no data record
    ''' covers stay &amp;HFF, and WriteFlash cuts the image into pages.
    ''' </summary>
    Dim FlashBuf() As Byte     ' save the firmware data.
    ''' <summary>
    ''' Highest address plus byte count over all data records, so one past the last firmware byte.
    ''' Zero means no firmware is loaded, and cmdWrite_Click refuses to write.
    ''' </summary>
    Dim lFile As Integer

    ''' <summary>
    ''' Number of received characters MSComm1_OnComm waits for before reading the buffer. It is 1
    ''' for the one-character replies and 3 while the chip-info reply is expected.
    ''' </summary>
    Dim iWaitChar As Integer
    ''' <summary>
    ''' Page currently being sent. cmdWrite_Click sets it to -1, and each "!" reply moves it up by
    ''' one before the page is sent.
    ''' </summary>
    Dim iPage As Integer
    ''' <summary>
    ''' Count of "@" replies during one write. At 50 the page is no longer resent.
    ''' </summary>
    Dim iErr As Integer
    ''' <summary>
    ''' Bytes per flash page. It defaults to 64 and is replaced by ChipInfo from the hardware digit
    ''' the device reports.
    ''' </summary>
    Dim iPageByte As Integer
    ''' <summary>
    ''' Last page index that carries firmware data. WriteFlash answers any later page with the FF FF
    ''' pair instead of data.
    ''' </summary>
    Dim iPageMax As Integer
    Dim dTime As Double
    Dim Hexlength As Integer

    Dim FirmwareIsOpen As Boolean
    Dim EncryptFG As Boolean

    ''' <summary>
    ''' Returns 0 when the download succeeds, and every caller here treats any other value as a
    ''' failure.
    ''' </summary>
    Private Declare Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" (ByVal pCaller As Integer, ByVal szURL As String, ByVal szFileName As String, ByVal dwReserved As Integer, ByVal lpfnCB As Integer) As Integer
    Private Declare Function DoFileDownload Lib "shdocvw.dll" (ByVal lpszFile As String) As Integer
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Private Declare Function DeleteUrlCacheEntry Lib "wininet" Alias "DeleteUrlCacheEntryA" (ByVal lpszUrlName As String) As Integer

    ''' <summary>
    ''' Returns True only when URLDownloadToFile reports 0. In that case the cached copy of the URL
    ''' is also deleted, so a later download fetches it again; on failure the function keeps its
    ''' default False.
    ''' </summary>
    Public Function DownloadFile(ByRef Url As String, ByRef LocalFilename As String) As Boolean
        Dim lngRetVal As Integer

        lngRetVal = URLDownloadToFile(0, Url, LocalFilename, 0, 0)

        If lngRetVal = 0 Then
            DownloadFile = True
            DeleteUrlCacheEntry(Url)
        End If

    End Function

    ''' <summary>
    ''' Uses file numbers 1 and 2 and compares both files in 10000-byte chunks read as strings. For
    ''' example, a 25000-byte pair gives 2 full blocks and then a 5000-byte rest. Files of different
    ''' length return the default False without being read.
    ''' </summary>
    Public Function CompFile(ByRef F1 As String, ByRef F2 As String) As Boolean
        FileOpen(1, F1, OpenMode.Binary)
        FileOpen(2, F2, OpenMode.Binary)
        Dim Buf1, Buf2 As String
        Dim bSame As Boolean
        Dim iRest, iPos, iBlocks, n As Integer
        bSame = True
        If LOF(1) <> LOF(2) Then
            bSame = False
            ' FileClose with no arguments closes every file opened through FileOpen, so both 1 and
            ' 2 are closed here.
            FileClose()
        Else
            iBlocks = LOF(1) \ 10000
            iRest = LOF(1) Mod 10000
            ' FileGet into a String reads as many bytes as the string already holds, so the
            ' pre-filled length sets the chunk size.
            Buf1 = New String(Chr(0), 10000)
            Buf2 = New String(Chr(0), 10000)
            iPos = 1
            For n = 1 To iBlocks
                FileGet(1, Buf1, iPos)
                FileGet(2, Buf2, iPos)
                If Buf1 <> Buf2 Then
                    bSame = False
                    Exit For
                End If
                iPos = iPos + 10000
            Next
            ' The rest buffers are sized to the leftover byte count. When the length is an exact
            ' multiple of 10000 they are empty and compare equal.
            Buf1 = New String(Chr(0), iRest)
            Buf2 = New String(Chr(0), iRest)
            FileGet(1, Buf1, iPos)
            FileGet(2, Buf2, iPos)
            If Buf1 <> Buf2 Then bSame = False
            FileClose()
            CompFile = bSame
        End If
    End Function

    Private Sub Msg(ByVal sMsg As String)
        lblMsg.Text = sMsg
    End Sub

    ''' <summary>
    ''' Always returns two uppercase hex digits, for example 10 gives "0A" and 200 gives "C8".
    ''' </summary>
    Private Function ToHex(ByVal Data As Byte) As String
        Dim sHex As String
        sHex = Hex(Data)
        If Data < 16 Then
            sHex = "0" & sHex
        End If
        ToHex = sHex

    End Function
    ''' <summary>
    ''' Closes the port if it is open and applies the baud rate stored in BaudRateSelCnt. It then
    ''' opens port iPort and returns True. Any error jumps to Evt_Err, which shows the error and
    ''' returns False.
    ''' </summary>
    Private Function InitComm(ByVal iPort) As Object

        On Error GoTo Evt_Err

        ' The port is closed first so that the settings and port number can be changed before it
        ' is reopened.
        If MSComm1.PortOpen = True Then
            MSComm1.PortOpen = False
            LEDoff.Visible = True
            LEDon.Visible = False
        End If

        ' 初始化串行口。
        Select Case BaudRateSelCnt
            Case 0 : MSComm1.Settings = "300,n,8,1"    ' VB 无128k 4x baud rate
            Case 1 : MSComm1.Settings = "600,n,8,1"
            Case 2 : MSComm1.Settings = "1200,n,8,1"
            Case 3 : MSComm1.Settings = "2400,n,8,1"
            Case 4 : MSComm1.Settings = "4800,n,8,1"
            Case 5 : MSComm1.Settings = "9600,n,8,1"
            Case 6 : MSComm1.Settings = "19200,n,8,1"
            Case 7 : MSComm1.Settings = "38400,n,8,1"
            Case 8 : MSComm1.Settings = "57600,n,8,1"
        End Select

        ' A threshold of 1 makes OnComm fire for every received character. MSComm1_OnComm then
        ' uses iWaitChar to decide whether enough characters have arrived.
        MSComm1.RThreshold = 1
        MSComm1.CommPort = iPort
        MSComm1.PortOpen = True     ' 打开 COM 口。
        InitComm = True
        cmdOpenClose.Text = "Close ComPort"
        LEDon.Visible = True
        LEDoff.Visible = False
        Exit Function

Evt_Err:

        MsgBox(Err.Description)    ' 显示错误信息。
        InitComm = False
        txtFile.Text = "Please check Pelmemex USB linker!"
        cmdOpenClose.Text = "Open ComPort"

    End Function
    ''' <summary>
    ''' Opens the port if it is closed, then sends "E" to the device and shows the port as off.
    ''' </summary>
    Private Sub cmdFree_Click()
        If (MSComm1.PortOpen = False) Then
            MsgBox("COM Port is not opened")
            MSComm1.PortOpen = True
            LEDon.Visible = True
            LEDoff.Visible = False
        End If

        If (MSComm1.PortOpen = True) Then
            MSComm1.Output = "E"   ' 发送 E 到串口。
            Msg("COM Port is closed")
            LEDoff.Visible = True
            LEDon.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Cancelling the dialog leaves FileName empty and ends the handler before anything is parsed.
    ''' </summary>
    Private Sub cmdFlashFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFlashFile.Click

        'Dialog box上一个文件后，获取该文件的名字 "C:\ ... ...\fff.hex"，把该文件的路径、名字赋值给变量 sfile 和 txtFile.Text
        '把该文件的数据放到数组中，用于下一步刷新ESC；用for循环为每个字符赋初值，没有用dim定义数组间接赋初值，

        Dim sFile As String

        dlgFileOpen.Filter = "*.hex|*.hex|*.bin|*.bin|*.*|*.*"
        dlgFileOpen.ShowDialog()
        sFile = dlgFileOpen.FileName
        If dlgFileOpen.FileName = "" Then Exit Sub
        txtFile.Text = sFile
        Call open_file(sFile)

    End Sub
    ''' <summary>
    ''' Parses Intel HEX text, checks each data record's checksum and builds FlashBuf. It then opens
    ''' the selected COM port. Only type-00 data records are stored and checked, and records of
    ''' every other type are skipped, so addresses come from the 16-bit address field alone.
    ''' </summary>
    Private Function open_file(ByRef sFile) As Object
        Dim i As Integer
        Dim k As Integer
        ' The shortest record, ":LLAAAATTCC", is 11 characters, so this bounds the record count.
        ' For example, a 4400-byte file gets 400 slots, sized 0 to 400.
        Dim iRecMax As Integer = FileLen(sFile) \ 11   ' a record line holds 11 characters at least.

        Dim ByteCountI(iRecMax) As Byte   ' byte count, 记录的数据长度，最大16个字节（32+1XXH）。
        Dim AddrI(iRecMax) As Integer  ' address, 记录的起始地址，可用4位16进制数表示，
        Dim RecTypeI(iRecMax) As Byte   ' 记录类型，00-数据记录，01-空投记录。
        Dim DataI(iRecMax, 15) As Short   ' Hex 文件的数据。
        Dim CRCI(iRecMax) As Byte
        Dim Line As String
        Dim J As Integer
        Dim j1 As Byte    ' 记录的数据长度，最大16个字节（32+1XXH）。

        '-------------------
        FileOpen(1, sFile, OpenMode.Binary)
        lFile = 0

        i = 0
        ' Loc and LOF of the binary-opened file track how far LineInput has read, so the loop ends
        ' at end of file.
        Do While Loc(1) < LOF(1)
            Line = LineInput(1)
            ' DoEvents keeps the form responsive while a large file is read.
            System.Windows.Forms.Application.DoEvents()
            J = 0

            ' Characters 8 and 9 hold the record type. Characters 2 and 3 hold the byte count,
            ' characters 4 to 7 the address, and the data starts at character 10.
            RecTypeI(i) = Val("&h" & Mid(Line, 8, 2))
            If (RecTypeI(i) = 0) Then
                ByteCountI(i) = Val("&h" & Mid(Line, 2, 2))
                J = J + ByteCountI(i)
                AddrI(i) = Val("&h" & Mid(Line, 4, 4))
                ' lFile grows to the highest record end. For example, a record at &H1F00 with 16
                ' bytes makes it at least &H1F10.
                If AddrI(i) + ByteCountI(i) > lFile Then lFile = AddrI(i) + ByteCountI(i)
                ' The checksum sum covers the count, the address high and low bytes, the type and
                ' every data byte. For ":0300300002337A1E" the sum is 3+0+48+0+2+51+122 = 226, and
                ' 256-226 = 30 = &H1E, which matches.
                J = J + (AddrI(i) \ 256) + (AddrI(i) Mod 256)
                J = J + RecTypeI(i)

                ' Positions beyond the record's byte count are padded with 255, the erased-flash
                ' value, and they are never copied into FlashBuf.
                For j1 = 0 To 15
                    If j1 < ByteCountI(i) Then
                        DataI(i, j1) = Val("&h" & Mid(Line, j1 * 2 + 10, 2))
                        J = J + DataI(i, j1)
                    Else
                        DataI(i, j1) = 255
                    End If
                Next
                CRCI(i) = Val("&h" & Strings.Right(Line, 2))
                J = 256 - (J Mod 256)
                ' A sum that is an exact multiple of 256 gives 256 here, and that case must be
                ' written as checksum 0.
                If J = 256 Then J = 0

                ' On a mismatch the file is closed, and FirmwareIsOpen and lFile are cleared so
                ' cmdWrite_Click will not send anything. The number reported is i, the index among
                ' data records.
                If (J <> CRCI(i)) Then
                    MsgBox("Firmware error in line " & i)
                    txtFile.Text = "Firmware error in line " & i
                    FileClose(1)
                    FirmwareIsOpen = False
                    lFile = 0
                    Exit Function
                End If

                i = i + 1
            End If
            k = k + 1
        Loop

        '-------------------------------
        FirmwareIsOpen = True
        FileClose(1)    ' 产生的文件
        '-------------------------
        ReDim FlashBuf(lFile)
        For k = 0 To lFile
            FlashBuf(k) = 255
        Next
        For k = 0 To i - 1
            For j1 = 0 To 15
                If j1 < ByteCountI(k) Then FlashBuf(AddrI(k) + j1) = DataI(k, j1)
            Next
        Next

        txtFile.Text = txtFile.Text + (vbCrLf & "Firmware load OK!")


        ' After a load the selected port is opened right away. Page size falls back to 64 until
        ' ChipInfo reports the hardware.
        If InitComm(ComSelCnt + 1) Then
            Msg("COM Port is opened!")
            cmdOpenClose.Text = "Close ComPort"
        Else
            Msg("Select other COM port Please!")
            cmdOpenClose.Text = "Open ComPort"
        End If
        iWaitChar = 1
        iPageByte = 64
    End Function

    ''' <summary>
    ''' Sends eight fixed bytes, one at a time, in array order, and only when the port is open.
    ''' </summary>
    Private Sub cmdrest_Click()
        Dim BootPassword(8) As String
        BootPassword(0) = Chr(1)
        BootPassword(1) = Chr(4)
        BootPassword(2) = Chr(0)
        BootPassword(3) = Chr(100)
        BootPassword(4) = Chr(0)
        BootPassword(5) = Chr(1)
        BootPassword(6) = Chr(112)
        BootPassword(7) = Chr(21)

        If (MSComm1.PortOpen = True) Then
            MSComm1.Output = BootPassword(0)
            MSComm1.Output = BootPassword(1)
            MSComm1.Output = BootPassword(2)
            MSComm1.Output = BootPassword(3)
            MSComm1.Output = BootPassword(4)
            MSComm1.Output = BootPassword(5)
            MSComm1.Output = BootPassword(6)
            MSComm1.Output = BootPassword(7)
        Else
            MsgBox("Open COM Port first please")
        End If

    End Sub

    Private Sub cmdWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWrite.Click

        If (MSComm1.PortOpen = False) Then
            MsgBox("please open the serial comport first")
            Exit Sub
        End If

        If (iPageByte = 0 OrElse lFile = 0) Then
            MsgBox("No Hex file is opened !")
            Exit Sub
        End If
        ' Gives the index of the last page that holds data. With lFile 1000 and 64-byte pages,
        ' 1000\64 = 15 with 40 bytes left, so pages 0 to 15 are sent. With lFile 1024, 1024\64 =
        ' 16 with nothing left, so the count drops to 15.
        iPageMax = lFile \ iPageByte
        If (lFile Mod iPageByte = 0) Then iPageMax = iPageMax - 1

        ' When EncryptFG is set, one more page is sent.
        If (EncryptFG = True) Then iPageMax = iPageMax + 1

        ' "W" starts the transfer. Setting iPage to -1 makes the next "!" reply move it to 0 and
        ' send the first page.
        MSComm1.Output = "W"
        iPage = -1
        iErr = 0
        iWaitChar = 1
        dTime = Now.ToOADate()

    End Sub


    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        If (MSComm1.PortOpen = True) Then MSComm1.PortOpen = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only records the chosen rate. The port keeps its old rate until InitComm runs again.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged

        lblMsg.ForeColor = System.Drawing.Color.Blue

        Select Case Combo2.Text
            Case "300"
                BaudRateSelCnt = 0
            Case "600"
                BaudRateSelCnt = 1
            Case "1200"
                BaudRateSelCnt = 2
            Case "2400"
                BaudRateSelCnt = 3
            Case "4800"
                BaudRateSelCnt = 4
            Case "9600"
                BaudRateSelCnt = 5
            Case "19200"
                BaudRateSelCnt = 6
            Case "38400"
                BaudRateSelCnt = 7
            Case "57600"
                BaudRateSelCnt = 8
        End Select

        Msg("     PelmemexUpdate Version 3.0 ")
    End Sub
    ''' <summary>
    ''' Maps COM1 to COM15 onto 0 to 14, and any other text onto 15, which is COM16. The port is
    ''' reopened immediately with the stored baud rate.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        'Com1 is 0; Com2_is 1... etc.
        lblMsg.ForeColor = System.Drawing.Color.Blue

        Select Case Combo1.Text
            Case "COM1"
                ComSelCnt = 0
            Case "COM2"
                ComSelCnt = 1
            Case "COM3"
                ComSelCnt = 2
            Case "COM4"
                ComSelCnt = 3
            Case "COM5"
                ComSelCnt = 4
            Case "COM6"
                ComSelCnt = 5
            Case "COM7"
                ComSelCnt = 6
            Case "COM8"
                ComSelCnt = 7
            Case "COM9"
                ComSelCnt = 8
            Case "COM10"
                ComSelCnt = 9
            Case "COM11"
                ComSelCnt = 10
            Case "COM12"
                ComSelCnt = 11
            Case "COM13"
                ComSelCnt = 12
            Case "COM14"
                ComSelCnt = 13
            Case "COM15"
                ComSelCnt = 14
            Case Else
                ComSelCnt = 15
        End Select

        If InitComm(ComSelCnt + 1) Then
            Msg("Select COM" & ComSelCnt + 1 & " OK")
        Else
            Msg("Please Select other COM Port!")
        End If

    End Sub
    Private Sub cmdOpenClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenClose.Click

        ' The button's caption holds the open or closed state, so this branch opens the port and
        ' the other branch closes it.
        If (cmdOpenClose.Text = "Open ComPort") Then
            cmdOpenClose.Text = "Close ComPort"
            lblMsg.ForeColor = System.Drawing.Color.Blue
            If InitComm(ComSelCnt + 1) Then
                Msg("COM Port is opened!")
                LEDon.Visible = True
                LEDoff.Visible = False
            Else
                Msg("Please Select other COM Port!")
            End If
            iWaitChar = 1
            iPageByte = 64
        Else
            cmdOpenClose.Text = "Open ComPort"
            lblMsg.ForeColor = System.Drawing.Color.Blue
            If (MSComm1.PortOpen = True) Then
                MSComm1.PortOpen = False
            End If
            Msg("COM Port is closed!")
            LEDoff.Visible = True
            LEDon.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Downloads the firmware named in cmbFile to a temporary file in the program folder, parses it
    ''' with open_file and shows the URL in WebBrowser1. It then deletes the temporary file. Any
    ''' error closes file 1 and removes the temporary file.
    ''' </summary>
    Private Sub cmdAutoOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAutoOpen.Click        'open a hex firmware from sever
        Dim lngRetVal As Integer
        Dim Url, path As Object
        On Error GoTo erro
        Url = "http://www.rc-esc.example/UpdateHardware/" & cmbFile.Text & ".txt"
        path = My.Application.Info.DirectoryPath & "\temp.ini "

        ' Removes any copy left over from an earlier run before downloading.
        If Not Dir(path, vbNormal) = "" Then Kill(path)
        lngRetVal = URLDownloadToFile(0, Url, path, 0, 0)

        If lngRetVal <> 0 Then
            txtFile.Text = "Can not download the firmware!" + vbCrLf + "Check your internet connection!"
            Exit Sub
        End If

        txtFile.Text = "Load " & cmbFile.Text + " firmware OK!"

        open_file(path)

        WebBrowser1.Navigate(New System.Uri(Url))
        Kill(path)

        Exit Sub

erro:
        MsgBox("No firmware can be load")
        FileClose(1)
        If Not Dir(path, vbNormal) = "" Then Kill(path)
    End Sub

    ''' <summary>
    ''' Downloads the firmware list into updatefile.ini and reports the result. It then downloads
    ''' the list again through DownloadFile, which also clears the cached entry, and reloads cmbFile
    ''' from the file.
    ''' </summary>
    Private Sub cmdFlash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFlash.Click  'download the hex list file from online
        Dim lngRetVal As Integer
        Dim Url, LocalFilename As String
        txtFile.Text = "Downloading ESC firmware list ......"
        Url = "http://www.rc-esc.example/UpdateHardware/updatefile.txt"
        LocalFilename = My.Application.Info.DirectoryPath & "\updatefile.ini"
        lngRetVal = URLDownloadToFile(0, Url, LocalFilename, 0, 0)
        If lngRetVal = 0 Then

            txtFile.Text = "Flash ESC firmware list OK"
        Else
            txtFile.Text = "Internet Connection Error!"

        End If
        lngRetVal = DownloadFile(Url, LocalFilename)

        MyOpenFileFunction(My.Application.Info.DirectoryPath & "\updatefile.ini")
    End Sub

    ''' <summary>
    ''' Each line of the list file becomes one cmbFile item, and the last line read becomes the
    ''' shown text. If the file cannot be opened, the handler shows the first-run message instead.
    ''' </summary>
    Private Function MyOpenFileFunction(ByRef sFile As String) As Object

        Dim k As String
        k = ""
        On Error GoTo erro
        FileOpen(1, sFile, OpenMode.Input)
        cmbFile.Items.Clear()

        Do While Not EOF(1)
            k = LineInput(1)
            cmbFile.Items.Add(k)
        Loop
        cmbFile.Text = k
        FileClose(1)    ' 产生的文件
        Exit Function
erro:
        txtFile.Text = "The first time run the software,must downlowd the ESC firmware list.Keep your PC connecting to the internet and press Flash buttom,then reboot the software please."
        FileClose(1)    ' 产生的文件
    End Function

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iPort As Short
        ' Reads the firmware list saved by cmdFlash_Click. Before the first download that file is
        ' absent, and the first-run message appears.
        MyOpenFileFunction(My.Application.Info.DirectoryPath & "\updatefile.ini")
        EncryptFG = False   ' 对没有加密的 Boot/App 的刷新。
        FirmwareIsOpen = False

        ' 仅查找存在与计算机内的串口号。
        On Error Resume Next
        ' 采用暴力法，仅显示存在的串口。
        For iPort = 1 To 16
            ' With On Error Resume Next active, a port that fails to open leaves PortOpen False
            ' and is simply not listed. Each port that does open is closed again at once.
            MSComm1.CommPort = iPort
            MSComm1.PortOpen = True     ' 打开 COM 口。
            If (MSComm1.PortOpen = True) Then   ' 如果打开成功，COM口存在。

                Combo1.Items.Add("COM" & iPort)
            End If

            MSComm1.PortOpen = False    ' 关闭 COM 口。
            LEDoff.Visible = True
            LEDon.Visible = False
        Next iPort

        ' Setting the index raises Combo1_SelectedIndexChanged, which opens the first listed port.
        Combo1.SelectedIndex = 0

        '   设置波特率。
        Combo2.Items.Add("300")    ' VB 无128k 4x baud rate
        Combo2.Items.Add("600")
        Combo2.Items.Add("1200")
        Combo2.Items.Add("2400")
        Combo2.Items.Add("4800")
        Combo2.Items.Add("9600")
        Combo2.Items.Add("19200")
        Combo2.Items.Add("38400")
        Combo2.Items.Add("57600")
        ' Index 7 is 38400. Setting it raises Combo2_SelectedIndexChanged, and BaudRateSelCnt is
        ' then also set directly below.
        Combo2.SelectedIndex = 7

        '  设置初始化的波特率

        BaudRateSelCnt = Combo2.SelectedIndex
    End Sub

    Private Sub MSComm1_OnComm(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSComm1.OnComm

        Dim sCmd As String

        Select Case (MSComm1.CommEvent)

            Case MSCommLib.CommEventConstants.comEvReceive
                ' Returns until iWaitChar characters are buffered, so a three-character chip reply
                ' is read as one string rather than in pieces.
                If MSComm1.InBufferCount < iWaitChar Then Return
                sCmd = MSComm1.Input

                Call RecvCmd(sCmd)

        End Select

    End Sub

    ''' <summary>
    ''' Protocol step for one reply. "&gt;" or "E&gt;" asks for chip info with "&lt;". "!" accepts a
    ''' page and sends the next, "@" resends the same page, and "E" is shown as exit. Any other
    ''' reply is chip info when three characters were expected, otherwise an error that sends "E".
    ''' </summary>
    Private Sub RecvCmd(ByVal sCmd As String)

        Dim iProgress As Integer

            Select Case (sCmd)

                ' 与芯片连接成功，返回 >，发送 < 是读取芯片信息: 芯片版本；芯片密码。
                Case ">"
                    MSComm1.Output = "<"   ' 发送 < 到串口。
                    iWaitChar = 3
                    Msg("Begin Connect...")

                Case "E>"
                    MSComm1.Output = "<"   ' 发送 < 到串口。
                    iWaitChar = 3
                    Msg("Begin Connect...")

                Case "!"
                    iWaitChar = 1
                    iPage = iPage + 1
                    Call WriteFlash(iPage)

                    Me.Msg(" ")
                    ' Progress is scaled to a fixed 112 pages, not to iPageMax. For example, page
                    ' 56 shows 50%, values are capped at 100, and the success text appears when
                    ' iPage reaches 112.
                    iProgress = iPage * 100 \ 112
                    If iProgress > 100 Then iProgress = 100
                    Me.lblPercent.Text = iProgress & "%"
                    Me.ProgressBar1.Value = iProgress
                    If iPage = 112 Then
                        txtFile.Text = (txtFile.Text & vbCrLf & vbCrLf & "Update Firmware OK!" & vbCrLf & "Disconnect USB wires please!")
                    End If
                Case "@"
                    iWaitChar = 1
                    iErr = iErr + 1
                    ' The page is resent for error counts 1 to 49. At 50 sending stops, and no
                    ' further page goes out unless the device sends another reply.
                    If iErr < 50 Then
                        Call WriteFlash(iPage)
                        Msg("Update to " & Str(iPage) & " Pages,Error times:" & iErr)
                    Else
                        Msg("Too many error!Firmware update failed,please exit!")
                    End If

                Case "E"
                    Msg("Exit")
                Case Else
                    ' iWaitChar is 3 only after "<" was sent, so the reply is treated as chip
                    ' info.
                    If iWaitChar = 3 Then
                        Call ChipInfo(sCmd)

                    Else
                        lblMsg.ForeColor = System.Drawing.Color.Red
                        If FirmwareIsOpen = False Then
                            Msg("No firmware is Load! please Load the firmware of the ESC")
                        Else
                            Msg("Error Command..." & sCmd & vbCrLf & "Check USB wires connection")
                        End If
                        MSComm1.Output = "E"   ' 发送 E 到串口。
                    End If
                    iWaitChar = 1
            End Select

    End Sub

    ''' <summary>
    ''' The first character selects the hardware text and page size: "0" gives 64 bytes, "1" or "2"
    ''' give 128, and "3" or "4" give 256. Any other digit keeps the current page size.
    ''' </summary>
    Private Sub ChipInfo(ByVal sInfo As String)
        Dim sBuf As String
        Dim sVer As String
        sBuf = " "
        On Error Resume Next


        Select Case (Strings.Left(sInfo, 1))
            Case "0"
                sBuf = "Pelmemex ESC Hardware Ver 1,"
                iPageByte = 64
            Case "1"
                sBuf = "Pelmemex ESC Hardware Ver 2,"
                iPageByte = 128
            Case "2"
                sBuf = "Pelmemex ESC Hardware Ver 3,"
                iPageByte = 128
            Case "3"
                sBuf = "Pelmemex ESC Hardware Ver 4,"
                iPageByte = 256
            Case "4"
                sBuf = "Pelmemex ESC Hardware Ver 5,"
                iPageByte = 256
        End Select

        ' A "d" in the second position means the third character encodes the bootloader version as
        ' (Asc - 102) / 10 + 1. For example, "p" (112) gives 2, and Str adds a leading space.
        If (Mid(sInfo, 2, 1) = "d") Then
            sVer = Mid(sInfo, 3, 1)
            sVer = vbCrLf & "Bootloader Version" & Str(((Asc(sVer) - 102) / 10) + 1)
            sBuf = sBuf & sVer
            txtFile.Text = sBuf
        End If


        ' OLE color &H8000 is stored as blue-green-red bytes, so this is medium green.
        lblMsg.ForeColor = System.Drawing.ColorTranslator.FromOle(&H8000)
        Msg("Connect OK,Please press Write buttom to update...")
        Me.lblPercent.Text = "0%"
        Me.ProgressBar1.Value = 0

    End Sub
    ''' <summary>
    ''' Sends one page. Negative pages send nothing, and pages past iPageMax send FF FF. Any other
    ''' page sends a two-byte big-endian page number, then iPageByte data bytes and one checksum
    ''' byte. The checksum is the low byte of the sum of the page-number bytes and the data.
    ''' </summary>
    Private Sub WriteFlash(ByVal iPage As Short)

        Dim DataBuf() As Byte
        Dim ByteData As Byte
        Dim iCs As Short
        Dim I As Integer
        Dim k As Short

        If iPage < 0 Then GoTo Done

        ReDim DataBuf(1)
        If (iPage > iPageMax) Then
            DataBuf(0) = &HFF
            DataBuf(1) = &HFF
            MSComm1.Output = VB6.CopyArray(DataBuf)
        Else
            ' For example, page 3 is sent as 00 03, and with 64-byte pages its data starts at
            ' FlashBuf(192).
            DataBuf(0) = iPage \ 256
            DataBuf(1) = iPage Mod 256
            MSComm1.Output = VB6.CopyArray(DataBuf)
            iCs = DataBuf(0) + DataBuf(1)
            ' Both terms are at most 255, so subtracting 256 once is enough to keep the sum in one
            ' byte. The same holds in the loop.
            If (iCs > 255) Then iCs = iCs - 256
            ' Waits 5 ms between the page number and the data block.
            Sleep(5)
            ' ReDim to iPageByte gives iPageByte + 1 slots. After the loop, k equals iPageByte, so
            ' the last slot receives the checksum.
            ReDim DataBuf(iPageByte)

            I = iPage * iPageByte
            For k = 0 To iPageByte - 1
                ' Addresses at or beyond FlashBuf's upper bound go out as &HFF, so the last page
                ' is padded to full length.
                If I + k < UBound(FlashBuf) Then
                    ByteData = FlashBuf(I + k)
                Else
                    ByteData = &HFF
                End If

                DataBuf(k) = ByteData

                iCs = iCs + ByteData
                If (iCs > 255) Then iCs = iCs - 256
            Next k

            DataBuf(k) = iCs
            MSComm1.Output = VB6.CopyArray(DataBuf)
        End If
Done:

    End Sub
    Private Sub MSComm2_OnComm()

    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the site in the default browser through the shell.
        System.Diagnostics.Process.Start("http://www.rc-esc.example")
    End Sub
End Class
