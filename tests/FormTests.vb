Imports _700_55

''' <summary>Jobs 1-5, 7 and 11-14: the window, its settings and files, and SerialCom's checks.</summary>
Public Class FormTests
    Inherits ShownForm

    ''' <summary>
    ''' Config.INI lies in the settings folder that ShowForm gives each Form1, a fresh temp folder
    ''' unless one is passed in, so no two tests share a settings file.
    ''' </summary>
    Private ReadOnly Property Ini As String
        Get
            Return Path.Combine(Form.g_AppFolder, "Config.INI")
        End Get
    End Property

    ''' <summary>
    ''' Always takes the first COM menu item. The drop-down is opened first so the item can be
    ''' selected and clicked as from the menu, and the item is returned so callers can compare its
    ''' text.
    ''' </summary>
    Private Function ChoosePort() As ToolStripMenuItem
        Form.mnuCOM.ShowDropDown()
        Dim item As ToolStripMenuItem = Form.mnuCOM.DropDownItems(0)
        item.Select()
        item.PerformClick()
        Form.mnuCOM.HideDropDown()
        Return item
    End Function

    <Fact>
    Public Sub StartCreatesEmptyConfigAndFillsComMenu()
        Assert.Equal("SLIM-15R  v1.2", Form.Text)
        Assert.NotNull(Form.Icon)
        ' At first start the window must create Config.INI but leave it empty, with no settings
        ' written yet.
        Assert.True(File.Exists(Ini))
        Assert.Equal(0, New FileInfo(Ini).Length)
        ' The port names come from srlPort's own type by reflection, so the menu is compared, in
        ' order, with whatever that class's GetPortNames lists.
        Dim ports As String() = Form.srlPort.GetType().GetMethod("GetPortNames").Invoke(Nothing, Nothing)
        Assert.NotEmpty(ports)
        Assert.Equal(ports, Form.mnuCOM.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub SettingsComeBackAfterRestart()
        Dim port As String = ChoosePort().Text
        Form.txtUnitID.Text = "42"
        Form.txtVelocityInMin.Value = 12
        ' Closing the window must store the settings, and the second Form1 reads the same
        ' Config.INI because it is given the same folder.
        Form.Close()

        Using again As Form1 = ShowForm(Form.g_AppFolder)
            Assert.Equal("42", again.txtUnitID.Text)
            ' UnitID reads the text as hex, so "42" gives 42h.
            Assert.Equal(&H42, again.UnitID)
            Assert.Equal("12.0", again.txtVelocityInMin.Text)
            Assert.Equal("0999", again.txtVelocityHex.Text)
            Assert.Equal(port, again.srlPort.PortName)
            Assert.True(DirectCast(again.mnuCOM.DropDownItems(0), ToolStripMenuItem).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ClickedComPortIsCheckedSetAndSaved()
        ' Also while the port is open, as during Monitor Position.
        Form.srlPort.Open()
        ' PortName throws while the port is open, so this checks that the menu click still gets
        ' the name set with the port open.
        Dim item As ToolStripMenuItem = ChoosePort()
        Assert.True(item.Checked)
        Assert.Equal(item.Text, Form.srlPort.PortName)
        ' Line index 1 of Config.INI holds the port name; ReadLines strips the quotes around each
        ' line.
        Assert.Equal(item.Text, ReadLines(Ini)(1))
    End Sub

    <Fact>
    Public Sub UnitIdTakesHexKeysAndSetsTheAddress()
        ' Only uppercase hex digits and backspace, ChrW(8), pass the key filter; lowercase a and G
        ' are marked handled.
        Assert.True(KeyPassed(Form.txtUnitID, "A"c))
        Assert.True(KeyPassed(Form.txtUnitID, "7"c))
        Assert.True(KeyPassed(Form.txtUnitID, ChrW(8)))
        Assert.False(KeyPassed(Form.txtUnitID, "a"c))
        Assert.False(KeyPassed(Form.txtUnitID, "G"c))

        Form.txtUnitID.Text = "A5"
        Assert.Equal(&HA5, Form.UnitID)
        ' Changing the Unit ID saves it at once, as line index 2.
        Assert.Equal("A5", ReadLines(Ini)(2))
    End Sub

    <Fact>
    Public Sub VelocityShowsTwelveBitWordUntilSent()
        ' The expected words match (v + 60) * 4095 / 120 rounded: 60 gives 4095 = 0FFFh, 12 gives
        ' 2457 = 0999h, -12 gives 1638 = 0666h, and 0 gives 0800h.
        Form.txtVelocityInMin.Value = 60
        Assert.Equal("0FFF", Form.txtVelocityHex.Text)
        ' Yellow marks a value changed but not yet sent to the unit; UnitTests checks that it
        ' turns white once sent.
        Assert.Equal(Color.Yellow, Form.txtVelocityHex.BackColor)
        Assert.Equal("0FFF", ReadLines(Ini)(4))
        Form.txtVelocityInMin.Value = -12
        Assert.Equal("0666", Form.txtVelocityHex.Text)
        Form.txtVelocityInMin.Value = -60
        Assert.Equal("0000", Form.txtVelocityHex.Text)
        Form.txtVelocityInMin.Value = 0
        Assert.Equal("0800", Form.txtVelocityHex.Text)
    End Sub

    <Fact>
    Public Sub PositionShowsInchesTimes4096InHex()
        Assert.True(KeyPassed(Form.txtPositionIn, "-"c))
        Assert.True(KeyPassed(Form.txtPositionIn, "."c))
        Assert.False(KeyPassed(Form.txtPositionIn, "x"c))

        ' 1.5 in × 4096 = 6144 = 1800h, shown as eight hex digits.
        Form.txtPositionIn.Text = "1.5"
        Assert.Equal("00001800", Form.txtPositionHex.Text)
        Assert.Equal(Color.Yellow, Form.txtPositionHex.BackColor)
        Assert.Equal("00001800", ReadLines(Ini)(6))
        ' -1 in is -4096, shown as its 32-bit two's complement FFFFF000h.
        Form.txtPositionIn.Text = "-1"
        Assert.Equal("FFFFF000", Form.txtPositionHex.Text)
        ' A lone minus sign leaves the shown value unchanged, while an empty box gives zero.
        Form.txtPositionIn.Text = "-"
        Assert.Equal("FFFFF000", Form.txtPositionHex.Text)
        Form.txtPositionIn.Text = ""
        Assert.Equal("00000000", Form.txtPositionHex.Text)
    End Sub

    <Fact>
    Public Sub SaveWritesTheDatFile()
        Dim file As String = Path.Combine(Form.g_AppFolder, "saved.dat")
        Form.txtVelocityInMin.Value = 60
        Form.txtPositionIn.Text = "1.5"
        ' While the click waits in the modal loop, Dialogs types the file name into the save
        ' dialog and presses Save.
        Using New Dialogs(file)
            Form.mnuSave.PerformClick()
        End Using
        ' Seven lines in order: device name, 1.0, unit ID, velocity, its hex word, inches and
        ' position hex; the unit ID is still the default 99.
        Assert.Equal({"SLIM-15R", "1.0", "99", "60.0", "0FFF", "1.5", "00001800"}, ReadLines(file))
    End Sub

    <Fact>
    Public Sub OpenReadsTheDatFileIntoWindowAndFrames()
        Dim file As String = Path.Combine(Form.g_AppFolder, "opened.dat")
        ' Each value is in double quotes, one per line, in the order that Save writes them.
        System.IO.File.WriteAllLines(file, {"""SLIM-15R""", """1.0""", """42""", """12.0""", """0999""", """-1""", """FFFFF000"""})
        Using New Dialogs(file)
            Form.mnuOpen.PerformClick()
        End Using
        Assert.Equal("42", Form.txtUnitID.Text)
        Assert.Equal(&H42, Form.UnitID)
        Assert.Equal("0999", Form.txtVelocityHex.Text)
        Assert.Equal("FFFFF000", Form.txtPositionHex.Text)

        ' Editing the position saves Config.INI, so line index 2 shows that the opened unit ID
        ' also became the current setting.
        Form.txtPositionIn.Text = "2"
        Assert.Equal("42", ReadLines(Ini)(2))
    End Sub

    <Fact>
    Public Sub UnreadableFileGoesThroughMainError()
        Dim file As String = Path.Combine(Form.g_AppFolder, "short.dat")
        ' A one-line file cannot fill all seven fields, so opening it must fail and show the error
        ' text.
        System.IO.File.WriteAllLines(file, {"""SLIM-15R"""})
        Form.srlPort.Open()
        Using dialogs As New Dialogs(file)
            Form.mnuOpen.PerformClick()
            Assert.Contains(dialogs.Seen, Function(s) s.StartsWith("Error: Error completeing opperation"))
        End Using
        ' After the error the port is closed and the window keeps its unit ID, 99.
        Assert.False(Form.srlPort.IsOpen)
        Assert.Equal("99", Form.txtUnitID.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesWindowAndPort()
        Form.srlPort.Open()
        ' Exit must both hide the window and close the open port.
        Form.mnuExit.PerformClick()
        Assert.False(Form.Visible)
        Assert.False(Form.srlPort.IsOpen)
    End Sub

    <Fact>
    Public Sub SerialParametersNeedPortAndByteUnitId()
        Dim serialCom As New SerialCom
        Dim config As SerialConfig = Form.SerialConfig
        config.Port = ChoosePort().Text
        ' No Dialogs is running yet, so a passing check must show no message box, or the test
        ' would block in its modal loop.
        Assert.True(serialCom.CheckSerialParameters(config))
        Using dialogs As New Dialogs()
            ' 1FF does not fit in a byte, so the ID check fails.
            config.UnitID = "1FF"
            Assert.False(serialCom.CheckUnitID(config))
            config.UnitID = Nothing
            Assert.False(serialCom.CheckUnitID(config))
            config.Port = Nothing
            Assert.False(serialCom.CheckSerialParameters(config))
            Assert.False(serialCom.CheckLineType(config))
            config.LineType = "RS-232"
            Assert.True(serialCom.CheckLineType(config))
            ' The captions and texts are expected in the order the checks ran; four checks fail,
            ' but only three messages are expected.
            Assert.Equal({"COM Selection: Please select Unit ID", "COM Selection: Please select COM Port",
                          "Port Type Selection: Please Select Port Type"}, dialogs.Seen)
        End Using
    End Sub

End Class
