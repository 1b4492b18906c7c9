<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPassword
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassword))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.CloseItem = New System.Windows.Forms.MenuItem
        Me.lbTagInfo = New System.Windows.Forms.Label
        Me.txtPassword1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPassword2 = New System.Windows.Forms.TextBox
        Me.btChange = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.CloseItem)
        '
        'CloseItem
        '
        Me.CloseItem.Text = "Close"
        '
        'lbTagInfo
        '
        Me.lbTagInfo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbTagInfo.Location = New System.Drawing.Point(3, 31)
        Me.lbTagInfo.Name = "lbTagInfo"
        Me.lbTagInfo.Size = New System.Drawing.Size(212, 19)
        Me.lbTagInfo.Text = "Transponder-Info:"
        '
        'txtPassword1
        '
        Me.txtPassword1.Location = New System.Drawing.Point(39, 111)
        Me.txtPassword1.Name = "txtPassword1"
        Me.txtPassword1.Size = New System.Drawing.Size(141, 23)
        Me.txtPassword1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(39, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 16)
        Me.Label1.Text = "Actual Password:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(38, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 16)
        Me.Label2.Text = "New Password:"
        '
        'txtPassword2
        '
        Me.txtPassword2.Location = New System.Drawing.Point(39, 178)
        Me.txtPassword2.Name = "txtPassword2"
        Me.txtPassword2.Size = New System.Drawing.Size(141, 23)
        Me.txtPassword2.TabIndex = 4
        '
        'btChange
        '
        Me.btChange.Location = New System.Drawing.Point(27, 207)
        Me.btChange.Name = "btChange"
        Me.btChange.Size = New System.Drawing.Size(164, 23)
        Me.btChange.TabIndex = 6
        Me.btChange.Text = "Write Password to Tag"
        '
        'frmPassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(218, 253)
        Me.Controls.Add(Me.btChange)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPassword2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPassword1)
        Me.Controls.Add(Me.lbTagInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.Text = "Password"
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents CloseItem As System.Windows.Forms.MenuItem
    Friend WithEvents lbTagInfo As System.Windows.Forms.Label
    Friend WithEvents txtPassword1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents btChange As System.Windows.Forms.Button
End Class
