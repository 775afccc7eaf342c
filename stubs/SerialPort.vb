' Stand-in for System.IO.Ports.SerialPort, the serial device (not rebuilt): Mono's SerialPort
' never raises DataReceived and cannot open a pseudo-terminal, and there is no serial hardware
' here. Compiled with the program on non-Windows builds only; the VB compiler takes this class
' over System.dll's, so the designer files stay as they are. PortName names a character device
' (a pseudo-terminal such as one end of a socat pair, or any tty path). A pseudo-terminal has no
' modem lines, so the handshake inputs loop back the port's own outputs, as a loop-back
' connector does.
Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits System.ComponentModel.Component

        Private Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &O400, O_NONBLOCK As Integer = &O4000
        Private Const EAGAIN As Integer = 11, POLLIN As Short = 1

        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public Revents As Short
        End Structure

        Private Declare Function open Lib "libc" (Path As String, Flags As Integer) As Integer
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
        Private Shared Function read(Fd As Integer, Buffer As Byte(), Count As IntPtr) As IntPtr
        End Function
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
        Private Shared Function write(Fd As Integer, Buffer As Byte(), Count As IntPtr) As IntPtr
        End Function
        Private Declare Function close Lib "libc" (Fd As Integer) As Integer
        Private Declare Function poll Lib "libc" (ByRef Fds As PollFd, Count As IntPtr, Timeout As Integer) As Integer

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property Parity As Parity = Parity.None
        Public Property DataBits As Integer = 8
        Public Property StopBits As StopBits = StopBits.One
        Public Property Handshake As Handshake = Handshake.None
        Public Property Encoding As Text.Encoding = Text.Encoding.ASCII
        Public Property NewLine As String = vbLf
        Public Property WriteTimeout As Integer = -1
        Public Property DtrEnable As Boolean
        Public Property RtsEnable As Boolean

        Public Event DataReceived As SerialDataReceivedEventHandler

        ' Handle is the open file descriptor, -1 while closed. Reading is a new object for each
        ' Open, so a reader thread left from an earlier Open stops instead of taking bytes.
        Private Handle As Integer = -1
        Private Reading As Object
        Private ReadOnly Received As New Collections.Generic.Queue(Of Byte)

        Public Sub New(Container As ComponentModel.IContainer)
            Container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Handle >= 0
            End Get
        End Property

        Public ReadOnly Property CDHolding As Boolean
            Get
                Return DtrEnable
            End Get
        End Property

        Public ReadOnly Property DsrHolding As Boolean
            Get
                Return DtrEnable
            End Get
        End Property

        Public ReadOnly Property CtsHolding As Boolean
            Get
                Return RtsEnable
            End Get
        End Property

        Public Shared Function GetPortNames() As String()
            Dim Names As New Collections.Generic.List(Of String)
            For Each Pattern As String In {"ttyS*", "ttyUSB*", "ttyACM*"}
                Names.AddRange(IO.Directory.GetFiles("/dev", Pattern))
            Next
            If IO.Directory.Exists("/dev/pts") Then
                For Each Name As String In IO.Directory.GetFiles("/dev/pts")
                    If IO.Path.GetFileName(Name).All(AddressOf Char.IsDigit) Then Names.Add(Name)
                Next
            End If
            Names.Sort(StringComparer.Ordinal)
            Return Names.ToArray()
        End Function

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim Fd As Integer = open(PortName, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
            If Fd < 0 Then Throw New IO.IOException("The port '" & PortName & "' does not exist or cannot be opened.")
            Dim Token As New Object
            SyncLock Received
                Received.Clear()
                Handle = Fd
                Reading = Token
            End SyncLock
            Dim Reader As New Threading.Thread(Sub() ReadLoop(Fd, Token))
            Reader.IsBackground = True
            Reader.Start()
        End Sub

        Public Sub Close()
            SyncLock Received
                If Handle >= 0 Then close(Handle)
                Handle = -1
                Reading = Nothing
                Received.Clear()
            End SyncLock
        End Sub

        Public Function Read(Buffer As Byte(), Offset As Integer, Count As Integer) As Integer
            SyncLock Received
                Dim Taken As Integer = 0
                Do While Taken < Count AndAlso Received.Count > 0
                    Buffer(Offset + Taken) = Received.Dequeue()
                    Taken += 1
                Loop
                Return Taken
            End SyncLock
        End Function

        Public Sub Write(Text As String)
            Dim Bytes As Byte() = Encoding.GetBytes(Text)
            SyncLock Received
                If Handle < 0 Then Throw New InvalidOperationException("The port is closed.")
                Dim Count As Long = write(Handle, Bytes, New IntPtr(Bytes.Length)).ToInt64()
                If Count < 0 AndAlso Runtime.InteropServices.Marshal.GetLastWin32Error() = EAGAIN Then
                    Throw New TimeoutException("The write timed out.")
                ElseIf Count < Bytes.Length Then
                    Throw New IO.IOException("The write to '" & PortName & "' failed.")
                End If
            End SyncLock
        End Sub

        ' Waits for bytes on the device, queues them and raises DataReceived on this thread, at most
        ' 1024 bytes an event, so a handler that reads 1024 at a time leaves nothing behind. A read
        ' error or end of file means the device went away, and the port closes itself.
        Private Sub ReadLoop(Fd As Integer, Token As Object)
            Dim Chunk(1023) As Byte
            Dim Waiting As PollFd
            Waiting.Fd = Fd
            Waiting.Events = POLLIN
            Do
                poll(Waiting, New IntPtr(1), 50)
                Dim Count As Long
                SyncLock Received
                    If Reading IsNot Token Then Exit Sub
                    Count = read(Fd, Chunk, New IntPtr(Chunk.Length)).ToInt64()
                    If Count = 0 OrElse (Count < 0 AndAlso Runtime.InteropServices.Marshal.GetLastWin32Error() <> EAGAIN) Then
                        Close()
                        Exit Sub
                    End If
                    For i As Integer = 0 To CInt(Count) - 1
                        Received.Enqueue(Chunk(i))
                    Next
                End SyncLock
                If Count > 0 Then
                    RaiseEvent DataReceived(Me, CType(Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Object() {SerialData.Chars}, Nothing), SerialDataReceivedEventArgs))
                End If
            Loop
        End Sub

    End Class

End Namespace
