<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHF
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHF))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.ExitItem = New System.Windows.Forms.MenuItem
        Me.OtherItem = New System.Windows.Forms.MenuItem
        Me.ClearItem = New System.Windows.Forms.MenuItem
        Me.SpecialItem = New System.Windows.Forms.MenuItem
        Me.MifareItem = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cbConti = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbReadWriteBox = New System.Windows.Forms.ComboBox
        Me.txtData = New System.Windows.Forms.TextBox
        Me.NumBlock = New System.Windows.Forms.NumericUpDown
        Me.btReadWriteData = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lbReaderInfo = New System.Windows.Forms.Label
        Me.btReadTransponder = New System.Windows.Forms.Button
        Me.btGetVersion = New System.Windows.Forms.Button
        Me.TagView = New System.Windows.Forms.ListBox
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.ExitItem)
        Me.MainMenu1.MenuItems.Add(Me.OtherItem)
        Me.MainMenu1.MenuItems.Add(Me.SpecialItem)
        '
        'ExitItem
        '
        Me.ExitItem.Text = "Close"
        '
        'OtherItem
        '
        Me.OtherItem.MenuItems.Add(Me.ClearItem)
        Me.OtherItem.Text = "Other"
        '
        'ClearItem
        '
        Me.ClearItem.Text = "Clear Listbox"
        '
        'SpecialItem
        '
        Me.SpecialItem.MenuItems.Add(Me.MifareItem)
        Me.SpecialItem.Text = "Special"
        '
        'MifareItem
        '
        Me.MifareItem.Text = "ISO 14443 (Mifare) Key"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Panel3.Controls.Add(Me.cbConti)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.ListBox1)
        Me.Panel3.Location = New System.Drawing.Point(0, 184)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(236, 91)
        '
        'cbConti
        '
        Me.cbConti.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cbConti.Location = New System.Drawing.Point(110, 1)
        Me.cbConti.Name = "cbConti"
        Me.cbConti.Size = New System.Drawing.Size(123, 20)
        Me.cbConti.TabIndex = 37
        Me.cbConti.Text = "Continues Read"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(3, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 20)
        Me.Label1.Text = "Transponder-Info"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(3, 21)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(228, 66)
        Me.ListBox1.TabIndex = 35
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Panel2.Controls.Add(Me.CheckBox2)
        Me.Panel2.Controls.Add(Me.CheckBox1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.cbReadWriteBox)
        Me.Panel2.Controls.Add(Me.txtData)
        Me.Panel2.Controls.Add(Me.NumBlock)
        Me.Panel2.Controls.Add(Me.btReadWriteData)
        Me.Panel2.Location = New System.Drawing.Point(1, 124)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(235, 60)
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(144, 6)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(27, 20)
        Me.CheckBox2.TabIndex = 47
        Me.CheckBox2.Text = "CheckBox2"
        Me.CheckBox2.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(123, 6)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(27, 20)
        Me.CheckBox1.TabIndex = 44
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(65, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 20)
        Me.Label3.Text = "Data"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(130, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 20)
        Me.Label2.Text = "Block"
        '
        'cbReadWriteBox
        '
        Me.cbReadWriteBox.DisplayMember = "1"
        Me.cbReadWriteBox.Items.Add("READ")
        Me.cbReadWriteBox.Items.Add("WRITE")
        Me.cbReadWriteBox.Location = New System.Drawing.Point(3, 3)
        Me.cbReadWriteBox.Name = "cbReadWriteBox"
        Me.cbReadWriteBox.Size = New System.Drawing.Size(118, 23)
        Me.cbReadWriteBox.TabIndex = 43
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(98, 32)
        Me.txtData.MaxLength = 8
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(133, 23)
        Me.txtData.TabIndex = 42
        '
        'NumBlock
        '
        Me.NumBlock.Location = New System.Drawing.Point(173, 2)
        Me.NumBlock.Name = "NumBlock"
        Me.NumBlock.Size = New System.Drawing.Size(56, 24)
        Me.NumBlock.TabIndex = 41
        Me.NumBlock.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'btReadWriteData
        '
        Me.btReadWriteData.Location = New System.Drawing.Point(3, 31)
        Me.btReadWriteData.Name = "btReadWriteData"
        Me.btReadWriteData.Size = New System.Drawing.Size(61, 24)
        Me.btReadWriteData.TabIndex = 40
        Me.btReadWriteData.Text = "Read"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Panel1.Controls.Add(Me.lbReaderInfo)
        Me.Panel1.Controls.Add(Me.btReadTransponder)
        Me.Panel1.Controls.Add(Me.btGetVersion)
        Me.Panel1.Controls.Add(Me.TagView)
        Me.Panel1.Location = New System.Drawing.Point(1, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 100)
        '
        'lbReaderInfo
        '
        Me.lbReaderInfo.Location = New System.Drawing.Point(3, 1)
        Me.lbReaderInfo.Name = "lbReaderInfo"
        Me.lbReaderInfo.Size = New System.Drawing.Size(222, 17)
        Me.lbReaderInfo.Text = "No Reader"
        '
        'btReadTransponder
        '
        Me.btReadTransponder.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btReadTransponder.Location = New System.Drawing.Point(3, 71)
        Me.btReadTransponder.Name = "btReadTransponder"
        Me.btReadTransponder.Size = New System.Drawing.Size(164, 26)
        Me.btReadTransponder.TabIndex = 30
        Me.btReadTransponder.Text = "Read Transponder"
        '
        'btGetVersion
        '
        Me.btGetVersion.Location = New System.Drawing.Point(173, 71)
        Me.btGetVersion.Name = "btGetVersion"
        Me.btGetVersion.Size = New System.Drawing.Size(58, 26)
        Me.btGetVersion.TabIndex = 29
        Me.btGetVersion.Text = "Version"
        '
        'TagView
        '
        Me.TagView.Items.Add("ISO 15693 - RW")
        Me.TagView.Items.Add("ISO 14443 (Mifare) - RW")
        Me.TagView.Location = New System.Drawing.Point(3, 18)
        Me.TagView.Name = "TagView"
        Me.TagView.Size = New System.Drawing.Size(228, 50)
        Me.TagView.TabIndex = 28
        '
        'frmHF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 275)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmHF"
        Me.Text = "HF Reader Configuration"
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ExitItem As System.Windows.Forms.MenuItem
    Friend WithEvents OtherItem As System.Windows.Forms.MenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbReadWriteBox As System.Windows.Forms.ComboBox
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents NumBlock As System.Windows.Forms.NumericUpDown
    Friend WithEvents btReadWriteData As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbReaderInfo As System.Windows.Forms.Label
    Friend WithEvents btReadTransponder As System.Windows.Forms.Button
    Friend WithEvents btGetVersion As System.Windows.Forms.Button
    Friend WithEvents TagView As System.Windows.Forms.ListBox
    Friend WithEvents ClearItem As System.Windows.Forms.MenuItem
    Friend WithEvents cbConti As System.Windows.Forms.CheckBox
    Friend WithEvents SpecialItem As System.Windows.Forms.MenuItem
    Friend WithEvents MifareItem As System.Windows.Forms.MenuItem
End Class
