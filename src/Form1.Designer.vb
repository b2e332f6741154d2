<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.txtUnitID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtVelocityHex = New System.Windows.Forms.TextBox()
        Me.lblVelocityCommand = New System.Windows.Forms.Label()
        Me.lblAbsolutePosition = New System.Windows.Forms.Label()
        Me.txtPositionHex = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtActualPosition = New System.Windows.Forms.TextBox()
        Me.btnReadPosition = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCOM = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtVelocityInMin = New System.Windows.Forms.NumericUpDown()
        Me.btnHomeCommand = New System.Windows.Forms.Button()
        Me.srlPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPositionIn = New System.Windows.Forms.TextBox()
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.chkReadPosition = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.txtVelocityInMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUnitID
        '
        Me.txtUnitID.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnitID.Location = New System.Drawing.Point(169, 40)
        Me.txtUnitID.MaxLength = 2
        Me.txtUnitID.Name = "txtUnitID"
        Me.txtUnitID.Size = New System.Drawing.Size(34, 23)
        Me.txtUnitID.TabIndex = 2
        Me.txtUnitID.Text = "99"
        Me.txtUnitID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(82, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Unit ID (Hex)"
        '
        'txtVelocityHex
        '
        Me.txtVelocityHex.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVelocityHex.Location = New System.Drawing.Point(293, 70)
        Me.txtVelocityHex.Name = "txtVelocityHex"
        Me.txtVelocityHex.ReadOnly = True
        Me.txtVelocityHex.Size = New System.Drawing.Size(75, 23)
        Me.txtVelocityHex.TabIndex = 0
        Me.txtVelocityHex.Text = "0"
        Me.txtVelocityHex.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblVelocityCommand
        '
        Me.lblVelocityCommand.AutoSize = True
        Me.lblVelocityCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVelocityCommand.Location = New System.Drawing.Point(49, 77)
        Me.lblVelocityCommand.Name = "lblVelocityCommand"
        Me.lblVelocityCommand.Size = New System.Drawing.Size(114, 13)
        Me.lblVelocityCommand.TabIndex = 4
        Me.lblVelocityCommand.Text = "Velocity Command "
        '
        'lblAbsolutePosition
        '
        Me.lblAbsolutePosition.AutoSize = True
        Me.lblAbsolutePosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbsolutePosition.Location = New System.Drawing.Point(0, 113)
        Me.lblAbsolutePosition.Name = "lblAbsolutePosition"
        Me.lblAbsolutePosition.Size = New System.Drawing.Size(163, 13)
        Me.lblAbsolutePosition.TabIndex = 8
        Me.lblAbsolutePosition.Text = "Absolute Position Command"
        '
        'txtPositionHex
        '
        Me.txtPositionHex.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPositionHex.Location = New System.Drawing.Point(293, 106)
        Me.txtPositionHex.Name = "txtPositionHex"
        Me.txtPositionHex.ReadOnly = True
        Me.txtPositionHex.Size = New System.Drawing.Size(75, 23)
        Me.txtPositionHex.TabIndex = 7
        Me.txtPositionHex.Text = "00000000"
        Me.txtPositionHex.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(37, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Read Actual Position"
        '
        'txtActualPosition
        '
        Me.txtActualPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActualPosition.Location = New System.Drawing.Point(169, 145)
        Me.txtActualPosition.MaxLength = 8
        Me.txtActualPosition.Name = "txtActualPosition"
        Me.txtActualPosition.ReadOnly = True
        Me.txtActualPosition.Size = New System.Drawing.Size(100, 23)
        Me.txtActualPosition.TabIndex = 9
        Me.txtActualPosition.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnReadPosition
        '
        Me.btnReadPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReadPosition.Location = New System.Drawing.Point(293, 145)
        Me.btnReadPosition.Name = "btnReadPosition"
        Me.btnReadPosition.Size = New System.Drawing.Size(75, 23)
        Me.btnReadPosition.TabIndex = 11
        Me.btnReadPosition.Text = "Read"
        Me.btnReadPosition.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuCOM})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(413, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSave, Me.mnuOpen, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(112, 22)
        Me.mnuSave.Text = "Save..."
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(112, 22)
        Me.mnuOpen.Text = "Open..."
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(112, 22)
        Me.mnuExit.Text = "Exit"
        '
        'mnuCOM
        '
        Me.mnuCOM.Name = "mnuCOM"
        Me.mnuCOM.Size = New System.Drawing.Size(72, 20)
        Me.mnuCOM.Text = "COM Port"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(374, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "(Hex)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(242, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(42, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "(in/min)"
        '
        'txtVelocityInMin
        '
        Me.txtVelocityInMin.DecimalPlaces = 1
        Me.txtVelocityInMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVelocityInMin.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.txtVelocityInMin.Location = New System.Drawing.Point(169, 69)
        Me.txtVelocityInMin.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.txtVelocityInMin.Minimum = New Decimal(New Integer() {60, 0, 0, -2147483648})
        Me.txtVelocityInMin.Name = "txtVelocityInMin"
        Me.txtVelocityInMin.ReadOnly = True
        Me.txtVelocityInMin.Size = New System.Drawing.Size(67, 23)
        Me.txtVelocityInMin.TabIndex = 16
        Me.txtVelocityInMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnHomeCommand
        '
        Me.btnHomeCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHomeCommand.Location = New System.Drawing.Point(169, 185)
        Me.btnHomeCommand.Name = "btnHomeCommand"
        Me.btnHomeCommand.Size = New System.Drawing.Size(100, 27)
        Me.btnHomeCommand.TabIndex = 17
        Me.btnHomeCommand.Text = "Home"
        Me.btnHomeCommand.UseVisualStyleBackColor = True
        '
        'srlPort
        '
        Me.srlPort.BaudRate = 19200
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(374, 113)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "(Hex)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(271, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(21, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "(in)"
        '
        'txtPositionIn
        '
        Me.txtPositionIn.BackColor = System.Drawing.Color.White
        Me.txtPositionIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPositionIn.Location = New System.Drawing.Point(169, 110)
        Me.txtPositionIn.MaxLength = 12
        Me.txtPositionIn.Name = "txtPositionIn"
        Me.txtPositionIn.Size = New System.Drawing.Size(100, 23)
        Me.txtPositionIn.TabIndex = 21
        Me.txtPositionIn.Text = "0.0"
        Me.txtPositionIn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dlgSaveFile
        '
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "OpenFileDialog1"
        '
        'chkReadPosition
        '
        Me.chkReadPosition.AutoSize = True
        Me.chkReadPosition.Location = New System.Drawing.Point(293, 168)
        Me.chkReadPosition.Name = "chkReadPosition"
        Me.chkReadPosition.Size = New System.Drawing.Size(101, 17)
        Me.chkReadPosition.TabIndex = 22
        Me.chkReadPosition.Text = "Mointor Position"
        Me.chkReadPosition.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(66, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Home Command"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.ClientSize = New System.Drawing.Size(413, 228)
        Me.Controls.Add(Me.chkReadPosition)
        Me.Controls.Add(Me.txtPositionIn)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnHomeCommand)
        Me.Controls.Add(Me.txtVelocityInMin)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnReadPosition)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtActualPosition)
        Me.Controls.Add(Me.lblAbsolutePosition)
        Me.Controls.Add(Me.txtPositionHex)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblVelocityCommand)
        Me.Controls.Add(Me.txtVelocityHex)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUnitID)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "SLIM-15R  v1.2"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.txtVelocityInMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtVelocityHex As System.Windows.Forms.TextBox
    Friend WithEvents txtUnitID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblVelocityCommand As System.Windows.Forms.Label
    Friend WithEvents lblAbsolutePosition As System.Windows.Forms.Label
    Friend WithEvents txtPositionHex As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtActualPosition As System.Windows.Forms.TextBox
    Friend WithEvents btnReadPosition As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCOM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtVelocityInMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnHomeCommand As System.Windows.Forms.Button
    Friend WithEvents srlPort As System.IO.Ports.SerialPort
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPositionIn As System.Windows.Forms.TextBox
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkReadPosition As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
