' Checks a SerialConfig before use, showing a message box for the first missing setting and
' returning the result as a Boolean. CheckSerialParameters runs the port check and then the unit
' ID check. The line type check is separate and must be called on its own. If a Try block throws,
' the empty Catch falls through and the function returns the default Boolean, False.
Imports System.Windows.Forms
Imports System.IO.Ports

Public Class SerialCom


    ''' <summary>
    ''' The port is checked first, so if the port and the unit ID are both missing, the user sees
    ''' only the COM prompt.
    ''' </summary>
    Public Function CheckSerialParameters(SerialConfig As SerialConfig) As Boolean
        Try
            If CheckCOMPort(SerialConfig) = False Then Return False
            If CheckUnitID(SerialConfig) = False Then Return False
            Return True
        Catch ex As Exception

        End Try
    End Function
    Public Function CheckLineType(SerialConfig As SerialConfig) As Boolean
        Try
            If SerialConfig.LineType Is Nothing Then
                MessageBox.Show("Please Select Port Type", "Port Type Selection", MessageBoxButtons.OK)
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function
    Public Function CheckCOMPort(SerialConfig As SerialConfig) As Boolean
        Try
            If SerialConfig.Port Is Nothing Then
                MessageBox.Show("Please select COM Port", "COM Selection", MessageBoxButtons.OK)
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' CByte throws for text that is not a number or is outside 0 to 255, so such a unit ID ends in
    ''' the Catch and returns False with no message shown.
    ''' </summary>
    Public Function CheckUnitID(ByVal serialConfig As SerialConfig) As Boolean
        'Check if Unit ID is given and validate between 0 and 255
        Try
            If serialConfig.UnitID Is Nothing Then
                MessageBox.Show("Please select Unit ID", "COM Selection", MessageBoxButtons.OK)
                Return False
            Else
                'Check if Unit ID is Within Range
                If CByte(serialConfig.UnitID) > 255 Or CByte(serialConfig.UnitID) < 0 Then Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function

End Class
