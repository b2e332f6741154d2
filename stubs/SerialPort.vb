' Stand-in for System.IO.Ports.SerialPort, compiled into the program on Linux only (see
' src/70055.vbproj): Mono's own port never raises DataReceived and cannot open a pseudo-terminal.
' Whatever port is opened, the stand-in SLIM-15R unit in Slim15RUnit.vb is on the line.
Imports System.ComponentModel
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class SerialPort
        Inherits Component

        Private ReadOnly _Unit As New _700_55.Slim15RUnit
        Private ReadOnly _Received As New List(Of Byte)
        Private _PortName As String = "COM1"

        Public Property BaudRate As Integer = 9600
        Public Property Encoding As Text.Encoding = Text.Encoding.ASCII
        Public Property ReceivedBytesThreshold As Integer = 1
        Public ReadOnly Property IsOpen As Boolean
        Public ReadOnly Property BytesToWrite As Integer = 0

        Public Event DataReceived(sender As Object, e As SerialDataReceivedEventArgs)

        Public Property PortName As String
            Get
                Return _PortName
            End Get
            Set(value As String)
                If _IsOpen Then Throw New InvalidOperationException("The port is open.")
                _PortName = value
            End Set
        End Property

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The serial devices of this machine, as Mono's own port lists them.</summary>
        Public Shared Function GetPortNames() As String()
            Dim monoPort As Type = GetType(Uri).Assembly.GetType("System.IO.Ports.SerialPort")
            Return monoPort.GetMethod("GetPortNames").Invoke(Nothing, Nothing)
        End Function

        Public Sub Open()
            If _IsOpen Then Throw New InvalidOperationException("The port is already open.")
            _IsOpen = True
        End Sub

        Public Sub Close()
            _IsOpen = False
        End Sub

        ''' <summary>Sends the text as bytes in Encoding; the unit's reply arrives on a worker thread.</summary>
        Public Sub Write(text As String)
            If Not _IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim reply As Byte() = _Unit.Answer(Encoding.GetBytes(text))
            If reply Is Nothing Then Exit Sub
            ThreadPool.QueueUserWorkItem(
                Sub()
                    SyncLock _Received
                        _Received.AddRange(reply)
                    End SyncLock
                    RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs)
                End Sub)
        End Sub

        Public Function ReadExisting() As String
            SyncLock _Received
                Dim text As String = Encoding.GetString(_Received.ToArray())
                _Received.Clear()
                Return text
            End SyncLock
        End Function

        Public Sub DiscardInBuffer()
            SyncLock _Received
                _Received.Clear()
            End SyncLock
        End Sub

        ''' <summary>Write hands every byte on at once, so nothing waits to be discarded.</summary>
        Public Sub DiscardOutBuffer()
        End Sub

    End Class

End Namespace
