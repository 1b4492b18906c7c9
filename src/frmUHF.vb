''' <summary>
''' Drives an RFID reader through the shared fc object: a single or continuous UID read, a reader
''' version query, and reading or writing one data block on a tag. Each action handler disables the
''' three action buttons, calls fc.RFID.CheckReaderCTS, does its work, and re-enables the buttons in
''' a Finally block, so they come back even when the work throws or exits early. Results and errors
''' go through InfoAdd into a capped list box. The continuous read keeps calling
''' Application.DoEvents, so unchecking cbConti from the Exit menu or by closing the form ends the
''' loop.
''' </summary>
Public Class frmUHF


    ''' <summary>
    ''' Set to True only while ReadTransponder runs the read handler; this form never reads it.
    ''' </summary>
    Public IsKeyAction As Boolean
    ''' <summary>
    ''' Recomputed on each failed read in the loop and decides whether the reader is re-initialised
    ''' on that pass.
    ''' </summary>
    Private IsRefreshRFID As Boolean

    Public Sub InfoAdd(ByVal Value As String)
        Try
            ' A Nothing value compares equal to "" in VB, so it is skipped as well; any exception
            ' while adding is swallowed.
            If Value = "" Or Len(Value) = 0 Then Exit Sub
            ' The list is emptied once it holds 1000 entries, before the newest entry is added, so
            ' that entry stays shown.
            If ListBox1.Items.Count >= 1000 Then ListBox1.Items.Clear()
            ListBox1.Items.Add(Value)
            ' Selecting the last item scrolls the list so the newest entry stays in view.
            ListBox1.SelectedIndex = ListBox1.Items.Count - 1
        Catch ex As Exception
        End Try
    End Sub

    'Hier wird ein Kartenleser gesucht
    Public Function ReadTransponder() As Boolean
        ' The result is True whenever the call returns. If cbConti is checked, the call does not
        ' return until the continuous loop ends.
        ReadTransponder = False
        IsKeyAction = True
        ' Called with Nothing for sender and args, which the handler never uses.
        btReadTransponder_Click(Nothing, Nothing)
        IsKeyAction = False
        ReadTransponder = True
    End Function

    Private Sub btReadTransponder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadTransponder.Click
        Try
            'Menüs ausschalten bis Prozess fertig
            Me.btReadTransponder.Enabled = False
            Me.btReadWriteData.Enabled = False
            Me.btGetVersion.Enabled = False

            ' Every action handler makes this call before touching the tag; the loop below checks
            ' LastCTS after a failed read.
            fc.RFID.CheckReaderCTS()

            If cbConti.Checked = True Then
                'Info, es wird jetzt eine Loop auf Endlos gestellt
                InfoAdd("Start Continues Read")
            End If

            ' Do...Loop While runs the body at least once, so with cbConti unchecked this is a
            ' single read; while it is checked, reads repeat.
            Do
                ' Lets pending UI events run, including the Exit menu or a form close that
                ' unchecks cbConti; without it the loop would never see the change.
                Application.DoEvents()
                ' Reader info is only requested while the label still says "No Reader". Once a
                ' reader is found, later passes skip this query.
                If Me.lbReaderInfo.Text = "No Reader" Then
                    If fc.RFID.GetReaderInfo(0) = True Then
                        Me.lbReaderInfo.Text = fc.RFID.InfoReader(2)
                    Else
                        Me.lbReaderInfo.Text = "No Reader"
                    End If
                End If

                If fc.RFID.GetUID = True Then
                    InfoAdd(fc.RFID.UIDNr)
                    InfoAdd(fc.RFID.TagTyp)
                    fc.PlaySound()
                Else
                    'Kein Erfolg, im Backround wird jetzt solange gesucht
                    InfoAdd("No UID found")
                    InfoAdd(fc.errortext)
                    If fc.RFID.LastCTS = False Then
                        InfoAdd("Reader = Power Down")
                    End If

                    ' Error IDs -1039 and -1030 set the refresh flag and log a power-down; any
                    ' other failure clears it. For example, LastErrorID = -1030 leads to the
                    ' InitReaderUHF call below.
                    If fc.RFID.LastErrorID = -1039 Or fc.RFID.LastErrorID = -1030 Then IsRefreshRFID = True : InfoAdd("Reader = Power Down") Else IsRefreshRFID = False

                    If IsRefreshRFID = True Then
                        ' Added directly, so this entry bypasses InfoAdd's 1000-item cap and
                        ' auto-selection.
                        ListBox1.Items.Add("InitReaderUHF")
                        fc.InitReaderUHF()
                    End If
                End If

            Loop While cbConti.Checked
        Finally
            'Menüs wiedereinschalten
            Me.btReadTransponder.Enabled = True
            Me.btReadWriteData.Enabled = True
            Me.btGetVersion.Enabled = True
        End Try
    End Sub

    Private Sub btGetVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGetVersion.Click
        Try
            'Menüs ausschalten bis Prozess fertig
            Me.btReadTransponder.Enabled = False
            Me.btReadWriteData.Enabled = False
            Me.btGetVersion.Enabled = False

            fc.RFID.CheckReaderCTS()

            If fc.RFID.GetReaderInfo(0) = True Then
                Me.lbReaderInfo.Text = fc.RFID.InfoReader(2)
                InfoAdd(fc.RFID.InfoReader(0))
                InfoAdd(fc.RFID.InfoReader(1))
                InfoAdd(fc.RFID.InfoReader(2))
                InfoAdd(fc.RFID.InfoReader(3))
            End If

        Finally
            'Menüs wiedereinschalten
            Me.btReadTransponder.Enabled = True
            Me.btReadWriteData.Enabled = True
            Me.btGetVersion.Enabled = True
        End Try
    End Sub

    Private Sub btReadWriteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReadWriteData.Click
        Try
            'Menüs ausschalten bis Prozess fertig
            Me.btReadTransponder.Enabled = False
            Me.btReadWriteData.Enabled = False
            Me.btGetVersion.Enabled = False

            fc.RFID.CheckReaderCTS()

            ' Index 0 reads and index 1 writes; the selected text also becomes the button caption.
            If cbReadWriteBox.SelectedIndex = 0 Then
                'Read
                InfoAdd("Search UID")
                If fc.RFID.GetUID = True Then
                    InfoAdd(fc.RFID.UIDNr)
                    InfoAdd(fc.RFID.TagTyp)
                    fc.PlaySound()

                    ' The UID length picks the block routine: a 24-character UID uses
                    ' ReadTagBlock24 with 4, and a 16-character UID uses ReadTagBlock with 2. Any
                    ' other length reads nothing and logs nothing.
                    If fc.RFID.UIDNr.Length = 24 Then
                        If fc.RFID.ReadTagBlock24(NumBlock.Value, 4, 0) = True Then
                            InfoAdd(fc.RFID.BlockDataAScII)
                            Me.txtData.Text = fc.RFID.BlockDataAScII
                            InfoAdd("Read = OK")
                        Else
                            InfoAdd("No Data found")
                            'Fehlertext in Status anzeigen
                            InfoAdd(fc.errortext)
                        End If

                    End If

                    If fc.RFID.UIDNr.Length = 16 Then
                        If fc.RFID.ReadTagBlock(NumBlock.Value, 2, 0) = True Then
                            InfoAdd(fc.RFID.BlockDataAScII)
                            Me.txtData.Text = fc.RFID.BlockDataAScII
                            InfoAdd("Read = OK")
                        Else
                            InfoAdd("No Data found")
                        End If
                    End If

                Else
                    InfoAdd("No UID found")
                End If

            End If


            If cbReadWriteBox.SelectedIndex = 1 Then
                'Write
                If txtData.Text.Length <> 8 Then InfoAdd("Error. Text need 8 digits Hex") : txtData.Focus() : Exit Sub

                InfoAdd("Search UID")
                If fc.RFID.GetUID = True Then
                    InfoAdd(fc.RFID.UIDNr)
                    fc.PlaySound()

                    ' The same UID-length dispatch as the read branch, using the write routines.
                    If fc.RFID.UIDNr.Length = 24 Then
                        If fc.RFID.WriteTagBlock24(NumBlock.Value, 4, txtData.Text, 0) = True Then
                            InfoAdd("Write = OK")
                        Else
                            InfoAdd("Write = ERROR")
                        End If
                    End If

                    If fc.RFID.UIDNr.Length = 16 Then
                        If fc.RFID.WriteTagBlock(NumBlock.Value, 2, txtData.Text, 0) = True Then
                            InfoAdd("Write = OK")
                        Else
                            InfoAdd("Write = ERROR")
                        End If
                    End If

                Else
                    InfoAdd("No UID found")
                End If


            End If

        Finally
            'Menüs wiedereinschalten
            Me.btReadTransponder.Enabled = True
            Me.btReadWriteData.Enabled = True
            Me.btGetVersion.Enabled = True
        End Try
    End Sub

    Private Sub frmUHF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting the index raises SelectedIndexChanged, which sets the button caption to the Read
        ' entry's text.
        Me.cbReadWriteBox.SelectedIndex = 0
    End Sub

    Private Sub cbReadWriteBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbReadWriteBox.SelectedIndexChanged
        Me.btReadWriteData.Text = cbReadWriteBox.Text
    End Sub

    Private Sub ClearItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListBox1.Items.Clear()
    End Sub

    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click
        ' When this runs inside a continuous read, the loop stops at its While test after this
        ' handler returns, whatever answer is given below.
        If cbConti.Checked = True Then
            cbConti.Checked = False
            'Info, es wird jetzt ein Continues Read abgeschaltet
            InfoAdd("Stop Continues Read")
        End If

        If MsgBox("Close Form ?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then Me.Close()
    End Sub

    Private Sub frmUHF_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A close from the title bar ends a running continuous read too.
        cbConti.Checked = False
    End Sub

    ''' <summary>
    ''' Empties the log list on demand.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ListBox1.Items.Clear()
    End Sub
End Class
