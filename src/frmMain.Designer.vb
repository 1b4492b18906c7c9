<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.ExitItem = New System.Windows.Forms.MenuItem
        Me.ReaderItem = New System.Windows.Forms.MenuItem
        Me.InitItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.SoundItem = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.btReaderLF = New System.Windows.Forms.Button
        Me.lbDBInfo = New System.Windows.Forms.Label
        Me.InitTimer = New System.Windows.Forms.Timer
        Me.btData = New System.Windows.Forms.Button
        Me.lbReaderInfo = New System.Windows.Forms.Label
        Me.lbPowerCheck = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.lbPower = New System.Windows.Forms.Label
        Me.lbReaderTyp = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.ExitItem)
        Me.mainMenu1.MenuItems.Add(Me.ReaderItem)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'ExitItem
        '
        Me.ExitItem.Text = "Exit"
        '
        'ReaderItem
        '
        Me.ReaderItem.MenuItems.Add(Me.InitItem)
        Me.ReaderItem.Text = "Reader"
        '
        'InitItem
        '
        Me.InitItem.Text = "Init Reader"
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.SoundItem)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem2.Text = "Config"
        '
        'SoundItem
        '
        Me.SoundItem.Text = "Sound Wave"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "Info"
        '
        'btReaderLF
        '
        Me.btReaderLF.Location = New System.Drawing.Point(19, 106)
        Me.btReaderLF.Name = "btReaderLF"
        Me.btReaderLF.Size = New System.Drawing.Size(200, 32)
        Me.btReaderLF.TabIndex = 0
        Me.btReaderLF.Text = "Reader Config."
        '
        'lbDBInfo
        '
        Me.lbDBInfo.Location = New System.Drawing.Point(0, 247)
        Me.lbDBInfo.Name = "lbDBInfo"
        Me.lbDBInfo.Size = New System.Drawing.Size(235, 20)
        Me.lbDBInfo.Text = "No database"
        '
        'InitTimer
        '
        Me.InitTimer.Interval = 1000
        '
        'btData
        '
        Me.btData.Location = New System.Drawing.Point(19, 144)
        Me.btData.Name = "btData"
        Me.btData.Size = New System.Drawing.Size(200, 31)
        Me.btData.TabIndex = 1
        Me.btData.Text = "Read/Write Data"
        '
        'lbReaderInfo
        '
        Me.lbReaderInfo.Location = New System.Drawing.Point(0, 227)
        Me.lbReaderInfo.Name = "lbReaderInfo"
        Me.lbReaderInfo.Size = New System.Drawing.Size(235, 20)
        Me.lbReaderInfo.Text = "No Reader"
        '
        'lbPowerCheck
        '
        Me.lbPowerCheck.Location = New System.Drawing.Point(3, 203)
        Me.lbPowerCheck.Name = "lbPowerCheck"
        Me.lbPowerCheck.Size = New System.Drawing.Size(122, 20)
        Me.lbPowerCheck.Text = "Power Check:"
        Me.lbPowerCheck.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(3, 42)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(30, 20)
        Me.CheckBox1.TabIndex = 4
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.Visible = False
        '
        'lbPower
        '
        Me.lbPower.Location = New System.Drawing.Point(19, 187)
        Me.lbPower.Name = "lbPower"
        Me.lbPower.Size = New System.Drawing.Size(200, 20)
        Me.lbPower.Text = "Power Check:"
        Me.lbPower.Visible = False
        '
        'lbReaderTyp
        '
        Me.lbReaderTyp.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lbReaderTyp.Location = New System.Drawing.Point(0, 207)
        Me.lbReaderTyp.Name = "lbReaderTyp"
        Me.lbReaderTyp.Size = New System.Drawing.Size(235, 20)
        Me.lbReaderTyp.Text = "Reader-Typ:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.LightGray
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(19, 42)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 55)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.lbReaderTyp)
        Me.Controls.Add(Me.lbPower)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.lbPowerCheck)
        Me.Controls.Add(Me.lbReaderInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btData)
        Me.Controls.Add(Me.lbDBInfo)
        Me.Controls.Add(Me.btReaderLF)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "RFID Demo V1.1 CE"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExitItem As System.Windows.Forms.MenuItem
    Friend WithEvents btReaderLF As System.Windows.Forms.Button
    Friend WithEvents lbDBInfo As System.Windows.Forms.Label
    Friend WithEvents InitTimer As System.Windows.Forms.Timer
    Friend WithEvents btData As System.Windows.Forms.Button
    Friend WithEvents lbReaderInfo As System.Windows.Forms.Label
    Friend WithEvents lbPowerCheck As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents lbPower As System.Windows.Forms.Label
    Friend WithEvents ReaderItem As System.Windows.Forms.MenuItem
    Friend WithEvents lbReaderTyp As System.Windows.Forms.Label
    Friend WithEvents InitItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents SoundItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
