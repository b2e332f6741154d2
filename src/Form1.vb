' Drives a serial-connected device from a Windows form. Text boxes turn user values into hex
' words, and the Send, Home and Read handlers pack those words into fixed byte frames addressed by
' UnitID. Every exchange goes through RS232Communicate. It appends a CRC16, writes the frame, and
' polls flags that the DataReceived handler sets from another thread, retrying up to
' SerialConfig.Retrys more times. RS232Communicate opens the port on demand, and each command's
' Finally block closes it again. Settings live in Config.INI under the user's application data
' folder and in .dat files picked from the menu, and blnOpening suppresses saving and highlighting
' while values are loaded.
Imports System.IO
Imports System.IO.Ports


Public Class Form1
    'Global variables
    Public SerialConfig As New SerialConfig 'Serial Configuration and communication class
    Private WithEvents _SerialCom As SerialCom 'Serial Communication class

    ''' <summary>
    ''' Used for both srlPort.Encoding and SerialConfig.Encoding, so frames built as bytes and
    ''' carried as strings go through one mapping on both sides.
    ''' </summary>
    Public gstrEncoding As String = "Windows-1252" 'what encoding format to use for reading and writing characters
    ''' <summary>
    ''' Set by srlPort_DataReceived, which runs on a secondary thread, and polled by the wait loop
    ''' in RS232Communicate, which resets it before each attempt.
    ''' </summary>
    Public blnReceived As Boolean = False 'flag used to test if data is recieved
    ''' <summary>
    ''' Collects reply characters across several DataReceived events; RS232Communicate clears it
    ''' before each write.
    ''' </summary>
    Public gstrRxd As String = "" 'Holding string for received data before sent for conversion.
    ''' <summary>
    ''' Deadline in seconds since midnight, the scale of DateAndTime.Timer. RS232Communicate sets it
    ''' 1.25 s ahead, and each arrival of data moves it to 2 s ahead, so a reply arriving in pieces
    ''' keeps the wait open.
    ''' </summary>
    Public g_dblDelay As Double 'used for time delays
    ''' <summary>
    ''' First byte of every frame sent; ReadINI and txtUnitID convert hex text into it, e.g. "99"
    ''' gives &amp;H99 = 153.
    ''' </summary>
    Public UnitID As Byte = &H99 'address of the controllers
    Public g_AppFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Prirerel Design\SLIM-15R"
    ''' <summary>
    ''' True during Form1_Load and mnuOpen_Click. While it is set, WriteINI does nothing and the
    ''' TextChanged handlers skip saving and yellow highlighting, so loading values one at a time
    ''' does not rewrite Config.INI half-filled.
    ''' </summary>
    Public blnOpening As Boolean = True 'indicates getting ready to open
    Public blnReadPosition As Boolean = False
    Public blnStop As Boolean = False

    ''' <summary>
    ''' Called from Catch blocks, where VB has filled Err from the caught exception. It closes the
    ''' port first, so the next RS232Communicate call opens it again.
    ''' </summary>
    Public Sub MainError() 'Error Handling routine

        If srlPort.IsOpen Then 'close comport
            srlPort.Close()
        End If

        Dim strMsg As String
        'check and display if there are any errors
        strMsg = "Error completeing opperation" & Environment.NewLine & Environment.NewLine
        strMsg &= "Error details:" & Environment.NewLine

        strMsg &= "Error #" & Str(Err.Number) & vbCr
        strMsg &= Err.Description 'Get the error description from VB's error object
        ' For these two error numbers the message gains a prompt to pick another COM port.
        If (Err.Number = 8006) Or (Err.Number = 8010) Then strMsg = vbCr & strMsg & ". Change comport and retry."
        MessageBox.Show(strMsg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)

    End Sub
    ''' <summary>
    ''' Raised for every arrival because RS232Communicate sets ReceivedBytesThreshold to 1. A reply
    ''' counts as complete only when its length equals BytesToRead exactly; a longer reply never
    ''' sets blnReceived, so the waiting side times out. Errors here are ignored.
    ''' </summary>
    Private Sub srlPort_DataReceived(sender As System.Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles srlPort.DataReceived
        Try
            If srlPort.IsOpen = False Then
                Exit Sub
            End If
            ' Mod 86400 keeps the deadline on Timer's scale, which restarts at midnight.
            g_dblDelay = (DateAndTime.Timer + 2) Mod 86400
            gstrRxd = gstrRxd & srlPort.ReadExisting
            If gstrRxd.Length = SerialConfig.BytesToRead Then
                blnReceived = True
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' CRC-16 over the string's character codes, using the reflected polynomial &amp;HA001 and
    ''' starting from &amp;HFFFF. Returned as two characters, low byte first, which is how
    ''' RS232Communicate appends them and checks replies.
    ''' </summary>
    Public Function assembleCRC16(ByVal strHexData As String) As String

        Dim wHold As Integer = &HFFFF
        Dim wPoly As Integer = &HA001

        Dim bHold As Byte
        Dim bTemp As Byte


        For i As Integer = 0 To strHexData.Length - 1

            bTemp = Asc(strHexData.Substring(i, 1))

            ' Works through the byte least significant bit first. The register's low bit is
            ' shifted out and compared with the data bit, and the polynomial is XORed in when they
            ' differ; e.g. a register ending in 1 against a data bit of 0 is shifted right, then
            ' XORed with &HA001.
            For j As Integer = 0 To 7
                bHold = (wHold And 1)
                wHold = (wHold >> 1)
                If (bTemp And 1) <> bHold Then
                    wHold = wHold Xor wPoly
                End If
                bTemp = bTemp >> 1
            Next
        Next
        Dim crc(1) As Byte

        ' Splits the 16-bit register, e.g. &H1234 gives crc(0) = &H34 and crc(1) = &H12, so the
        ' low byte goes first.
        crc(0) = wHold And &HFF
        crc(1) = (wHold And &HFF00) >> 8

        Return (Chr(crc(0))) & (Chr(crc(1)))

    End Function

    ''' <summary>
    ''' Sends SerialConfig.Txbytes with a CRC appended and waits for a reply of exactly BytesToRead
    ''' characters. Returns the final attempt's reply when its length and CRC are right, or an empty
    ''' string; blnException reports a timed-out attempt that no good reply followed, or a thrown error.
    ''' </summary>
    Function RS232Communicate(ByVal SerialConfig As SerialConfig, ByRef blnException As Boolean) As String

        Dim strCRC As String = ""
        Dim strString As String = ""
        Dim strResponse As String = ""
        Dim bytCounter As Byte = 0
        blnException = False
        Dim strTxbytes() As Byte

        Dim dblDelay As Double = 0 'placeholder for computing long delays

        Try
            ' Text of the frame, used here only to compute the CRC; strResponse is reused later
            ' for other text.
            strResponse = New String(SerialConfig.Encoding.GetChars(SerialConfig.Txbytes))

            strCRC = assembleCRC16(strResponse)

            'Attach the assembled CRC computations to the end of the string
            strTxbytes = SerialConfig.Txbytes
            ' ReDim Preserve with upper bound Length+1 adds two slots and copies into a new array,
            ' so SerialConfig.Txbytes keeps its length. E.g. an 11-byte frame becomes 13 bytes,
            ' with the CRC at indices 11 and 12.
            ReDim Preserve strTxbytes(strTxbytes.Length + 1)
            strTxbytes(strTxbytes.Length - 2) = Asc(strCRC.Substring(0, 1))
            strTxbytes(strTxbytes.Length - 1) = Asc(strCRC.Substring(1, 1))

            ' The port is opened on demand here; each caller closes it in its own Finally block.
            If srlPort.IsOpen = False Then
                srlPort.Open()
            End If
            srlPort.ReceivedBytesThreshold = 1

            ' Retrys counts extra attempts: with Retrys = 1 from Form1_Load the loop runs twice.
            ' After a full run bytCounter ends at Retrys + 1, which the check after the loop
            ' relies on, while Exit For leaves it at or below Retrys.
            For bytCounter = 0 To SerialConfig.Retrys
                'clear Serial Buffers
                With srlPort
                    ' Dropping stale bytes before each write keeps leftovers of an earlier reply
                    ' out of gstrRxd.
                    .DiscardInBuffer()
                    .DiscardOutBuffer()
                End With

                ' The port's Encoding turns this string back into the bytes of strTxbytes when it
                ' is written.
                strResponse = New String(SerialConfig.Encoding.GetChars(strTxbytes))
                blnReceived = False 'reset received flag
                gstrRxd = "" 'reset rx return string

                strString = ""
                'write the command to the serial port
                srlPort.Write(strResponse)
                ' Spins until the driver has sent everything, so the reply timeout starts after
                ' transmission.
                While srlPort.BytesToWrite <> 0 'wait for bytes to transmitt 
                End While

                g_dblDelay = (DateAndTime.Timer + 1.25) Mod 86400
                'Wait for response or Timeout
                Do
                    ' DoEvents keeps the form responsive during the wait, while blnReceived and
                    ' g_dblDelay are changed from the DataReceived thread.
                    Application.DoEvents()
                Loop While (g_dblDelay >= DateAndTime.Timer) And (blnReceived = False)
                'Process the received data
                If blnReceived = True And gstrRxd.Length = SerialConfig.BytesToRead Then
                    strString = gstrRxd
                    ' The CRC covers every character except the last two, which hold the unit's
                    ' own CRC, low byte first.
                    strCRC = assembleCRC16(strString.Substring(0, strString.Length - 2))
                    'check the CRC
                    If strCRC = strString.Substring(strString.Length - 2, 2) Then
                        ' A good reply clears a timeout of an earlier attempt.
                        blnException = False
                        Exit For
                    Else 'Get ready for send your message again
                        ' An empty strString after a bad CRC makes the no-data message appear if
                        ' this was the last attempt; the 0.1 s pause gives the unit time before
                        ' the resend.
                        strString = ""

                        dblDelay = (DateAndTime.Timer + 0.1) Mod 86400
                        While dblDelay >= DateAndTime.Timer
                        End While

                    End If
                Else
                    'could be a busy condition
                    dblDelay = (DateAndTime.Timer + 0.1) Mod 86400
                    While dblDelay >= DateAndTime.Timer
                    End While

                    'if there is no response then throw an exception
                    blnException = True
                End If
            Next

            ' Shown when every attempt ran and the last one got no good reply.
            If bytCounter > SerialConfig.Retrys AndAlso strString = "" Then
                strResponse = "No data receive from Unit ID " & SerialConfig.UnitID & Environment.NewLine
                strResponse = strResponse & "Verify COM Port and Unit ID then retry"
                MessageBox.Show(strResponse, "Serial Communication Error", MessageBoxButtons.OK)
            End If

            Return strString
        Catch ex As Exception

            ' Any exception closes the port and reports through MainError, so callers see only
            ' blnException True and an empty result.
            If srlPort.IsOpen Then
                srlPort.Close()
            End If

            blnException = True
            MainError()
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Rebuilds the COM menu from the ports present now. It keeps the check on the previously
    ''' checked item by matching item names, which are "mnu" plus the port name. Exceptions are
    ''' swallowed, leaving the menu as far as it was built.
    ''' </summary>
    Public Sub FillCOMMenu()

        Dim Count As Integer
        Dim ports As String() = SerialPort.GetPortNames()
        Dim strPort As String = SerialConfig.Port

        Dim newMenu As New ToolStripMenuItem()
        Try 'fill the com port menu
            If mnuCOM.DropDownItems.Count > 0 Then
                For Port = 0 To mnuCOM.DropDownItems.Count - 1
                    newMenu = mnuCOM.DropDownItems(Port)
                    If newMenu.Checked = True Then strPort = mnuCOM.DropDownItems(Port).Name

                Next
            End If
            mnuCOM.DropDownItems.Clear()
            For Count = 0 To ports.Length - 1

                newMenu = New ToolStripMenuItem
                newMenu.Name = "mnu" & ports(Count)
                newMenu.Text = ports(Count)
                ' Skips a port name already added in this pass, so a name listed twice gets one
                ' item.
                Dim MenuNotExists As Boolean = True
                For Port = 0 To mnuCOM.DropDownItems.Count - 1
                    If newMenu.Name = mnuCOM.DropDownItems(Port).Name Then MenuNotExists = False

                Next
                If (MenuNotExists = True) Then
                    ' Inserting at Count keeps the items in the order GetPortNames returned.
                    mnuCOM.DropDownItems.Insert(Count, newMenu)
                    If strPort <> "" Then

                        If newMenu.Name = strPort Then newMenu.Checked = True


                    End If
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Refilled each time the menu opens, so ports attached since the last time appear.
    ''' </summary>
    Private Sub mnuCOM_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCOM.DropDownOpening

        FillCOMMenu()

    End Sub
   ''' <summary>
   ''' Points the shared SerialConfig at srlPort and returns that same instance.
   ''' </summary>
   Private Function FillSerialConfig() As SerialConfig 'populate the serial configuration for communication

        SerialConfig.SerialPort = srlPort
        ' The same encoding as srlPort's, since frames are converted from bytes to a string and
        ' back.
        SerialConfig.Encoding = System.Text.Encoding.GetEncoding(gstrEncoding)

        Return SerialConfig

  End Function
    ''' <summary>
    ''' Reads Config.INI in the order WriteINI writes it: version, port, unit ID, velocity text and
    ''' velocity hex; the two position fields after those are not read. Input parses the quoted,
    ''' comma-separated fields that WriteLine produces. A missing file leaves the defaults.
    ''' </summary>
    Public Sub ReadINI()

        Dim strFile As String
        Dim strLine As String = ""
        Dim strTemp As String = ""

        'make the concatenated string
        strFile = g_AppFolder & "\Config.INI"

        Try

            If File.Exists(strFile) Then

                FileOpen(1, strFile, OpenMode.Input)

                ' The version field is read only to move past it.
                Input(1, strTemp) 'get the first line 

                Input(1, strLine) 'get the second line


                SerialConfig.Port = strLine

                ' ReadINI runs after FillCOMMenu, so the items exist; a match checks the item and
                ' switches srlPort to that port.
                For Count = 0 To mnuCOM.DropDownItems.Count - 1
                    Dim newMenu As ToolStripMenuItem = mnuCOM.DropDownItems(Count)
                    If newMenu.Text = strLine Then
                        newMenu.Checked = True

                        SerialConfig.Port = strLine
                        srlPort.PortName = strLine
                        Exit For
                    End If

                Next

                'get the Unit ID
                Input(1, SerialConfig.UnitID)

                ' E.g. a stored "99" becomes Val("&H99") = 153.
                UnitID = Val("&H" & SerialConfig.UnitID)
                ' Setting the text raises txtUnitID_TextChanged, whose WriteINI call returns at
                ' once because blnOpening is still True. Reading the velocity text next likewise
                ' makes its handler recompute the hex box before the stored hex replaces it.
                txtUnitID.Text = SerialConfig.UnitID
                'get the velocity (in/min)
                Input(1, txtVelocityInMin.Text)
                'get the velocity (hex)
                Input(1, txtVelocityHex.Text)

            End If

        Catch ex As Exception
        Finally
            ' Runs on every path, releasing file number 1, which WriteINI, mnuSave and mnuOpen
            ' also use.
            FileClose(1)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites Config.INI in full on each call with seven fields: version "1.0", port (COM1 if
    ''' none is set), unit ID, velocity text and hex, position text and hex. Called from the unit
    ''' ID, velocity and position TextChanged handlers and from the port menu, so the file follows
    ''' the form.
    ''' </summary>
    Public Sub WriteINI()

        Dim strFile As String
        'make the concatenated string
        strFile = g_AppFolder & "\Config.INI"
        'check to see if file exists otherwise create it
        If blnOpening = False Then
            Try

                If File.Exists(strFile) = False Then
                    ' Closed at once so the handle is released before FileOpen opens the same
                    ' path.
                    File.Create(strFile).Close()
                End If

                FileOpen(1, strFile, OpenMode.Output)
                WriteLine(1, "1.0")
                If SerialConfig.Port = "" Then SerialConfig.Port = "COM1"

                WriteLine(1, SerialConfig.Port)
                'write the unitID
                WriteLine(1, SerialConfig.UnitID)
                'write the velocity (in/min)
                WriteLine(1, txtVelocityInMin.Text)
                'write the velocity (hex)
                WriteLine(1, txtVelocityHex.Text)
                'write the position 
                WriteLine(1, txtPositionIn.Text)
                'write the position (hex)
                WriteLine(1, txtPositionHex.Text)

            Catch ex As Exception
                MainError()
            Finally
                FileClose(1)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the port's encoding is set before SerialConfig takes it, the menu is filled
    ''' before ReadINI looks for the stored port, and blnOpening is cleared only after loading, so
    ''' loaded values are not written back. An empty Config.INI is created only when the folder is
    ''' missing, and reading an empty file makes Input throw, which ReadINI's Catch ignores.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        srlPort.Encoding = System.Text.Encoding.GetEncoding(gstrEncoding)
        SerialConfig = FillSerialConfig()
        ' One retry gives two attempts per exchange.
        SerialConfig.Retrys = 1
        'IF CONFIG FILE DOES NOT EXIST THEN CREATE ONE 
        If Directory.Exists(g_AppFolder) = False Then
            Directory.CreateDirectory(g_AppFolder)
            File.Create(g_AppFolder & "\Config.INI").Close()
        End If

        FillCOMMenu()
        ReadINI()
        blnOpening = False

    End Sub
    ''' <summary>
    ''' Sends the hex word in txtVelocityHex as an 11-byte frame: UnitID, six constant bytes, then
    ''' the 32-bit value, most significant byte first. An 8-character reply counts as success and
    ''' turns both velocity boxes back from yellow to white. blnException tells the caller whether
    ''' to go on.
    ''' </summary>
    Public Sub SendVelocity(ByRef blnException As Boolean)


        Try

            Dim Data(10) As Byte
            Dim bytHold() As Byte
            Dim strResponse As String
            ' E.g. "0800" parses to 2048, and on a little-endian machine GetBytes gives
            ' {00,08,00,00}, so taking bytHold(3) down to bytHold(0) puts 00 00 08 00 into Data(7)
            ' to Data(10).
            bytHold = BitConverter.GetBytes(Int32.Parse(txtVelocityHex.Text, System.Globalization.NumberStyles.HexNumber))

            blnException = False
            Data(0) = UnitID
            Data(1) = &H10
            Data(2) = &HE0
            ' Data(3) is the only header byte that differs among the frames here: &H20 for
            ' velocity, &H10 for home and &H00 for position.
            Data(3) = &H20
            Data(4) = &H0
            Data(5) = &H2
            Data(6) = &H4
            Data(7) = bytHold(3)
            Data(8) = bytHold(2)
            Data(9) = bytHold(1)
            Data(10) = bytHold(0)

            Try
                SerialConfig.Txbytes = Data

                SerialConfig.BytesToRead = 8
                strResponse = RS232Communicate(SerialConfig, blnException)
                ' Success needs both no exception and a full-length reply; either failure exits
                ' with the boxes left yellow, and Finally still closes the port.
                If blnException = False Then
                    If strResponse.Length <> SerialConfig.BytesToRead Then
                        MessageBox.Show("unsuccessful", "unsuccessful", MessageBoxButtons.OK)
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

                txtVelocityHex.BackColor = Color.White
                txtVelocityInMin.BackColor = Color.White
            Catch

            End Try

        Catch ex As Exception
            blnException = True
        Finally
            ' Closing after every command lets the COM menu change PortName between commands;
            ' RS232Communicate reopens the port next time.
            If srlPort.IsOpen Then srlPort.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Maps -60..60 onto 0..4095 with zero at 2048: positive values give 2048 + v*2047/60 and
    ''' negative values give (v+60)*2047/60. E.g. 60 gives 4095 = "0FFF", 0 gives "0800" and -60
    ''' gives "0000". Text that is not a number makes CDbl throw, and the empty Catch leaves the hex
    ''' box unchanged.
    ''' </summary>
    Private Sub txtVelocityInMin_TextChanged(sender As Object, e As EventArgs) Handles txtVelocityInMin.TextChanged

        Try
            Dim load_velocity As Double

            Const ilRange As Double = 60
            Const ilMaxDACWord As Double = 2047
            Const ilOffset As Double = 2048


            Dim CurrentCoeff As Double


            load_velocity = CDbl(txtVelocityInMin.Text)


            CurrentCoeff = ilMaxDACWord / ilRange
            If load_velocity > 0 Then
                load_velocity = load_velocity * CurrentCoeff
                load_velocity = load_velocity + ilOffset
            ElseIf load_velocity < 0 Then
                load_velocity = load_velocity + ilRange
                load_velocity = load_velocity * CurrentCoeff
            Else
                load_velocity = ilOffset
            End If


            ' Hex$ rounds the Double to a whole number; PadLeft fills it to the four digits that
            ' SendVelocity parses back.
            txtVelocityHex.Text = Hex$(load_velocity).PadLeft(4, "0")
            If blnOpening = False Then
                WriteINI()

                ' Yellow marks a value not yet sent; a successful send sets it back to white.
                txtVelocityHex.BackColor = Color.Yellow

            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Sends the home frame with a zero value. Its blnException is local, so btnHomeCommand_Click
    ''' cannot see a failure here; a short reply only shows a message.
    ''' </summary>
    Public Sub SendHome()


        Dim Data(10) As Byte
        Dim blnException As Boolean = False
        Try

            Data(0) = UnitID
            Data(1) = &H10
            Data(2) = &HE0
            Data(3) = &H10
            Data(4) = &H0
            Data(5) = &H2
            Data(6) = &H4
            Data(7) = &H0
            Data(8) = &H0
            Data(9) = &H0
            Data(10) = &H0

            SerialConfig.Txbytes = Data

            SerialConfig.BytesToRead = 8
            If (RS232Communicate(SerialConfig, blnException).Length) <> SerialConfig.BytesToRead Then
                MessageBox.Show("unsuccessful", "unsuccessful", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            blnException = True
        Finally
            If srlPort.IsOpen Then srlPort.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Velocity is zeroed and sent first, and home is sent only if that send reported no exception.
    ''' </summary>
    Private Sub btnHomeCommand_Click(sender As Object, e As EventArgs) Handles btnHomeCommand.Click

        Dim blnException As Boolean = False


        ' txtVelocityInMin_TextChanged keeps txtVelocityHex in step with this box, so SendVelocity
        ' sends the word for zero, "0800".
        txtVelocityInMin.Value = 0

        SendVelocity(blnException)
        If blnException = False Then
            SendHome()
        End If

    End Sub

    ''' <summary>
    ''' Same frame layout as SendVelocity, carrying the word from txtPositionHex.
    ''' </summary>
    Public Sub SendPosition(ByRef blnException As Boolean)


        Try
            Dim Data(10) As Byte
            blnException = False
            Dim bytHold() As Byte
            ' HexNumber parsing reads "FFFFF000" as -4096, so negative positions come back intact
            ' from txtPositionIn_TextChanged.
            bytHold = BitConverter.GetBytes(Int32.Parse(txtPositionHex.Text, System.Globalization.NumberStyles.HexNumber))


            Data(0) = UnitID

            Data(1) = &H10
            Data(2) = &HE0
            Data(3) = &H0
            Data(4) = &H0
            Data(5) = &H2
            Data(6) = &H4

            Data(7) = bytHold(3)
            Data(8) = bytHold(2)
            Data(9) = bytHold(1)
            Data(10) = bytHold(0)


            SerialConfig.Txbytes = Data


            SerialConfig.BytesToRead = 8
            Dim strResponse As String = RS232Communicate(SerialConfig, blnException)
            If blnException = False Then
                If strResponse.Length <> SerialConfig.BytesToRead Then
                    MessageBox.Show("unsuccessful", "unsuccessful", MessageBoxButtons.OK)
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            txtPositionHex.BackColor = Color.White
            txtPositionIn.BackColor = Color.White
        Catch ex As Exception
            blnException = True

        Finally
            If srlPort.IsOpen Then srlPort.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Double-click sends zero velocity, then the position if that send reported no exception.
    ''' </summary>
    Private Sub txtPositionHex_DoubleClick(sender As Object, e As EventArgs) Handles txtPositionHex.DoubleClick

        Dim blnException As Boolean = False

        txtVelocityInMin.Value = 0
        SendVelocity(blnException)
        If blnException = False Then SendPosition(blnException)

    End Sub
    ''' <summary>
    ''' Sends the current velocity word on its own, leaving the position alone.
    ''' </summary>
    Private Sub txtVelocityHex_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVelocityHex.DoubleClick

        Dim blnException As Boolean = False
        SendVelocity(blnException)


    End Sub

    ''' <summary>
    ''' TextKeyPress and DecimalTextKeyPress both handle txtPositionIn.KeyPress and accept the same
    ''' keys: digits (48-57), backspace (8), '.' (46) and '-' (45). Setting Handled drops any other
    ''' character.
    ''' </summary>
    Public Sub TextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPositionIn.KeyPress
        Dim blnValidInput As Boolean = False
        Dim chKey As Integer = Asc(e.KeyChar)

        If chKey >= 48 And chKey <= 57 Then
            blnValidInput = True
        ElseIf chKey = 8 Then 'backspace
            blnValidInput = True
        ElseIf chKey = 46 Or chKey = 45 Then
            blnValidInput = True
        End If

        If blnValidInput = False Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Scales the position by 4096 and shows it as eight hex digits: e.g. 1.5 gives 6144 =
    ''' "00001800", and -1 gives -4096 = "FFFFF000", since Hex$ of a negative Integer shows its
    ''' two's-complement form. Empty text gives all zeros; text such as "-" alone makes CDbl throw,
    ''' and the Catch leaves the hex box unchanged.
    ''' </summary>
    Private Sub txtPositionIn_TextChanged(sender As Object, e As EventArgs) Handles txtPositionIn.TextChanged
        Try

            Dim load_Position As Integer

            If txtPositionIn.Text = "" Then
                txtPositionHex.Text = "00000000"
            Else

                ' Assigning the Double to an Integer rounds it, so steps finer than 1/4096 are
                ' lost.
                load_Position = CDbl(txtPositionIn.Text) * 4096

                txtPositionHex.Text = Hex$(load_Position).PadLeft(8, "0")

                If blnOpening = False Then
                    WriteINI()

                    txtPositionHex.BackColor = Color.Yellow

                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends a 6-byte read frame, expects a 9-character reply, and shows the four characters after
    ''' the first three as eight hex digits. It repeats every 0.25 s while chkReadPosition is
    ''' checked, and three failed reads in a row end the loop with "Unit not responding".
    ''' </summary>
    Public Sub ReadPosition()


        Dim strCommand(5) As Byte
        Dim blnException As Boolean = False
        Dim strResponse As String = ""
        Dim hexPosition As String = ""
        Dim dblDelay As Double = 0
        Dim bytCount As Byte = 0

        strCommand(0) = UnitID
        strCommand(1) = &H3
        strCommand(2) = &HC0
        strCommand(3) = &H94
        strCommand(4) = &H0
        strCommand(5) = &H2

        Try
            btnReadPosition.Text = "Stop"
            ' The button stays disabled for the whole loop, so a click during DoEvents cannot
            ' start a nested ReadPosition; monitoring stops when chkReadPosition is unchecked.
            btnReadPosition.Enabled = False
            txtActualPosition.Text = ""
            Do
                ' bytCount counts failed reads in a row; a good reply resets it to 0.
                If bytCount >= 3 Then Exit Do
                SerialConfig.Txbytes = strCommand
                SerialConfig.BytesToRead = 9
                strResponse = RS232Communicate(SerialConfig, blnException)
                ' A single read ends at a failure; while monitoring it counts below. Exit Sub still
                ' runs Finally, which restores the button.
                If blnException = True And chkReadPosition.Checked = False Then Exit Sub


                If strResponse.Length = SerialConfig.BytesToRead Then 'got a return value
                    ' Indices 3 to 6 hold the value; the last two characters are the CRC that
                    ' RS232Communicate already checked.
                    strResponse = strResponse.Substring(3, 4)
                    'convert each digit to hex
                    hexPosition = ""
                    For i = 0 To 3
                        ' Each character code becomes two hex digits, e.g. codes 0, 0, 24, 0 give
                        ' "00001800".
                        hexPosition = hexPosition & Hex(Asc(strResponse.Substring(i, 1))).PadLeft(2, "0")
                    Next

                    txtActualPosition.Text = hexPosition.PadLeft(8, "0")
                    bytCount = 0
                Else
                    bytCount = bytCount + 1
                End If

                dblDelay = (DateAndTime.Timer + 0.25) Mod 86400
                ' The pause pumps DoEvents, so unchecking chkReadPosition takes effect before the
                ' Loop While test.
                Do While DateAndTime.Timer <= dblDelay
                    Application.DoEvents()
                Loop
            Loop While chkReadPosition.Checked


        Catch ex As Exception
            MainError()
        Finally
            ' bytCount is 3 or more only after three failed reads in a row, whether the loop ended
            ' by Exit Do or by an uncheck.
            If bytCount >= 3 Then
                MessageBox.Show("Unit not responding", "unit Not responding", MessageBoxButtons.OK)
            End If
            btnReadPosition.Enabled = True
            btnReadPosition.Text = "Read"
            If srlPort.IsOpen Then srlPort.Close()
        End Try

    End Sub

    Private Sub btnReadPosition_Click(sender As Object, e As EventArgs) Handles btnReadPosition.Click

        ReadPosition()

    End Sub
    Public Sub DecimalTextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPositionIn.KeyPress
        Dim blnValidInput As Boolean = False
        Dim chKey As Integer = Asc(e.KeyChar)

        If chKey >= 48 And chKey <= 57 Then
            blnValidInput = True
        ElseIf chKey = 8 Then 'backspace
            blnValidInput = True
        ElseIf chKey = Asc(".") Then
            blnValidInput = True
        ElseIf chKey = Asc("-") Then
            blnValidInput = True
        End If

        If blnValidInput = False Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Accepts digits, backspace and uppercase A-F (65-70) for the hex unit ID; lowercase letters
    ''' are dropped.
    ''' </summary>
    Public Sub DigitTextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnitID.KeyPress
        Dim blnValidInput As Boolean = False
        Dim chKey As Integer = Asc(e.KeyChar)

        If chKey >= 48 And chKey <= 57 Then
            blnValidInput = True
        ElseIf chKey = 8 Then 'backspace
            blnValidInput = True
        ElseIf chKey >= 65 And chKey <= 70 Then
            blnValidInput = True
        End If

        If blnValidInput = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtUnitID_TextChanged(sender As Object, e As EventArgs) Handles txtUnitID.TextChanged
        Try

            ' E.g. "99" gives 153 and empty text gives 0; "100" gives 256, which overflows CByte
            ' and goes to MainError.
            UnitID = CByte(Val("&H" & txtUnitID.Text))
            SerialConfig.UnitID = txtUnitID.Text
            WriteINI()

        Catch ex As Exception
            MainError()
        End Try
    End Sub


    ''' <summary>
    ''' The clicked item is the one whose Selected is True when the event fires; all items are
    ''' unchecked and that one is checked, so exactly one port is marked. If none reports Selected,
    ''' item 0 is used.
    ''' </summary>
    Private Sub mnuCOM_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) _
    Handles mnuCOM.DropDownItemClicked

        Try
            Dim newMenu As New ToolStripMenuItem()
            Dim mnuItem As Integer
            Dim count As Integer = 0  'index of the mnu item that was clicked

            Try
                'Make all unchecked
                For mnuItem = 0 To mnuCOM.DropDownItems.Count - 1
                    If mnuCOM.DropDownItems(mnuItem).Selected = True Then
                        count = mnuItem 'get the menu item number
                    End If
                    newMenu = mnuCOM.DropDownItems(mnuItem)
                    newMenu.Checked = False
                Next

                newMenu = mnuCOM.DropDownItems(count)
                newMenu.Checked = True
                ' PortName cannot change while the port is open, as it is while Monitor Position polls.
                If srlPort.IsOpen Then srlPort.Close()
                srlPort.PortName = newMenu.Text
                SerialConfig.Port = newMenu.Text
                WriteINI()
            Catch ex As Exception

            End Try


        Catch ex As Exception
            MainError()
        End Try
    End Sub
    ''' <summary>
    ''' Writes a .dat file with a name header and version "1.0", then the unit ID, velocity text and
    ''' hex, and position text and hex, in the order mnuOpen_Click reads them. FileClose in Finally
    ''' also runs when the dialog is cancelled.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Dim strFileName As String
        Try

            dlgSaveFile.Filter = "(*.dat)|*.dat"
            If dlgSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                strFileName = dlgSaveFile.FileName

                FileOpen(1, strFileName, OpenMode.Output)
                WriteLine(1, "SLIM-15R")
                WriteLine(1, "1.0")
                'writes ID
                WriteLine(1, SerialConfig.UnitID)
                'write velocity
                WriteLine(1, txtVelocityInMin.Text)

                WriteLine(1, txtVelocityHex.Text)
                'write the position

                WriteLine(1, txtPositionIn.Text)

                WriteLine(1, txtPositionHex.Text)

            End If

        Catch ex As Exception
            MainError()
        Finally
            FileClose(1)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a .dat file in the order mnuSave_Click writes it and skips the two header fields.
    ''' blnOpening stays True meanwhile, so the TextChanged handlers neither save nor highlight,
    ''' though the velocity and position handlers still recompute their hex boxes before the file's
    ''' hex values replace them. Finally clears blnOpening even when reading fails.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim strHold As String = ""

        Dim strFileName As String
        Try
            dlgOpenFile.Filter = "(*.dat)|*.dat"
            dlgOpenFile.DefaultExt = ""
            If dlgOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then

                strFileName = dlgOpenFile.FileName
                blnOpening = True
                FileOpen(1, strFileName, OpenMode.Input)

                Input(1, strHold)

                Input(1, strHold)
                'get unit ID

                Input(1, SerialConfig.UnitID)
                ' Input can read straight into a Text property because VB writes a ByRef property
                ' argument back after the call.
                txtUnitID.Text = SerialConfig.UnitID
                'get velocity (in/min)
                Input(1, txtVelocityInMin.Text)
                'get velocity (hex)
                Input(1, txtVelocityHex.Text)
                Input(1, txtPositionIn.Text)
                'get position (hex)
                Input(1, txtPositionHex.Text)

            End If

        Catch ex As Exception
            MainError()
        Finally
            FileClose(1)
            blnOpening = False

        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Closing here releases the COM port when the form goes away.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If srlPort.IsOpen Then
            srlPort.Close()
        End If

    End Sub
    Private Sub chkReadPosition_CheckStateChanged(sender As Object, e As EventArgs) Handles chkReadPosition.CheckStateChanged
        ' Check changes made while values are being loaded are ignored.
        If blnOpening Then Exit Sub
        If chkReadPosition.Checked = False Then
            blnReadPosition = False
        End If
    End Sub

    Private Sub btnHomeCommand_CursorChanged(sender As Object, e As EventArgs) Handles btnHomeCommand.CursorChanged

    End Sub
End Class
