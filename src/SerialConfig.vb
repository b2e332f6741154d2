' Holds the settings for one serial link: port name, baud, unit ID, line type, protocol, retry
' count, text encoding, a SerialPort object, and the bytes to send with their counts. Each
' property reads and writes a public backing field with the same name plus a leading underscore,
' so code that writes either one changes what the other returns. Port, LineType and UnitID are
' strings that stay Nothing until set, and SerialCom treats Nothing as not selected.
Imports System
Imports System.Text
Imports System.IO.Ports
Public Class SerialConfig

    Public _BytesToRead As UInt32
    Public Property BytesToRead As UInt32
        Get
            Return _BytesToRead
        End Get
        Set(ByVal value As UInt32)
            _BytesToRead = value
        End Set
    End Property

    Public _SerialPort As SerialPort
    Public Property SerialPort As SerialPort
        Get
            Return _SerialPort
        End Get
        Set(ByVal value As SerialPort)
            _SerialPort = value
        End Set
    End Property

    Public _TxBytes As Byte()
    ''' <summary>
    ''' Txbytes is typed as Array but stored in a Byte() field, so the setter converts at runtime
    ''' and a successful set needs a byte array or Nothing.
    ''' </summary>
    Public Property Txbytes As Array
        Get
            Return _TxBytes
        End Get
        Set(ByVal value As Array)
            _TxBytes = value
        End Set
    End Property

    Public _numBytes As Integer

    Public Property numBytes As Integer
        Get
            Return _numBytes
        End Get
        Set(ByVal value As Integer)
            _numBytes = value
        End Set
    End Property
    Public _Encoding As Encoding
    Public Property Encoding As Encoding
        Get
            Return _Encoding
        End Get
        Set(ByVal value As Encoding)
            _Encoding = value
        End Set
    End Property

    Public _Port As String

    Public Property Port As String
        Get
            Return _Port
        End Get
        Set(ByVal value As String)
            _Port = value
        End Set
    End Property

    Public _Baud As Integer

    Public Property Baud As Integer
        Get
            Return _Baud
        End Get
        Set(ByVal value As Integer)
            _Baud = value
        End Set
    End Property


    Public _Retrys As Byte
    Public Property Retrys As Byte
        Get
            Return _Retrys
        End Get
        Set(ByVal value As Byte)
            _Retrys = value
        End Set
    End Property
    Public _Protocol As String
    Public Property Protocol As String
        Get
            Return _Protocol
        End Get
        Set(ByVal value As String)
            _Protocol = value
        End Set
    End Property

    Public _LineType As String
    Public Property LineType As String
        Get
            Return _LineType
        End Get
        Set(ByVal value As String)
            _LineType = value
        End Set
    End Property

    ''' <summary>
    ''' UnitID is kept as a string so an unset value can be Nothing; SerialCom converts it with
    ''' CByte when it checks the range.
    ''' </summary>
    Public _UnitID As String
    Public Property UnitID As String
        Get
            Return _UnitID
        End Get
        Set(ByVal value As String)
            _UnitID = value
        End Set
    End Property

End Class
