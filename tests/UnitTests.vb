Imports _700_55

''' <summary>Jobs 6, 8, 9 and 10: commands to the unit on the serial line, and the frames' CRC.</summary>
Public Class UnitTests
    Inherits ShownForm

    ''' <summary>
    ''' Clicks Read and returns the position the form shows, as read back from Slim15RUnit through
    ''' function 03h at C094h.
    ''' </summary>
    Private Function ReadPosition() As String
        Form.btnReadPosition.PerformClick()
        Return Form.txtActualPosition.Text
    End Function

    ''' <summary>
    ''' Double-clicking the position hex box sends the position command to the unit.
    ''' </summary>
    Private Sub SendPosition(inches As String)
        Form.txtPositionIn.Text = inches
        Raise(Form.txtPositionHex, "OnDoubleClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub SentVelocityTurnsHexBoxWhite()
        Form.txtVelocityInMin.Value = 12
        Assert.Equal(Color.Yellow, Form.txtVelocityHex.BackColor)
        Using dialogs As New Dialogs()
            ' A successful send shows no message box.
            Raise(Form.txtVelocityHex, "OnDoubleClick", EventArgs.Empty)
            Assert.Empty(dialogs.Seen)
        End Using
        Assert.Equal(Color.White, Form.txtVelocityHex.BackColor)
        ' The port is closed again once the command is done.
        Assert.False(Form.srlPort.IsOpen)
    End Sub

    <Fact>
    Public Sub SentPositionIsReadBack()
        Form.txtVelocityInMin.Value = 12
        SendPosition("1.5")
        ' Sending a position also leaves the velocity at 0800h, which is zero, and marked as sent.
        Assert.Equal("0800", Form.txtVelocityHex.Text)
        Assert.Equal(Color.White, Form.txtVelocityHex.BackColor)
        Assert.Equal(Color.White, Form.txtPositionHex.BackColor)
        Assert.Equal("00001800", ReadPosition())
        Assert.False(Form.srlPort.IsOpen)
        SendPosition("-1")
        ' Slim15RUnit keeps all 32 bits, so -1 in comes back as FFFFF000h.
        Assert.Equal("FFFFF000", ReadPosition())
    End Sub

    <Fact>
    Public Sub HomeZeroesThePosition()
        SendPosition("1.5")
        Form.txtVelocityInMin.Value = 12
        ' The zero velocity gets its reply on the second attempt.
        Slim15RUnit.BusyFrames = 1
        ' Home writes E010h, which sets the unit's position to 0, and the velocity is left at
        ' zero.
        Form.btnHomeCommand.PerformClick()
        Assert.Equal("0800", Form.txtVelocityHex.Text)
        Assert.Equal("00000000", ReadPosition())
    End Sub

    <Fact>
    Public Sub MonitorPositionPollsUntilUnchecked()
        SendPosition("2")
        Form.chkReadPosition.Checked = True
        Dim ticks As Integer = 0
        Dim whilePolling As String = ""
        ' ReadPosition returns only once polling stops, so this timer unchecks the box after ten
        ' 100 ms ticks and records the button text and position seen while polling.
        Using New Dialogs(onTick:=Sub()
                                      ticks += 1
                                      If ticks < 10 Then Exit Sub
                                      whilePolling = Form.btnReadPosition.Text & " " & Form.txtActualPosition.Text
                                      Form.chkReadPosition.Checked = False
                                  End Sub)
            Assert.Equal("00002000", ReadPosition())
        End Using
        ' While polling, the Read button shows Stop.
        Assert.Equal("Stop 00002000", whilePolling)
        Assert.Equal("Read", Form.btnReadPosition.Text)
        Assert.True(Form.btnReadPosition.Enabled)
    End Sub

    <Fact>
    Public Sub SilentUnitGivesNoDataMessage()
        ' Slim15RUnit answers only address 99h, so a frame for ID 42 gets no reply.
        Form.txtUnitID.Text = "42"
        Using dialogs As New Dialogs()
            Raise(Form.txtVelocityHex, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal({"Serial Communication Error: No data receive from Unit ID 42" & Environment.NewLine &
                          "Verify COM Port and Unit ID then retry"}, dialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' assembleCRC16 takes the frame as a String whose chars hold byte values and returns the two
    ''' CRC chars.
    ''' </summary>
    <Fact>
    Public Sub Crc16OfAFrameByHand()
        ' 01 03 00 00 00 0A: CRC CDC5h, sent low byte first.
        Assert.Equal(Chr(&HC5) & Chr(&HCD), Form.assembleCRC16(Chr(1) & Chr(3) & Chr(0) & Chr(0) & Chr(0) & Chr(10)))
    End Sub

End Class
