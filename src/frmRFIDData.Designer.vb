<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRFIDData 
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRFIDData))
        Me.lbInfo5 = New System.Windows.Forms.Label
        Me.lbInfo1 = New System.Windows.Forms.Label
        Me.lbInfo4 = New System.Windows.Forms.Label
        Me.lbInfo3 = New System.Windows.Forms.Label
        Me.lbInfo2 = New System.Windows.Forms.Label
        Me.txtBox5 = New System.Windows.Forms.TextBox
        Me.txtBox1 = New System.Windows.Forms.TextBox
        Me.txtBox4 = New System.Windows.Forms.TextBox
        Me.txtBox3 = New System.Windows.Forms.TextBox
        Me.txtBox2 = New System.Windows.Forms.TextBox
        Me.btWrite = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.btReadTag = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.ExitItem = New System.Windows.Forms.MenuItem
        Me.DataItem = New System.Windows.Forms.MenuItem
        Me.lbReaderInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbInfo5
        '
        Me.lbInfo5.Location = New System.Drawing.Point(3, 204)
        Me.lbInfo5.Name = "lbInfo5"
        Me.lbInfo5.Size = New System.Drawing.Size(148, 14)
        Me.lbInfo5.Text = "Date/Time (DBField 5)"
        '
        'lbInfo1
        '
        Me.lbInfo1.Location = New System.Drawing.Point(3, 36)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(226, 14)
        Me.lbInfo1.Text = "TAG-ID (DBField 1)"
        '
        'lbInfo4
        '
        Me.lbInfo4.Location = New System.Drawing.Point(3, 163)
        Me.lbInfo4.Name = "lbInfo4"
        Me.lbInfo4.Size = New System.Drawing.Size(148, 14)
        Me.lbInfo4.Text = "Field 4/Save on PDA"
        '
        'lbInfo3
        '
        Me.lbInfo3.Location = New System.Drawing.Point(3, 123)
        Me.lbInfo3.Name = "lbInfo3"
        Me.lbInfo3.Size = New System.Drawing.Size(179, 14)
        Me.lbInfo3.Text = "Field 3/Save on PDA"
        '
        'lbInfo2
        '
        Me.lbInfo2.Location = New System.Drawing.Point(3, 79)
        Me.lbInfo2.Name = "lbInfo2"
        Me.lbInfo2.Size = New System.Drawing.Size(222, 14)
        Me.lbInfo2.Text = "Field 2/Save on TAG and PDA"
        '
        'txtBox5
        '
        Me.txtBox5.Enabled = False
        Me.txtBox5.Location = New System.Drawing.Point(3, 221)
        Me.txtBox5.MaxLength = 25
        Me.txtBox5.Name = "txtBox5"
        Me.txtBox5.ReadOnly = True
        Me.txtBox5.Size = New System.Drawing.Size(148, 23)
        Me.txtBox5.TabIndex = 5
        '
        'txtBox1
        '
        Me.txtBox1.Enabled = False
        Me.txtBox1.Location = New System.Drawing.Point(3, 53)
        Me.txtBox1.MaxLength = 20
        Me.txtBox1.Name = "txtBox1"
        Me.txtBox1.ReadOnly = True
        Me.txtBox1.Size = New System.Drawing.Size(148, 23)
        Me.txtBox1.TabIndex = 1
        '
        'txtBox4
        '
        Me.txtBox4.Location = New System.Drawing.Point(3, 178)
        Me.txtBox4.MaxLength = 16
        Me.txtBox4.Name = "txtBox4"
        Me.txtBox4.Size = New System.Drawing.Size(148, 23)
        Me.txtBox4.TabIndex = 4
        '
        'txtBox3
        '
        Me.txtBox3.Location = New System.Drawing.Point(3, 137)
        Me.txtBox3.MaxLength = 16
        Me.txtBox3.Name = "txtBox3"
        Me.txtBox3.Size = New System.Drawing.Size(148, 23)
        Me.txtBox3.TabIndex = 3
        '
        'txtBox2
        '
        Me.txtBox2.Location = New System.Drawing.Point(3, 96)
        Me.txtBox2.MaxLength = 8
        Me.txtBox2.Name = "txtBox2"
        Me.txtBox2.Size = New System.Drawing.Size(148, 23)
        Me.txtBox2.TabIndex = 2
        '
        'btWrite
        '
        Me.btWrite.Enabled = False
        Me.btWrite.Location = New System.Drawing.Point(157, 221)
        Me.btWrite.Name = "btWrite"
        Me.btWrite.Size = New System.Drawing.Size(68, 23)
        Me.btWrite.TabIndex = 7
        Me.btWrite.Text = "Write"
        '
        'btCancel
        '
        Me.btCancel.Enabled = False
        Me.btCancel.Location = New System.Drawing.Point(157, 178)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(68, 23)
        Me.btCancel.TabIndex = 6
        Me.btCancel.Text = "Cancel"
        '
        'btReadTag
        '
        Me.btReadTag.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btReadTag.Location = New System.Drawing.Point(157, 96)
        Me.btReadTag.Name = "btReadTag"
        Me.btReadTag.Size = New System.Drawing.Size(76, 41)
        Me.btReadTag.TabIndex = 0
        Me.btReadTag.Text = "Read TAG"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.ExitItem)
        Me.MainMenu1.MenuItems.Add(Me.DataItem)
        '
        'ExitItem
        '
        Me.ExitItem.Text = "Exit"
        '
        'DataItem
        '
        Me.DataItem.Text = "Data"
        '
        'lbReaderInfo
        '
        Me.lbReaderInfo.Location = New System.Drawing.Point(3, 247)
        Me.lbReaderInfo.Name = "lbReaderInfo"
        Me.lbReaderInfo.Size = New System.Drawing.Size(218, 20)
        Me.lbReaderInfo.Text = "ReaderInfo"
        '
        'frmRFIDData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(237, 275)
        Me.Controls.Add(Me.lbReaderInfo)
        Me.Controls.Add(Me.btWrite)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btReadTag)
        Me.Controls.Add(Me.lbInfo5)
        Me.Controls.Add(Me.lbInfo1)
        Me.Controls.Add(Me.lbInfo4)
        Me.Controls.Add(Me.lbInfo3)
        Me.Controls.Add(Me.lbInfo2)
        Me.Controls.Add(Me.txtBox5)
        Me.Controls.Add(Me.txtBox1)
        Me.Controls.Add(Me.txtBox4)
        Me.Controls.Add(Me.txtBox3)
        Me.Controls.Add(Me.txtBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmRFIDData"
        Me.Text = "RFIDData"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbInfo5 As System.Windows.Forms.Label
    Friend WithEvents lbInfo1 As System.Windows.Forms.Label
    Friend WithEvents lbInfo4 As System.Windows.Forms.Label
    Friend WithEvents lbInfo3 As System.Windows.Forms.Label
    Friend WithEvents lbInfo2 As System.Windows.Forms.Label
    Friend WithEvents txtBox5 As System.Windows.Forms.TextBox
    Friend WithEvents txtBox1 As System.Windows.Forms.TextBox
    Friend WithEvents txtBox4 As System.Windows.Forms.TextBox
    Friend WithEvents txtBox3 As System.Windows.Forms.TextBox
    Friend WithEvents txtBox2 As System.Windows.Forms.TextBox
    Friend WithEvents btWrite As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btReadTag As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ExitItem As System.Windows.Forms.MenuItem
    Friend WithEvents DataItem As System.Windows.Forms.MenuItem
    Friend WithEvents lbReaderInfo As System.Windows.Forms.Label
End Class
