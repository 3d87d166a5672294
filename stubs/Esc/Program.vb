' Stand-in for the ESC and its bootloader, a device that isn't here. Usage: Esc.exe PORT IMAGE [HARDWARE]
' It opens its end of the serial link (PORT, the far end of the pty pair) and answers as the bootloader: ">" about once
' a second until it reads "<"; then the hardware version digit (HARDWARE, 0 to 4, 0 when not given), "d" and the
' bootloader version "p"; "!" to "W", then to each right page frame (two bytes of page number, high first, the page's
' bytes and their checksum; FF FF is a blank page with no data), "@" to a wrong checksum. After 112 pages it writes its
' flash image, FF where nothing was written, to IMAGE, and ends.
Module Program

    Const Pages As Integer = 112

    Private Input, Output As FileStream

    Sub Main(ByVal args() As String)
        Input = New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Output = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim hardware As String = If(args.Length > 2, args(2), "0")
        Dim pageSize As Integer = {64, 128, 128, 256, 256}(CInt(hardware))

        Dim greeted As Task = Task.Run(Sub()
                                           Do Until Receive() = AscW("<")
                                           Loop
                                       End Sub)
        Do
            Send(">")
        Loop Until greeted.Wait(1000)
        Send(hardware & "dp")

        Do Until Receive() = AscW("W")
        Loop
        Send("!")

        Dim image() As Byte = Enumerable.Repeat(CByte(&HFF), Pages * pageSize).ToArray()
        Dim written As Integer = 0
        Do While written < Pages
            Dim high As Integer = Receive(), low As Integer = Receive()
            If high = &HFF AndAlso low = &HFF Then
                written += 1
                Send("!")
                Continue Do
            End If
            Dim data() As Byte = Enumerable.Range(0, pageSize).Select(Function(i) CByte(Receive())).ToArray()
            If (high + low + data.Sum(Function(b) CInt(b))) Mod 256 = Receive() Then
                data.CopyTo(image, (high * 256 + low) * pageSize)
                written += 1
                Send("!")
            Else
                Send("@")
            End If
        Loop
        File.WriteAllBytes(args(1), image)
    End Sub

    Private Function Receive() As Integer
        Dim b As Integer = Input.ReadByte()
        If b < 0 Then Throw New EndOfStreamException()
        Return b
    End Function

    Private Sub Send(ByVal reply As String)
        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(reply)
        Output.Write(bytes, 0, bytes.Length)
        Output.Flush()
    End Sub

End Module
