' Stand-in for System.IO.Ports.SerialPort, compiled into ScanQRCode where the build is not on
' Windows (a class in the project's source wins over the framework's). Mono's SerialPort throws from
' ParityReplace and can't open a pseudo-terminal, and there is no COM port or scanner here. This one
' reads the device that the port name names (such as the scanner stand-in's pty) and raises
' DataReceived when bytes arrive. It holds only the members that UTF8 uses.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace Global.System.IO.Ports
    Public Class SerialPort
        Inherits Component

        Private Const O_NOCTTY As Integer = &H100
        Private Const O_NONBLOCK As Integer = &H800

        <DllImport("libc", EntryPoint:="open", SetLastError:=True)>
        Private Shared Function OpenDevice(ByVal path As String, ByVal flags As Integer) As Integer
        End Function
        <DllImport("libc", EntryPoint:="read")>
        Private Shared Function ReadDevice(ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
        End Function
        <DllImport("libc", EntryPoint:="close")>
        Private Shared Function CloseDevice(ByVal fd As Integer) As Integer
        End Function

        Private ReadOnly received As New List(Of Byte)
        Private reader As Thread

        ' Raised on the reader thread; the arguments are Nothing, since SerialDataReceivedEventArgs
        ' can only be made by the framework.
        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Property PortName As String
        Public Property BaudRate As Integer = 9600
        Public Property ParityReplace As Byte = 63

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub New(ByVal portName As String, ByVal baudRate As Integer, ByVal parity As Parity, ByVal dataBits As Integer, ByVal stopBits As StopBits)
            Me.PortName = portName
            Me.BaudRate = baudRate
        End Sub

        ''' <summary>
        ''' The machine's serial devices; the user may also type the path of another one.
        ''' </summary>
        Public Shared Function GetPortNames() As String()
            Return {"ttyS*", "ttyUSB*", "ttyACM*"}.SelectMany(Function(pattern) Directory.GetFiles("/dev", pattern)).ToArray()
        End Function

        Public Sub Open()
            Dim fd As Integer = OpenDevice(PortName, O_NOCTTY Or O_NONBLOCK)
            If fd < 0 Then
                Throw New IOException("The port '" & PortName & "' can't be opened (errno " & Marshal.GetLastWin32Error() & ").")
            End If
            reader = New Thread(Sub() ReadUntilClosed(fd)) With {.IsBackground = True}
            reader.Start()
        End Sub

        ' The device is read without blocking, so that Close ends the reading at once: a reader left
        ' blocked on a closed port would take the next bytes.
        Private Sub ReadUntilClosed(ByVal fd As Integer)
            Dim buffer(4095) As Byte
            While reader Is Thread.CurrentThread
                Dim count As Integer = ReadDevice(fd, buffer, New IntPtr(buffer.Length)).ToInt32()
                If count > 0 Then
                    SyncLock received
                        received.AddRange(buffer.Take(count))
                    End SyncLock
                    RaiseEvent DataReceived(Me, Nothing)
                Else
                    Thread.Sleep(20)
                End If
            End While
            CloseDevice(fd)
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock received
                    Return received.Count
                End SyncLock
            End Get
        End Property

        Public Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock received
                count = Math.Min(count, received.Count)
                received.CopyTo(0, buffer, offset, count)
                received.RemoveRange(0, count)
            End SyncLock
            Return count
        End Function

        Public Sub Close()
            reader = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
