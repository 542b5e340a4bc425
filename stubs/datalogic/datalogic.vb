' Stand-in for the Datalogic handheld SDK, a device that is not here: only the members CalsaVex
' uses. The scanner delivers each barcode typed on the program's console (standard input), one a
' line, on the thread that made it, while ScannerEnabled is on; Scan hands it one directly.
Imports System.Threading

Namespace datalogic.device
    Public Class Device
        ''' <summary>This machine's id (/etc/machine-id, else its name), at least eight characters.</summary>
        Public Function GetSerialNumber(ByRef serialNumber As String) As Boolean
            Dim id = If(IO.File.Exists("/etc/machine-id"), IO.File.ReadAllText("/etc/machine-id").Trim, Environment.MachineName)
            serialNumber = id.ToUpperInvariant().PadRight(8, "0"c).Substring(0, Math.Min(16, Math.Max(8, id.Length)))
            Return True
        End Function
    End Class

    Public Class Beeper
        Public Property Frequency As Integer
        Public Property Time As Integer

        Public Sub Beep()
            Try
                Console.Beep(Frequency, Time)
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class BatteryMonitor
        Public Property Enabled As Boolean
        Public Property Interval As Integer
        Public Property Threshold As Integer
    End Class
End Namespace

Namespace datalogic.device2005
    Friend Class Placeholder
    End Class
End Namespace

Namespace datalogic.datacapture.helper
    Friend Class Placeholder
    End Class
End Namespace

Namespace datalogic.datacapture.systemstatus
    Friend Class Placeholder
    End Class
End Namespace

Namespace datalogic.datacapture
    Public Delegate Sub ScannerEngineEventHandler(sender As ScannerEngine)

    Public Class ScannerEngine
        Implements IDisposable

        Private Shared ReadOnly engines As New List(Of ScannerEngine)
        Private Shared console As Thread
        Private context As SynchronizationContext

        Public Property ScannerEnabled As Boolean
        Public ReadOnly Property BarcodeDataAsText As String
            Get
                Return barcode
            End Get
        End Property
        Private barcode As String = ""

        Public Event GoodReadEvent As ScannerEngineEventHandler

        ''' <summary>Takes scans from the console from now on, delivered on the calling thread.</summary>
        Public Sub Init()
            context = If(SynchronizationContext.Current, New SynchronizationContext())
            SyncLock engines
                If Not engines.Contains(Me) Then engines.Add(Me)
                If console Is Nothing Then
                    console = New Thread(AddressOf ReadConsole) With {.IsBackground = True}
                    console.Start()
                End If
            End SyncLock
        End Sub

        Private Shared Sub ReadConsole()
            Dim line = System.Console.ReadLine()
            Do Until line Is Nothing
                If line.Trim <> "" Then
                    SyncLock engines
                        For Each engine In engines.ToArray()
                            Dim code = line.Trim
                            engine.context.Post(Sub() engine.Scan(code), Nothing)
                        Next
                    End SyncLock
                End If
                line = System.Console.ReadLine()
            Loop
        End Sub

        ''' <summary>A barcode read by the scanner: raised as GoodReadEvent while the scanner is enabled.</summary>
        Public Sub Scan(code As String)
            If Not ScannerEnabled Then Return
            barcode = code
            RaiseEvent GoodReadEvent(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock engines
                engines.Remove(Me)
            End SyncLock
        End Sub
    End Class

    Public Class Laser
        Inherits ScannerEngine
    End Class
End Namespace
