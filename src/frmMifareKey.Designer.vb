<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMifareKey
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMifareKey))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.lbTagInfo = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.btChange = New System.Windows.Forms.Button
        Me.lbCount = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Close"
        '
        'lbTagInfo
        '
        Me.lbTagInfo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbTagInfo.Location = New System.Drawing.Point(3, 42)
        Me.lbTagInfo.Name = "lbTagInfo"
        Me.lbTagInfo.Size = New System.Drawing.Size(212, 19)
        Me.lbTagInfo.Text = "Transponder-Info:"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Underline)
        Me.Label1.Location = New System.Drawing.Point(4, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 20)
        Me.Label1.Text = "Actual Key:(need 12 digits Hex)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(29, 117)
        Me.txtKey.MaxLength = 12
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(141, 23)
        Me.txtKey.TabIndex = 3
        Me.txtKey.Text = "000000000000"
        '
        'btChange
        '
        Me.btChange.Location = New System.Drawing.Point(29, 146)
        Me.btChange.Name = "btChange"
        Me.btChange.Size = New System.Drawing.Size(141, 23)
        Me.btChange.TabIndex = 7
        Me.btChange.Text = "Apply"
        '
        'lbCount
        '
        Me.lbCount.Location = New System.Drawing.Point(176, 118)
        Me.lbCount.Name = "lbCount"
        Me.lbCount.Size = New System.Drawing.Size(17, 20)
        Me.lbCount.Text = "0"
        '
        'frmMifareKey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(218, 253)
        Me.Controls.Add(Me.lbCount)
        Me.Controls.Add(Me.btChange)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.lbTagInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmMifareKey"
        Me.Text = "Mifare Key"
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents lbTagInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents btChange As System.Windows.Forms.Button
    Friend WithEvents lbCount As System.Windows.Forms.Label
End Class
