' Stand-in for the MSComm ActiveX control (AxMSCommLib.AxMSComm, MSCommLib.CommEventConstants), which needs COM.
' A small working replacement: port n is the file "COMn" in the current folder (a link to a tty, as Windows names
' its ports), read and written without blocking through libc; a timer reads what arrives and raises OnComm.
Namespace MSCommLib

    ''' <summary>
    ''' comEvReceive has the same value, 2, as in MSComm.
    ''' </summary>
    Public Enum CommEventConstants
        comEvReceive = 2
    End Enum

End Namespace

Namespace AxMSCommLib

    Public Class AxMSComm
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Const O_RDWR As Integer = 2
        Private Const O_NOCTTY As Integer = &H100
        Private Const O_NONBLOCK As Integer = &H800

        Private Declare Function sys_open Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
        Private Declare Function sys_read Lib "libc" Alias "read" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function sys_write Lib "libc" Alias "write" (ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function sys_close Lib "libc" Alias "close" (ByVal fd As Integer) As Integer

        Private WithEvents ReadTimer As New Timer With {.Interval = 10}
        Private ReadOnly InBuffer As New List(Of Byte)
        Private PortHandle As Integer = -1

        Public Event OnComm As EventHandler

        Public Property CommPort As Short
        ''' <summary>
        ''' Settings is only stored here, so the link's speed and framing are never set, unlike
        ''' MSComm, which applies them to the port.
        ''' </summary>
        Public Property Settings As String
        Public Property RThreshold As Short
        Public Property CommEvent As Short
        Public Property OcxState As AxHost.State

        Public Sub New()
            Visible = False
        End Sub

        Public Property PortOpen As Boolean
            Get
                Return PortHandle >= 0
            End Get
            Set(ByVal value As Boolean)
                If value = PortOpen Then Return
                If value Then
                    Dim fd As Integer = sys_open("COM" & CommPort, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
                    If fd < 0 Then Throw New System.IO.IOException("Can't open COM" & CommPort & " (errno " & Runtime.InteropServices.Marshal.GetLastWin32Error() & ")")
                    PortHandle = fd
                    ReadTimer.Start()
                Else
                    ReadTimer.Stop()
                    sys_close(PortHandle)
                    PortHandle = -1
                    InBuffer.Clear()
                End If
            End Set
        End Property

        'A String goes one byte a character; a Byte array as it is.
        Public WriteOnly Property Output As Object
            Set(ByVal value As Object)
                Dim data() As Byte
                If TypeOf value Is String Then
                    data = Array.ConvertAll(CStr(value).ToCharArray(), Function(c) CByte(AscW(c) And &HFF))
                Else
                    data = CType(value, Byte())
                End If
                ' On a closed port the handle is -1 and the write fails silently, unlike MSComm,
                ' which raises an error for output to a closed port.
                sys_write(PortHandle, data, New IntPtr(data.Length))
            End Set
        End Property

        Public ReadOnly Property InBufferCount As Short
            Get
                Return InBuffer.Count
            End Get
        End Property

        'The whole buffer, one character a byte; empties it.
        Public ReadOnly Property Input As String
            Get
                Dim s As String = New String(InBuffer.ConvertAll(Function(b) ChrW(b)).ToArray())
                InBuffer.Clear()
                Return s
            End Get
        End Property

        Private Sub ReadTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ReadTimer.Tick
            Dim buf(4095) As Byte
            Dim n As Integer = sys_read(PortHandle, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then Return
            InBuffer.AddRange(buf.Take(n))
            ' With RThreshold at 0 this raises OnComm on every arrival, unlike MSComm, where 0
            ' turns receive events off.
            If InBuffer.Count >= RThreshold Then
                CommEvent = MSCommLib.CommEventConstants.comEvReceive
                RaiseEvent OnComm(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            PortOpen = False
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
