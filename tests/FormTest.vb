Imports System.Reflection

'What each test stands on: a socat pty pair in a folder of its own, one end linked there as COM3 (the folder is made
'the current one, where the program looks for its ports), the other as "esc", the ESC's end; and frmMain, shown as
'the program shows it.
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Friend Form As frmMain
    Protected ReadOnly Messages As New List(Of String)
    Private ReadOnly Socat As Process
    Private WithEvents BoxCloser As New Timer With {.Interval = 50}

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        Socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=esc") With {.UseShellExecute = False, .WorkingDirectory = Folder})
        Pump(Function() File.Exists("COM3") AndAlso File.Exists("esc"))
    End Sub

    'Shows the window; the texts of the message boxes it opens are kept in Messages, and the boxes closed.
    Protected Sub ShowForm()
        Form = New frmMain()
        Form.Show()
        BoxCloser.Start()
        Application.DoEvents()
    End Sub

    Private Sub BoxCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles BoxCloser.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Form).ToList()
            Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    'Runs the window's messages until the condition holds; fails after ten seconds.
    Protected Sub Pump(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until condition() OrElse Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Assert.True(condition(), "timed out")
    End Sub

    Protected Function Member(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Protected Function CallMember(ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    'Writes an Intel HEX file of data records, 16 bytes at most a record, and the end record.
    Protected Function HexFile(ByVal data() As Byte) As String
        Dim text As New Text.StringBuilder
        For a As Integer = 0 To data.Length - 1 Step 16
            Dim record As Byte() = New Byte() {CByte(Math.Min(16, data.Length - a)), CByte(a \ 256), CByte(a Mod 256), 0}.Concat(data.Skip(a).Take(16)).ToArray()
            text.Append(":" & String.Concat(record.Select(Function(b) b.ToString("X2"))) & (-record.Sum(Function(b) CInt(b)) And 255).ToString("X2") & vbCrLf)
        Next
        Dim file As String = Path.Combine(Folder, "firmware.hex")
        IO.File.WriteAllText(file, text.ToString() & ":00000001FF" & vbCrLf)
        Return file
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        BoxCloser.Dispose()
        If Form IsNot Nothing Then Form.Dispose()
        Socat.Kill()
        Socat.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub

End Class
