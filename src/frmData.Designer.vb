<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmData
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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmData))
        Me.LabelI1 = New System.Windows.Forms.Label
        Me.CountLabel1 = New System.Windows.Forms.Label
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.SuspendLayout()
        '
        'LabelI1
        '
        Me.LabelI1.Location = New System.Drawing.Point(3, 4)
        Me.LabelI1.Name = "LabelI1"
        Me.LabelI1.Size = New System.Drawing.Size(100, 20)
        Me.LabelI1.Text = "Data:"
        '
        'CountLabel1
        '
        Me.CountLabel1.Location = New System.Drawing.Point(109, 4)
        Me.CountLabel1.Name = "CountLabel1"
        Me.CountLabel1.Size = New System.Drawing.Size(100, 20)
        Me.CountLabel1.Text = "0"
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(3, 27)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(232, 220)
        Me.DataGrid1.TabIndex = 0
        '
        'frmData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(238, 250)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.CountLabel1)
        Me.Controls.Add(Me.LabelI1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmData"
        Me.Text = "Data"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelI1 As System.Windows.Forms.Label
    Friend WithEvents CountLabel1 As System.Windows.Forms.Label
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
End Class
