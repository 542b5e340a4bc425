' Stand-in for the serial port that CalsaVex's scale hangs on (COM1). Mono's SerialPort never raises
' DataReceived, so readScales would never see the scale's reply. Only the members CalsaVex uses.
' The scale itself is a device that is not here: its plain stand-in is the file named like the port
' (COM1) in the handheld's root, holding the frame the scale sends; while the port is open, what the
' file holds arrives as received data, as the scale's reply would. A class declared in the project
' is chosen over System's; compiled into CalsaVex only.
Imports System.IO

Namespace Global.System.IO.Ports
    Public Class SerialPort
        Implements IDisposable

        Public ReadOnly Property PortName As String
        Public Property BaudRate As Integer
        Public Property Parity As Parity
        Public Property StopBits As StopBits
        Public Property DataBits As Integer
        Public Property Handshake As Handshake
        Public Property RtsEnable As Boolean
        Public Property DtrEnable As Boolean
        Public Property ReadTimeout As Integer
        Public ReadOnly Property IsOpen As Boolean

        Public Event DataReceived As SerialDataReceivedEventHandler

        Private received As String = ""

        Public Sub New(portName As String)
            Me.PortName = portName
        End Sub

        Public Sub Open()
            If Not File.Exists(PortName) Then Throw New IOException("The port '" & PortName & "' does not exist.")
            _IsOpen = True
            Dim frame = File.ReadAllText(PortName)
            If frame = "" Then Return
            ' The reply comes on a thread of the port's own, as SerialPort raises it.
            Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                       SyncLock Me
                                                           received &= frame
                                                       End SyncLock
                                                       RaiseEvent DataReceived(Me, Nothing)
                                                   End Sub)
        End Sub

        Public Sub Close()
            _IsOpen = False
        End Sub

        Public Function ReadExisting() As String
            SyncLock Me
                ReadExisting = received
                received = ""
            End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
